' Routes every menu, link-label and label click to its action, using the third comma-separated
' field of the clicked item's talderexRAFiles value as the menu key. Before dispatching, the key
' passes up to three gates that can end the click early: a disabled-menu lookup outside the
' current-year database, an internal-action flag, and an aging setting. Depending on the key, the
' handler then opens an option list, runs a reflected tools or posting method after a typed
' confirmation, starts the shared background worker with parameters left in generalStringVar, logs
' a user in, exits the application, or loads a module form from an assembly file and shows it as a
' maximised MDI child. The shared fields menuSpec, mdiFrmCall, userSpec and generalStringVar carry
' state between this handler, the worker and the forms it opens. Paths that reach parentExit clear
' mdiFrmCall(1); paths that use Exit Sub skip that step.
Imports MySql.Data.MySqlClient
Imports System.ComponentModel
Imports System.Data.SqlTypes
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Reflection
Imports renriZa.renriZaVariables

Partial Public Class talderexMdiParent
    Inherits Form

    ''' <summary>
    ''' Shared click handler for menu items, link labels and labels, whose Tag holds an talderexRAFiles.
    ''' For any other sender type, menuSpec keeps the value from the previous click.
    ''' </summary>
    Sub ClickHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Holds the key every later check and branch uses, for example "0011" when fldValue is
            ' "a,b,0011,c"; a value with fewer than three comma-separated parts raises an
            ' exception that the Catch passes to talderexErrorHandler.
            Dim menuKey As String
            Dim myForm As Form = Nothing
            If TypeOf sender Is ToolStripMenuItem Then        ' talderexRAFiles
                menuSpec = CType(CType(sender, ToolStripMenuItem).Tag, talderexRAFiles)
            ElseIf TypeOf sender Is LinkLabel Then
                menuSpec = CType(CType(sender, LinkLabel).Tag, talderexRAFiles)
            ElseIf TypeOf sender Is Label Then
                menuSpec = CType(CType(sender, Label).Tag, talderexRAFiles)
            End If
            ' The menu is marked before any gate runs, so it is marked even when a later check
            ' ends the click.
            markEditMenu(menuSpec, True)
            menuKey = menuSpec.fldValue.Split(",")(2)

            Dim menuType As String = galreniaDictionary("databaseYear").ToLower
            ' The disabled-menu list is consulted only when the database year is not "talderex_curr";
            ' in the current year every menu passes this check.
            If menuType <> "talderex_curr" Then
                If talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0011", "DisabledMenus", "", "", menuKey) = "DISABLED" Then       '@: set disabled menus
                    Exit Sub
                End If
            End If
            ' When the internal flag is set and the internal value is "0003", every menu click
            ' ends here, before any action runs.
            If CBool(galreniaDictionary("InternalFlag")) Then
                Dim internalAction As String = galreniaDictionary("InternalValue")
                Select Case internalAction
                    Case "0003"
                        Exit Sub
                    Case Else
                End Select
            End If
            ' This Select is separate from the dispatch below it, so "54" is blocked only while
            ' the "Aging Entry" row holds "ENABLE"; otherwise it continues and, matching no
            ' explicit case, reaches Case Else and is loaded as a module form.
            Select Case menuKey
                Case "54"
                    Dim RcnSetting As String = defaultTbl.Select("flddescription = 'Aging Entry'").FirstOrDefault()("fldvalue")
                    If RcnSetting = "ENABLE" Then
                        Exit Sub
                    End If
            End Select
            Select Case menuKey
                ' Each option-list case records the key in mdiFrmCall(0), raises optionlist1 above
                ' other controls, clears its active control, then calls talderexCustomOptions with
                ' "custom", the key, a scope value (empty, companyId or branchNo) and a numeric
                ' argument that differs by menu (2, 1 or 0).
                Case "0010"        ' Setup Company and Branches
                    mdiFrmCall(0) = menuKey
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    Dim display As String = talderexGV.talderexCustomOptions("custom", menuKey, "", 2, Nothing, "", "")
                Case "0011"        ' Setup Financial Year
                    mdiFrmCall(0) = menuKey
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    Dim display As String = talderexGV.talderexCustomOptions("custom", menuKey, galreniaDictionary("companyId"), 1, Nothing, "", "")
                Case "0012"        ' Setup System Counter
                    mdiFrmCall(0) = menuKey
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    Dim display As String = talderexGV.talderexCustomOptions("custom", menuKey, galreniaDictionary("branchNo"), 0, Nothing, "", "")
                Case "0014"        ' Setup Bank Accounts
                    ' Unlike the other option-list cases, this one leaves mdiFrmCall(0) as it was.
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    Dim display As String = talderexGV.talderexCustomOptions("custom", menuKey, galreniaDictionary("branchNo"), 0, Nothing, "", "")
                Case "0013", "0015", "0016", "0017", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600"
                    mdiFrmCall(0) = menuKey
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    Dim display As String = talderexGV.talderexCustomOptions("custom", menuKey, galreniaDictionary("companyId"), 0, Nothing, "", "")
                Case "6501"
                    mdiFrmCall(0) = menuKey
                    ' Continues only if the user types "confirm" in any letter case; Cancel
                    ' returns an empty string, which fails the test and jumps to parentExit. The
                    ' width and height divided by three set the prompt position.
                    Dim answer As String = InputBox("Type Confirmation Text.", "InfoPlus", String.Empty, Me.Width / 3, Me.Height / 3)
                    If answer.ToLower <> "confirm" Then
                        GoTo parentExit
                    End If
                    ' The returned type is created through its parameterless constructor, and its
                    ' method is found by name and invoked with no arguments; if either step fails,
                    ' the exception goes to the Catch.
                    Dim methodType As Type = talderexGV("6519", "galreniaPostingMethods")
                    Dim objCheck As Object = Activator.CreateInstance(methodType)
                    Dim actResult As Boolean
                    actResult = methodType.GetMethod("invoiceTrackingBulkPost").Invoke(objCheck, New Object() {})
                Case "9602"        ' talderexPath
                    mdiFrmCall(0) = menuKey
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    ' These "initialize" cases pass the setting name itself, such as
                    ' "talderexPath", in place of the menu key.
                    Dim display As String = talderexGV.talderexCustomOptions("initialize", "talderexPath", "", 0, Nothing, "", "")
                Case "9603"        ' talderexDbsHost
                    mdiFrmCall(0) = menuKey
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    Dim display As String = talderexGV.talderexCustomOptions("initialize", "talderexDbsHost", "", 0, Nothing, "", "")
                Case "9604"        ' appServer
                    mdiFrmCall(0) = menuKey
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    Dim display As String = talderexGV.talderexCustomOptions("initialize", "appServer", "", 0, Nothing, "", "")
                Case "9605"        ' appTCode
                    mdiFrmCall(0) = menuKey
                    Dim answer As String = InputBox("Type Confirmation Text.", "InfoPlus", String.Empty, Me.Width / 3, Me.Height / 3)
                    If answer.ToLower <> "confirm" Then
                        GoTo parentExit
                    End If
                    Dim methodType As Type = talderexGV("6516", "galreniaToolsMethods")
                    Dim objCheck As Object = Activator.CreateInstance(methodType)
                    Dim actResult As Boolean
                    actResult = methodType.GetMethod("talderexTerminalDefaults").Invoke(objCheck, New Object() {})
                Case "9606"
                    mdiFrmCall(0) = menuKey
                    Dim answer As String = InputBox("Type Confirmation Text.", "InfoPlus", String.Empty, Me.Width / 3, Me.Height / 3)
                    If answer.ToLower <> "confirm" Then
                        GoTo parentExit
                    End If
                    Dim methodType As Type = talderexGV("6516", "galreniaToolsMethods")
                    Dim objCheck As Object = Activator.CreateInstance(methodType)
                    Dim actResult As Boolean
                    actResult = methodType.GetMethod("talderexClientDefaults").Invoke(objCheck, New Object() {})
                Case "9608"        ' talderexDbsActive
                    mdiFrmCall(0) = menuKey
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing
                    Dim display As String = talderexGV.talderexCustomOptions("initialize", "talderexDbsActive", "", 0, Nothing, "", "")
                Case "0020"        ' Communicator
                    mdiFrmCall(0) = menuKey
                Case "0021"        ' Message Board
                    mdiFrmCall(0) = menuKey
                Case "0023"        ' Connect to Host
                    ' The wait cursor covers the synchronous connect call, and a message is shown
                    ' only when it returns True; a failed attempt shows nothing here.
                    Me.Cursor = Cursors.WaitCursor
                    Dim connectAttempt As Boolean = talderexGV.talderexMySQLConnect
                    If connectAttempt Then
                        MessageBox.Show("Connected to Host!", galreniaDictionary("messageTitle"), _
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    Me.Cursor = Cursors.Default
                Case "0030", "0031", "0035", "6801", "SR01", "J001", "9611", "9612"     '@: set record index
                    mdiFrmCall(0) = menuKey
                    Dim actResult As DialogResult
                    ' The dialog is opened in "Index" mode for the key in mdiFrmCall(0), and only
                    ' a Yes result starts work.
                    Dim talderexMessage As New talderexMessage(New Object() {"Index", mdiFrmCall(0)})
                    actResult = talderexMessage.ShowDialog(Me)
                    If actResult = DialogResult.Yes Then
                        generalStringVar = String.Empty
                        ' Joins the dialog strings into one comma-separated value, for example
                        ' {"a","b"} gives "a,b," and then "a,b"; TrimEnd removes every trailing
                        ' comma, so {"a",""} also ends as "a".
                        For Each dataString As String In talderexMessage.talderexMsgString
                            generalStringVar += dataString & ","
                        Next
                        generalStringVar = generalStringVar.TrimEnd(",")
                        bw.WorkerReportsProgress = True
                        ' The worker is started only when idle, so a second click while it runs
                        ' fills generalStringVar again without starting a new run.
                        If Not bw.IsBusy Then
                            galreniaDictionary("statusString") = menuSpec.fldId
                            tsbPg.Value = 0
                            Cursor.Current = Cursors.WaitCursor
                            bw.RunWorkerAsync()
                        End If
                        ' RunWorkerAsync returns at once, so the bar shows 50 % right after the
                        ' start, and it also shows 50 % when the worker was already busy.
                        tsbPg.Value = 50
                        pgText.Text = 50 & " %"
                    End If
                    talderexMessage.Close()
                    talderexMessage = Nothing
                Case "0032"                         '@: backup menu
                    mdiFrmCall(0) = menuKey
                    Dim actResult As DialogResult
                    ' Backup needs both the typed confirmation and a Yes from the "BackUp" dialog;
                    ' either refusal jumps to parentExit before the worker is touched.
                    Dim answer As String = InputBox("Type Confirmation Text.", "InfoPlus", String.Empty, Me.Width / 3, Me.Height / 3)
                    If answer.ToLower <> "confirm" Then
                        GoTo parentExit
                    End If
                    Dim talderexMessage As New talderexMessage(New Object() {"BackUp", mdiFrmCall(0)})
                    actResult = talderexMessage.ShowDialog(Me)
                    If actResult = DialogResult.Yes Then
                        generalStringVar = String.Empty
                        For Each dataString As String In talderexMessage.talderexMsgString
                            generalStringVar += dataString & ","
                        Next
                        generalStringVar = generalStringVar.TrimEnd(",")
                    Else
                        GoTo parentExit
                    End If
                    bw.WorkerReportsProgress = True
                    If Not bw.IsBusy Then
                        tsbPg.Value = 0
                        galreniaDictionary("statusString") = menuSpec.fldId
                        Cursor.Current = Cursors.WaitCursor
                        bw.RunWorkerAsync()
                    End If
                Case "0033"
                    mdiFrmCall(0) = menuKey
                    Dim answer As String = InputBox("Type Confirmation Text.", "InfoPlus", String.Empty, Me.Width / 3, Me.Height / 3)
                    If answer.ToLower <> "confirm" Then
                        GoTo parentExit
                    End If
                    ' For restore, generalStringVar holds the chosen folder path; cancelling the
                    ' folder dialog skips the worker.
                    Dim folderBrowseUs As New FolderBrowserDialog
                    folderBrowseUs.Description = "Select Restore Folder."
                    If folderBrowseUs.ShowDialog() = DialogResult.OK Then
                        generalStringVar = folderBrowseUs.SelectedPath
                    Else
                        GoTo parentExit
                    End If
                    bw.WorkerReportsProgress = True
                    If Not bw.IsBusy Then
                        galreniaDictionary("statusString") = menuSpec.fldId
                        tsbPg.Value = 0
                        Cursor.Current = Cursors.WaitCursor
                        bw.RunWorkerAsync()
                    End If

                Case "0038"            ' set defaults
                    mdiFrmCall(0) = menuKey
                    Dim answer As String = InputBox("Type Confirmation Text.", "InfoPlus", String.Empty, Me.Width / 3, Me.Height / 3)
                    If answer.ToLower <> "confirm" Then
                        GoTo parentExit
                    End If
                    Dim methodType As Type = talderexGV("6516", "galreniaToolsMethods")
                    Dim objCheck As Object = Activator.CreateInstance(methodType)
                    Dim actResult As Boolean
                    actResult = methodType.GetMethod("talderexDefaultSet").Invoke(objCheck, New Object() {})
                Case "0039"         '@: copy to/from live files
                    mdiFrmCall(0) = menuKey
                    Dim answer As String = InputBox("Type Confirmation Text.", "InfoPlus", String.Empty, Me.Width / 3, Me.Height / 3)
                    If answer.ToLower <> "confirm" Then
                        GoTo parentExit
                    End If
                    Dim folderPath As String = String.Empty
                    Dim fromFile As Array = New Object() {}
                    ' The script file is scrypt.txt in the configured ToolsPath folder, and when
                    ' the file is absent the click ends without a message.
                    folderPath = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "")
                    folderPath += "\scrypt.txt"
                    If Not My.Computer.FileSystem.FileExists(folderPath) Then
                        GoTo parentExit
                    End If
                    Dim file1 As String = File.ReadAllText(folderPath)
                    ' The first ";"-separated token picks the action, compared in lower case on
                    ' both sides, so "backupdbs" and "BackupDbs" both match.
                    fromFile = file1.Split(";")
                    If fromFile.Length <= 0 Then
                        GoTo parentExit
                    Else
                        Select Case fromFile(0).ToString.ToLower
                            Case "BackupDbs".ToLower, "BackupTables".ToLower, "BackupQuery".ToLower, "BackupStructure".ToLower, "BackupTrigger".ToLower
                                ' The configured BackupPath is the default; the dialog starts
                                ' there, and Cancel keeps that default because generalStringVar is
                                ' changed only on OK.
                                Dim backFolder As String = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "BackupPath", "", "", "")
                                generalStringVar = backFolder
                                Dim folderBrowseUs As New FolderBrowserDialog
                                folderBrowseUs.ShowNewFolderButton = True
                                folderBrowseUs.RootFolder = Environment.SpecialFolder.MyComputer
                                folderBrowseUs.SelectedPath = backFolder
                                folderBrowseUs.Description = "Select Backup Folder." & vbNewLine & _
                                "Click Cancel to set Default folder." & vbNewLine & "(" & generalStringVar & ")"
                                If folderBrowseUs.ShowDialog = DialogResult.OK Then
                                    generalStringVar = folderBrowseUs.SelectedPath
                                End If
                                ' Each run gets its own subfolder named by the current time as 14
                                ' digits (year, month, day, hour, minute, second), so repeated
                                ' backups into one folder do not share a target.
                                generalStringVar = Path.Combine(generalStringVar, Now.ToString("yyyyMMddHHmmss"))
                                ' This path does not set galreniaDictionary("statusString"), so it
                                ' keeps whatever value an earlier worker start left there.
                                bw.WorkerReportsProgress = True
                                If Not bw.IsBusy Then
                                    tsbPg.Value = 0
                                    Cursor.Current = Cursors.WaitCursor
                                    bw.RunWorkerAsync()
                                End If
                            Case Else
                                ' Any other script command is handed to talderexExecuteFile with an
                                ' empty string.
                                generalStringVar = ""
                                Dim methodType As Type = talderexGV("6516", "galreniaToolsMethods")
                                Dim objCheck As Object = Activator.CreateInstance(methodType)
                                Dim actResult As Boolean = methodType.GetMethod("talderexExecuteFile").Invoke(objCheck, New Object() {generalStringVar})
                        End Select
                    End If

                Case "0036"                         '@: login
                    Dim actResult As DialogResult
                    Dim completeLogin As Boolean = False
                    ' A Yes from the "Login" dialog supplies five strings in a fixed order (group,
                    ' type, id, description, value) that fill userSpec.
                    Dim talderexMessage As New talderexMessage(New Object() {"Login", mdiFrmCall(0)})
                    actResult = talderexMessage.ShowDialog(Me)
                    If actResult = DialogResult.Yes Then
                        userSpec.fldGroup = talderexMessage.talderexMsgString(0)
                        userSpec.fldType = talderexMessage.talderexMsgString(1)
                        userSpec.fldId = talderexMessage.talderexMsgString(2)
                        userSpec.fldDescription = talderexMessage.talderexMsgString(3)
                        userSpec.fldValue = talderexMessage.talderexMsgString(4)
                        completeLogin = True
                    Else
                        ' Cancelling disposes the dialog and leaves with Exit Sub, so mdiFrmCall
                        ' is not reset and parentExit does not run.
                        talderexMessage.Dispose()
                        Exit Sub
                    End If
                    If completeLogin Then
                        ' Replaces mdiFrmCall with a new two-element array, so the keys held from
                        ' the previous session are dropped.
                        mdiFrmCall = {"", ""}
                        ' The user code is taken from the fourth string, the same value stored in
                        ' userSpec.fldDescription, and the user name is cleared.
                        galreniaDictionary("userCode") = talderexMessage.talderexMsgString(3)
                        galreniaDictionary("userName") = String.Empty
                        ' The title joins terminal, financial year, user group and today's date,
                        ' with "║" between each pair and five spaces on both sides of each
                        ' separator.
                        Me.Text = "InfoPlus" & Space(5) & "║" & Space(5) & "Terminal: " & galreniaDictionary("counterNo") & Space(5) & _
                            "║" & Space(5) & galreniaDictionary("financialYear") & Space(5) & "║" & Space(5) & talderexMessage.talderexMsgString(0) & _
                            Space(5) & "║" & Space(5) & Now.Date
                        ' The Close All menu item's click runs before setMenuList rebuilds the
                        ' menus from the fifth login string.
                        CloseAllToolStripMenuItem.PerformClick()
                        setMenuList(talderexMessage.talderexMsgString(4))
                    End If
                    talderexMessage.Close()
                    talderexMessage = Nothing
                Case "0037"
                    Application.Exit()
                Case Else
                    mdiFrmCall(0) = menuKey
                    Dim dbTools As New talderexDatabaseTools
                    ' The tab caption is the menu's fldId followed by five spaces, and that same
                    ' text is later given to the opened form as its Text.
                    tabCation = menuSpec.fldId
                    tabCation += Space(5)
                    ' The module form is loaded and opened only when talderexTabedFormDisplay returns
                    ' True.
                    If talderexTabedFormDisplay(tabCation) Then
                        ' Three lookups locate the form: the menu key gives its project version
                        ' and form name, and the project version gives the assembly file name.
                        Dim chkAssemblyVersion As String = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", menuKey, "", "ProjectVersion", "", "")
                        Dim frmName As String = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", menuKey, "", "FormName", "", "")
                        Dim assemblyRoot As String = talderexGV.talderexListObject(dlistVersion, "=", "Value", chkAssemblyVersion, "", "AssemblyFileName", "", "")
                        Dim assemblyPath As String = String.Empty
                        ' In "develop" runs a non-empty initPath selects settingspathRSC;
                        ' otherwise RootPath is joined directly to AssemblyPathDeveloper with no
                        ' separator added, so the configured values must supply it. Every other
                        ' run mode uses settingspathRSC.
                        Select Case galreniaDictionary("galreniaRun").ToLower
                            Case "develop"
                                If (galreniaDictionary("initPath").Length > 0) Then
                                    assemblyPath = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "settingspathRSC", "", "", "")
                                Else
                                    assemblyPath = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "RootPath", "", "", "")
                                    assemblyPath &= talderexGV.talderexListObject(dlistVersion, "=", "Value", chkAssemblyVersion, "", "AssemblyPathDeveloper", "", "")
                                End If
                            Case Else
                                assemblyPath = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "settingspathRSC", "", "", "")
                        End Select
                        ' For version "SC" the form name is used as is; for other versions a
                        ' ScreenResolution value from mlistCustom is appended to it unless that
                        ' value is empty or "default" in any letter case.
                        Select Case galreniaDictionary("versionName").ToLower
                            Case "SC".ToLower
                            Case Else
                                Dim screenDefinition As String = talderexGV.talderexListObject(mlistCustom, "=", "Value", menuKey, "ScreenResolution", "", "", "")
                                Dim useDefault As Boolean = (screenDefinition Is String.Empty OrElse screenDefinition.ToLower = "Default".ToLower)
                                If Not useDefault Then
                                    frmName &= screenDefinition
                                End If
                        End Select
                        ' The last four characters of the file name are removed to give the
                        ' namespace, for example "Sales.dll" with form "frmInvoice" gives
                        ' "Sales.frmInvoice".
                        Dim compoundName As String = assemblyRoot.Substring(0, assemblyRoot.Length - 4) & "." & frmName
                        ' The form class needs a constructor that takes these three values in this
                        ' order: mdiFrmCall, userSpec and menuSpec.
                        Dim argList() As Object = {mdiFrmCall, userSpec, menuSpec}
                        ' The assembly is loaded from the folder and file found above, and the
                        ' type name is matched with case sensitivity because the ignoreCase
                        ' argument is False.
                        Dim asm As Assembly = Reflection.Assembly.LoadFrom(assemblyPath & "\" & assemblyRoot)
                        myForm = asm.CreateInstance(compoundName, False, BindingFlags.CreateInstance, _
                                                        Nothing, argList, Nothing, Nothing)
                        asm = Nothing
                        ' The form becomes a borderless, maximised MDI child of this window, with
                        ' no icon and no minimise or maximise buttons, captioned with the tab
                        ' text.
                        With myForm
                            .MdiParent = Me
                            .Text = tabCation
                            .AccessibleDescription = String.Empty
                            .AccessibleDefaultActionDescription = True.ToString
                            .WindowState = FormWindowState.Maximized
                            .MaximizeBox = False
                            .MinimizeBox = False
                            .ShowIcon = False
                            .FormBorderStyle = Windows.Forms.FormBorderStyle.None
                            .Show()
                        End With
                    End If
            End Select
' Both the normal end of the dispatch and every GoTo reach this label, and it clears only the
' second mdiFrmCall slot.
parentExit:
            mdiFrmCall(1) = String.Empty
        Catch ex As Exception
            ' Any exception raised in the gates or the dispatch, including those from reflected
            ' calls and assembly loading, is passed to talderexErrorHandler rather than rethrown.
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
End Class
