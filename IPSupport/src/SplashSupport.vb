Imports System.IO
''' <summary>
''' Splash form that drives startup in three stages. The constructor loads configuration and
''' initialization records. The path setup link asks for a client folder, checks fix status and
''' reads activation. The submit button validates an update key and opens the main MDI window. The
''' stages share state through the static galreniaDictionary and mlistInitialize rather than through
''' parameters.
''' </summary>
Public NotInheritable Class SplashSupport

    Private talderexGV As New renriZa.renriZaVariables
    Private cpanel As New vallaDex.cPanelClass
    Private WithEvents talderexDbsTool As New renriZa.talderexDatabaseTools
    ''' <summary>
    ''' Class identifier passed as the first argument to the reflected fixStatus call in
    ''' lnklblPathSetup_Click.
    ''' </summary>
    Dim talderexSCClass As String = "ipnsupport"
    ''' <summary>
    ''' Empty until lnklblPathSetup_Click reads the first activation item. It is then used to look
    ''' up control panel details and to prefill txtProdNo.
    ''' </summary>
    Dim talderexProdNo As String = String.Empty
    ''' <summary>
    ''' Shown in Label4 by the constructor and sent to fixStatus, so the displayed version and the
    ''' checked version are the same value.
    ''' </summary>
    Dim talderexSCVersion As String = "6.2.24.05.25"

    ''' <summary>
    ''' All startup work runs in the constructor, which finishes before Load is raised, so this
    ''' handler has nothing left to do.
    ''' </summary>
    Private Sub SplashSupport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Order matters here: the form is styled and shown first, then the dictionary is filled, then
    ''' the initialize records are prepared, and only then is the path setup panel revealed.
    ''' </summary>
    Public Sub New()
        Try

            InitializeComponent()
            ' Kept hidden until configuration loads, so the user cannot click the path setup link
            ' against half-loaded lists.
            pnlPathSetup.Visible = False
            Label4.Text = talderexSCVersion
            talderexGV.setFormStyleOf(Me)
            btnClose.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            ' Show and Refresh paint the splash right away, so it stays visible while the files
            ' below are read.
            Me.Show()
            Me.Refresh()


            ' The dictionary must be populated before the keys below are assigned and before later
            ' code indexes them.
            talderexGV.galreniaDictionaryAdd()
            ' Fixed values, set before the optional text file can override anything else.
            renriZa.renriZaVariables.galreniaDictionary("messageTitle") = "InfoPlus"
            renriZa.renriZaVariables.galreniaDictionary("versionName") = "SC"

            'update the galreniaDictionary of configurations

            Dim pathFile As String = Path.GetDirectoryName(Application.ExecutablePath) & "\infopathinfo.txt"
            ' If the text file is missing, the six configuration keys keep whatever
            ' galreniaDictionaryAdd put there.
            If My.Computer.FileSystem.FileExists(pathFile) Then
                renriZa.renriZaVariables.galreniaDictionary("galreniaConfig") = talderexGV.talderexTextFileValue(pathFile, "galreniaConfig", False)
                renriZa.renriZaVariables.galreniaDictionary("galreniaStream") = talderexGV.talderexTextFileValue(pathFile, "galreniaStream", False)
                renriZa.renriZaVariables.galreniaDictionary("galreniaRun") = talderexGV.talderexTextFileValue(pathFile, "galreniaRun", False)
                renriZa.renriZaVariables.galreniaDictionary("initPath") = talderexGV.talderexTextFileValue(pathFile, "initPath", False)
                renriZa.renriZaVariables.galreniaDictionary("clientName") = talderexGV.talderexTextFileValue(pathFile, "galreniaClient", False)
                renriZa.renriZaVariables.galreniaDictionary("companyId") = talderexGV.talderexTextFileValue(pathFile, "galreniaCompany", False)

                ' A config value of "ipnreset" deletes the path file so the next start runs
                ' without it. If the file still exists after Delete, the process ends at once.
                If renriZa.renriZaVariables.galreniaDictionary("galreniaConfig") = "ipnreset" Then
                    File.Delete(pathFile)
                    If My.Computer.FileSystem.FileExists(pathFile) Then End
                End If
            End If
            ' Company falls back to "01" when the file is missing or gives no value.
            If renriZa.renriZaVariables.galreniaDictionary("companyId") = String.Empty Then
                renriZa.renriZaVariables.galreniaDictionary("companyId") = "01"
            End If

            ' The run mode picks how lists are populated: "develop" populates with empty paths,
            ' and any other value first rewrites the initialize file to point at the startup
            ' folder.
            Select Case renriZa.renriZaVariables.galreniaDictionary("galreniaRun").ToLower
                Case "develop"

                    ' End stops the whole process when population fails, so the form is never
                    ' shown in an unloaded state.
                    If Not talderexGV.talderexPopulatemList("", "") Then
                        End
                    End If


                Case Else


                    ' The same initialize file is read twice: one copy is the source being
                    ' iterated, the other collects the rewritten records that are written back.
                    Dim inplistInitialize As List(Of renriZa.talderexRAFiles) = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("initialize", 1, 2, "", Application.StartupPath))
                    Dim outlistInitialize As List(Of renriZa.talderexRAFiles) = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("initialize", 1, 2, "", Application.StartupPath))
                    ' initialValue is the stored RootPath, the prefix that gets replaced in every
                    ' record value.
                    Dim initialValue As String = talderexGV.talderexListObject(outlistInitialize, "=", "Value", "", "RootPath", "", "", "")
                    Dim replaceValue As String = Application.StartupPath
                    Dim line As Integer = 0
                    ' The loop runs over inplistInitialize and appends to outlistInitialize, so
                    ' adding records never changes the bounds of the list being iterated.
                    For i As Integer = 0 To inplistInitialize.Count - 1
                        Dim tmprec As New renriZa.talderexRAFiles
                        tmprec.fldGroup = inplistInitialize(i).fldGroup
                        tmprec.fldType = inplistInitialize(i).fldType
                        tmprec.fldId = inplistInitialize(i).fldId
                        tmprec.fldDescription = inplistInitialize(i).fldDescription
                        ' Example: with RootPath "C:\Old", a value "C:\Old\data" and startup
                        ' folder "D:\App", the stored value becomes "D:\App\data". Values without
                        ' the prefix stay as they are.
                        tmprec.fldValue = inplistInitialize(i).fldValue.Replace(initialValue, replaceValue)
                        ' The list helper is called in "-" mode with the record's group and id
                        ' before the rebuilt record is appended.
                        line = talderexGV.talderexListObject(outlistInitialize, "-", "List", inplistInitialize(i).fldGroup, inplistInitialize(i).fldId, "", "", "")
                        outlistInitialize.Add(tmprec)
                    Next i
                    ' Writes the rewritten list back to the initialize file, so populating from
                    ' the startup path below sees the new paths.
                    renriZa.talderexRAFiles.talderexStreamWrite(talderexGV.talderexFileName("initialize", 1, 2, "", Application.StartupPath), outlistInitialize)


                    If Not talderexGV.talderexPopulatemList(Application.StartupPath, "") Then
                        End
                    End If


            End Select




            ' Reached only when nothing above threw. After an exception the error handler runs and
            ' the path setup panel stays hidden.
            pnlPathSetup.Dock = DockStyle.Fill
            pnlPathSetup.Visible = True

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Second stage: the user picks the client folder, the fix status is checked, initialization
    ''' entries are merged from the client's file, activation is read, and the key update panel is
    ''' prepared.
    ''' </summary>
    Private Sub lnklblPathSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnklblPathSetup.Click

        Try
            Dim outlistAppInfoplus As List(Of renriZa.talderexRAFiles) = Nothing
            ' Fills outlistAppInfoplus through ByRef with the chosen folder's initialize records.
            ' Those records supply the server path and ports below.
            clientInitializeCheck(outlistAppInfoplus)

            ' The type is resolved at run time through galreniaReflection, and its methods are
            ' called by name with Invoke.
            Dim systemType As Type = talderexGV.galreniaReflection("6517", "fixsupport")
            Dim systemAssembly As Object = Activator.CreateInstance(systemType)

            Dim fixStatusReturn As New Tuple(Of Boolean, String)(False, "")


            fixStatusReturn = systemType.GetMethod("fixStatus").Invoke(systemAssembly, {talderexSCClass, talderexSCVersion, renriZa.renriZaVariables.dlistVersion, txtUserKey.Text})
            ' A False first item shows the returned message and ends the process, so nothing below
            ' runs without a passing status.
            If Not fixStatusReturn.Item1 Then
                MsgBox(fixStatusReturn.Item2)
                End
            End If


            pnlPathSetup.Visible = False


            ' Develop mode skips the merge. Other modes copy three groups into mlistInitialize.
            Select Case renriZa.renriZaVariables.galreniaDictionary("galreniaRun").ToLower
                Case "develop"


                Case Else
                    Dim outlistInitialize As List(Of renriZa.talderexRAFiles) = Nothing
                    ' talderexPath records get the root prefix replaced with the startup folder,
                    ' except ServerPathDBS, which is taken whole from the client's file.
                    outlistInitialize = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "List", "talderexPath", "", "", "", "")
                    Dim initialValue As String = talderexGV.talderexListObject(outlistInitialize, "=", "Value", "", "RootPath", "", "", "")
                    Dim replaceValue As String = Application.StartupPath
                    Dim line As Integer = 0
                    For i As Integer = 0 To outlistInitialize.Count - 1
                        Dim tmprec As New renriZa.talderexRAFiles
                        tmprec.fldGroup = outlistInitialize(i).fldGroup
                        tmprec.fldType = outlistInitialize(i).fldType
                        tmprec.fldId = outlistInitialize(i).fldId
                        tmprec.fldDescription = outlistInitialize(i).fldDescription
                        Select Case tmprec.fldId
                            Case "ServerPathDBS"
                                tmprec.fldValue = talderexGV.talderexListObject(outlistAppInfoplus, "=", "Value", "talderexPath", "ServerPathDBS", "", "", "")
                            Case Else
                                tmprec.fldValue = outlistInitialize(i).fldValue.Replace(initialValue, replaceValue)
                        End Select
                        line = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "-", "List", outlistInitialize(i).fldGroup, outlistInitialize(i).fldId, "", "", "")
                        renriZa.renriZaVariables.mlistInitialize.Add(tmprec)
                    Next i
                    'server and terminal port

                    outlistInitialize = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "List", "databaseHost", "", "", "", "")
                    For i As Integer = 0 To outlistInitialize.Count - 1
                        Dim tmprec As New renriZa.talderexRAFiles
                        tmprec.fldGroup = outlistInitialize(i).fldGroup
                        tmprec.fldType = outlistInitialize(i).fldType
                        tmprec.fldId = outlistInitialize(i).fldId
                        tmprec.fldDescription = outlistInitialize(i).fldDescription
                        Select Case tmprec.fldId
                            Case "talderexServerPort"
                                tmprec.fldValue = talderexGV.talderexListObject(outlistAppInfoplus, "=", "Value", "", "talderexServerPort", "", "", "")
                            Case "talderexTerminalPort"
                                tmprec.fldValue = talderexGV.talderexListObject(outlistAppInfoplus, "=", "Value", "", "talderexTerminalPort", "", "", "")
                            Case Else
                                Continue For

                        End Select
                        line = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "-", "List", outlistInitialize(i).fldGroup, outlistInitialize(i).fldId, "", "", "")
                        renriZa.renriZaVariables.mlistInitialize.Add(tmprec)
                    Next i

                    ' Same port copy as above, applied to the talderexDbsHost group.
                    outlistInitialize = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "List", "talderexDbsHost", "", "", "", "")
                    For i As Integer = 0 To outlistInitialize.Count - 1
                        Dim tmprec As New renriZa.talderexRAFiles
                        tmprec.fldGroup = outlistInitialize(i).fldGroup
                        tmprec.fldType = outlistInitialize(i).fldType
                        tmprec.fldId = outlistInitialize(i).fldId
                        tmprec.fldDescription = outlistInitialize(i).fldDescription
                        Select Case tmprec.fldId
                            Case "talderexServerPort"
                                tmprec.fldValue = talderexGV.talderexListObject(outlistAppInfoplus, "=", "Value", "", "talderexServerPort", "", "", "")
                            Case "talderexTerminalPort"
                                tmprec.fldValue = talderexGV.talderexListObject(outlistAppInfoplus, "=", "Value", "", "talderexTerminalPort", "", "", "")
                            Case Else
                                Continue For

                        End Select
                        line = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "-", "List", outlistInitialize(i).fldGroup, outlistInitialize(i).fldId, "", "", "")
                        renriZa.renriZaVariables.mlistInitialize.Add(tmprec)
                    Next i

            End Select
            ' The activation file is looked up under the folder chosen in clientInitializeCheck. s
            ' stays Nothing when no path is returned or the file does not exist.
            Dim pathFile As String = talderexGV.talderexFileName("activate", 2, 2, "talderex", renriZa.renriZaVariables.galreniaDictionary("galreniaConfig"))
            Dim s As List(Of vallaDex.galreniaActivateItem) = Nothing
            If pathFile IsNot Nothing Then
                If My.Computer.FileSystem.FileExists(pathFile) Then
                    s = vallaDex.galreniaActivateItem.systemParaRead(pathFile)
                End If
            End If
            If Not s Is Nothing Then
                ' Only the first activation item's product number is used.
                talderexProdNo = s(0).prodNo
            End If

            ' Stays "invalid" when no activation file was read, so the message box shows "invalid"
            ' and the invalid branch below is taken.
            Dim tmpSC As String = "invalid"
            If Not s Is Nothing Then
                systemType = talderexGV.galreniaReflection("6517", "activateMethods")
                systemAssembly = Activator.CreateInstance(systemType)

                ' The validation result string becomes the startup state that decides which prompt
                ' is shown.
                tmpSC = systemType.GetMethod("INFOsaisValidation").Invoke(systemAssembly, {renriZa.renriZaVariables.galreniaDictionary("galreniaConfig")})

            Else

                MsgBox(tmpSC)
            End If

            ' Stored in the dictionary because btnSubmit_Click later sends it to the portal as
            ' prodStat.
            renriZa.renriZaVariables.galreniaDictionary("startupString") = tmpSC
            Dim outstring As String = String.Empty
            ' "invalid" unlocks txtProdNo for manual entry. Any other state looks up the product's
            ' details.
            Select Case renriZa.renriZaVariables.galreniaDictionary("startupString").ToLower
                Case "invalid"
                    txtProdNo.ReadOnly = False
                    outstring = "Enter Product Key"
                    txtProdNo.Select()
                    txtProdNo.Focus()
                Case Else

                    Dim tmpValidCPanel As vallaDex.galreniaActivateItem = cpanel.galreniaActivateDetails(talderexProdNo, False)
                    ' Example: a systemType of "x|y" splits into 2 parts, so the product number is
                    ' prefilled and the focus moves to the update key. Three or more parts produce
                    ' the upgrade message instead.
                    Dim productArray As String() = tmpValidCPanel.systemType.Split("|")

                    If productArray.Length < 3 Then
                        txtProdNo.Text = talderexProdNo
                        outstring = "Click Here"
                        txtUpdateKey.Select()
                        txtUpdateKey.Focus()
                    Else
                        outstring = "Upgrade Support Program and try!"

                    End If
            End Select

            ' The label doubles as a link: clicking it opens the portal through
            ' lblKeyUpdate_Click.
            lblKeyUpdate.Text = outstring & " - Login to Client Portal " + vbNewLine + "Generate Update Key for your Product"

            ' The path panel is swapped for the key panel only after every step above succeeds.
            pnlPathSetup.Visible = False
            pnlKeyUpdate.Dock = DockStyle.Fill
            pnlKeyUpdate.Visible = True
            Me.Refresh()
        Catch ex As Exception
            ' Failures are shown in full in a message box, and the panels stay as they were at the
            ' point of failure.
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Shows a folder picker until the chosen folder yields a readable initialize list. Cancelling
    ''' ends the process.
    ''' </summary>
    Private Sub clientInitializeCheck(ByRef clientInitializeListOf As List(Of renriZa.talderexRAFiles))
        Try
            Dim fbd As New FolderBrowserDialog
            With fbd
                .Description = "Select Infoplus Folder"
            End With

            If Not fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                End
            End If

            ' Saved as galreniaConfig, which later locates the activation file and is passed to
            ' the validation method.
            renriZa.renriZaVariables.galreniaDictionary("galreniaConfig") = fbd.SelectedPath
            clientInitializeListOf = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("initialize", 1, 2, "", renriZa.renriZaVariables.galreniaDictionary("galreniaConfig")))
            'check for initialize file
            If clientInitializeListOf Is Nothing Then
                ' A folder without a readable initialize file opens the picker again, and the
                ' recursion repeats until a list is read or the user cancels.
                clientInitializeCheck(clientInitializeListOf)
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Not bound to any control event. btnSubmit_Click calls it once a key is accepted, and it
    ''' opens the main MDI window with the user record.
    ''' </summary>
    Private Sub lnklblLogin_Click()
        Try
            Dim validLogin As Boolean = False
            Dim rc As New Data.DataTable
            Dim tmpUserRecord As New renriZa.talderexRAFiles
            Dim appPath As String = String.Empty

            ' Picks the settings folder. In develop mode with no initPath, it is RootPath plus the
            ' developer assembly path from dlistVersion.
            Select Case renriZa.renriZaVariables.galreniaDictionary("galreniaRun").ToLower
                Case "develop"
                    If renriZa.renriZaVariables.galreniaDictionary("initPath").Length > 0 Then
                        appPath = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "settingspathRSC", "", "", "")
                    Else
                        appPath = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "RootPath", "", "", "")
                        appPath &= talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "", "renriZaAssembly", "AssemblyPathDeveloper", "", "")
                    End If
                Case Else
                    appPath = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "settingspathRSC", "", "", "")

            End Select

            ' appPath ends up as the full path of the FixTool assembly file, which is then read as
            ' a key/value text file.
            appPath = Path.Combine(appPath, talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "FixTool", "AssemblyFileName", "", ""))

            Dim crpt As New renriZa.talderexCrypt(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "CKValue", "", ""))

            ' The first enabled user row decides the role. Its talderexValue selects which set of
            ' two-letter keys fills the user record.
            Dim tmpTalderexSecurity As DataRow = renriZa.renriZaVariables.fixdetTable.Select("talderexType = 'user' AND talderexUser = 'ENABLE'").FirstOrDefault

            ' ADMIN reads the A keys, SUPPORT reads the S keys, and any other value reads the C
            ' keys. Each set has five keys, mapped to group, type, id, description and value.
            Select Case tmpTalderexSecurity("talderexValue").ToString.ToLower
                Case "ADMIN".ToLower
                    tmpUserRecord.fldGroup = talderexGV.talderexTextFileValue(appPath, "AG", True)
                    tmpUserRecord.fldType = talderexGV.talderexTextFileValue(appPath, "AT", True)
                    tmpUserRecord.fldId = talderexGV.talderexTextFileValue(appPath, "AI", True)
                    tmpUserRecord.fldDescription = talderexGV.talderexTextFileValue(appPath, "AD", True)
                    tmpUserRecord.fldValue = talderexGV.talderexTextFileValue(appPath, "AV", True)

                Case "SUPPORT".ToLower
                    tmpUserRecord.fldGroup = talderexGV.talderexTextFileValue(appPath, "SG", True)
                    tmpUserRecord.fldType = talderexGV.talderexTextFileValue(appPath, "ST", True)
                    tmpUserRecord.fldId = talderexGV.talderexTextFileValue(appPath, "SI", True)
                    tmpUserRecord.fldDescription = talderexGV.talderexTextFileValue(appPath, "SD", True)
                    tmpUserRecord.fldValue = talderexGV.talderexTextFileValue(appPath, "SV", True)

                Case Else
                    tmpUserRecord.fldGroup = talderexGV.talderexTextFileValue(appPath, "CG", True)
                    tmpUserRecord.fldType = talderexGV.talderexTextFileValue(appPath, "CT", True)
                    tmpUserRecord.fldId = talderexGV.talderexTextFileValue(appPath, "CI", True)
                    tmpUserRecord.fldDescription = talderexGV.talderexTextFileValue(appPath, "CD", True)
                    tmpUserRecord.fldValue = talderexGV.talderexTextFileValue(appPath, "CV", True)


            End Select
            ' Once the record is built, login always proceeds. There is no further check between
            ' building the record and opening the window.
            validLogin = True
            If validLogin Then
                pnlPathSetup.Visible = False
                ' userId comes from the record's group and userCode from its description, and
                ' these are what the title bar and later screens read.
                renriZa.renriZaVariables.galreniaDictionary("userId") = tmpUserRecord.fldGroup
                renriZa.renriZaVariables.galreniaDictionary("userCode") = tmpUserRecord.fldDescription
                renriZa.renriZaVariables.galreniaDictionary("userName") = String.Empty

                renriZa.renriZaVariables.galreniaDictionary("counterNo") = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "CounterNo", "", "", "")

                Dim tmpMenuOptions() As String = {"", ""}
                ' The MDI parent receives the menu options and the user record, and it is stored
                ' in the shared variables so other forms can reach it.
                Dim mdiParentForm As New renriZa.talderexMdiParent(New Object() {tmpMenuOptions, tmpUserRecord})
                renriZa.renriZaVariables.mdiParentForm = mdiParentForm
                With mdiParentForm
                    ' The title adds terminal, company, financial year, user and today's date,
                    ' each separated by five spaces, a "║" and five more spaces.
                    .Text = mdiParentForm.Text & Space(5) & "║" & Space(5) & "Terminal: " & renriZa.renriZaVariables.galreniaDictionary("counterNo") & Space(5) & "║" & Space(5) & renriZa.renriZaVariables.galreniaDictionary("companyName") & Space(5) & "║" & Space(5) & renriZa.renriZaVariables.galreniaDictionary("financialYear") & Space(5) & "║" & Space(5) & renriZa.renriZaVariables.galreniaDictionary("userId") & Space(5) & "║" & Space(5) & Now.Date

                    .tsbDateTime.Text = Now
                    ' A "new" startup state is turned into "INVALID" before the main window opens.
                    If renriZa.renriZaVariables.galreniaDictionary("startupString").ToLower = "NEW".ToLower Then
                        renriZa.renriZaVariables.galreniaDictionary("startupString") = "INVALID"
                    End If

                    .Show()
                End With

            End If

        Catch ex As Exception
            ' versionName is set to "AV" before the error handler runs, so the handler sees that
            ' value when login fails.
            renriZa.renriZaVariables.galreniaDictionary("versionName") = "AV"
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Close alone would only close this form. End then stops the entire process, including any MDI
    ''' window already opened.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Try
            Me.Close()
            End
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub btnClose_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.MouseEnter
        Try
            ' Hover highlight, which MouseLeave restores to SteelBlue.
            btnClose.BackColor = Color.Crimson
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub btnClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.MouseLeave
        Try
            btnClose.BackColor = Color.SteelBlue
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#Region "validate user"

    ''' <summary>
    ''' Third stage: an ADMIN user skips the key check. Anyone else must match a portal record for
    ''' the product number, today's UTC date and the typed update key.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click

        Try
            Dim tmpTalderexSecurity As DataRow = renriZa.renriZaVariables.fixdetTable.Select("talderexType = 'user' AND talderexUser = 'ENABLE'").FirstOrDefault


            Dim validKey As Boolean = False
            ' The check compares lowercase strings, so ADMIN matches in any case.
            If tmpTalderexSecurity("talderexValue").ToString.ToLower = "ADMIN".ToLower Then
                validKey = True

            End If
            If Not validKey Then
                Dim url As String = ""
                ' The URL is FixFolder, then "/", then UpdateKeyFetch, then a query with prodNo
                ' from the text box and prodStat as the lowercase startup state.
                url = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "FixTool", "FixFolder", "", "")
                url &= "/" & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "FixTool", "UpdateKeyFetch", "", "")
                url &= "?"
                url &= "prodNo=" & Me.txtProdNo.Text
                url &= "&prodStat=" & renriZa.renriZaVariables.galreniaDictionary("startupString").ToLower

                Dim tmpString As String = cpanel.isaisrunWebFile(url, "ISAISY20")

                ' An empty response leaves validKey False and falls through to the invalid key
                ' message.
                If tmpString.Length > 0 Then
                    lblResult.Text = String.Empty

                    ' Records are separated by "#". Each record holds comma-separated "name=value"
                    ' fields, read by position, and the names are ignored.
                    For Each rec As String In tmpString.Split("#")
                        If rec.Length > 0 Then
                            ' Example: for "a=P1,b=<today>,c=K9,d=full", the product must be "P1",
                            ' field b must be today's UTC date as yyyy-MM-dd, and the key must be
                            ' "K9". The new startup state is then "full".
                            If rec.Split(",")(0).Split("=")(1).Trim = Me.txtProdNo.Text Then

                                ' The date is taken in UTC, so near midnight it can differ from
                                ' the local date.
                                If rec.Split(",")(1).Split("=")(1).Trim = (DateTime.UtcNow().ToString("yyyy-MM-dd")) Then
                                    ' Empty records are skipped. A malformed non-empty record with
                                    ' fewer than four fields, or with no "=", throws and is
                                    ' reported by the catch below.
                                    If rec.Split(",")(2).Split("=")(1).Trim = Me.txtUpdateKey.Text.Trim Then
                                        validKey = True
                                        renriZa.renriZaVariables.galreniaDictionary("startupString") = rec.Split(",")(3).Split("=")(1).Trim
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

            End If

            ' Only a validated key, or an ADMIN user, reaches the login.
            If validKey = True Then
                lnklblLogin_Click()
            End If

            ' On failure the caret moves to the end of the update key, so the user can correct it
            ' without retyping.
            If validKey = False Then
                lblResult.Text = "Invalid Key, Please Try Again!"
                txtUpdateKey.SelectionStart = txtUpdateKey.TextLength
                txtUpdateKey.Select()
                txtUpdateKey.Focus()
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub



#End Region


    ''' <summary>
    ''' Opens the client portal in the default browser, where the update key is generated.
    ''' </summary>
    Private Sub lblKeyUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblKeyUpdate.Click
        Try
            Dim url As String = "http://www.vendor-portal.example/"
            System.Diagnostics.Process.Start(url)

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub txtProdNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProdNo.Click
        Try
            ' The product number is copied only when it is non-empty, because Clipboard.SetText
            ' throws on an empty string.
            If txtProdNo.TextLength > 0 Then
                Clipboard.SetText(txtProdNo.Text)
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
End Class
