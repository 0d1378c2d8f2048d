' Runs license activation and validation from a control-panel form. A submit first requires the
' product's activation-count record to carry the "NewEntry" flag. It then loads the local system
' details into systemDetail and the server record into activateDetail, and either configures the
' product as new or updates an existing entry. Validation reads the stored activate, registry,
' system and licence records and passes each to cPnl.validateEntry, then calls a validate-flag
' URL. systemDetail and activateDetail are shared across handlers, so the verify and activate
' methods depend on the submit (or client) handler having set them first. The connection checkbox
' decides whether the cPnl server calls run or whether results stay local.
Imports renriZa
Imports renriZa.renriZaVariables

''' <summary>
''' Control-panel form for server activation, validation, client configuration and update-key
''' generation. Each handler catches its own exceptions and passes them to talderexErrorHandler, so a
''' failure never leaves the handler.
''' </summary>
Public Class galreniaActivate
    ''' <summary>
    ''' Supplies the local system parameters through sysPara, and the registry records through
    ''' registryParaRead, for both the submit and the validate paths.
    ''' </summary>
    Dim sysD As galreniaSystemPara
    ''' <summary>
    ''' Scratch path reused by several handlers. Each handler overwrites it before reading it, so no
    ''' value is carried between handlers.
    ''' </summary>
    Dim aPath As String
    Private WithEvents talderexGV As renriZaVariables
    ''' <summary>
    ''' Declared WithEvents so that cPnl_processFlagChanged receives its processFlagChanged event,
    ''' which is where the licence server file is written after a download.
    ''' </summary>
    Private WithEvents cPnl As vallaDex.cPanelClass
    Private galreniaIStyle As galreniaInterfaceStyle
    ''' <summary>
    ''' Taken from the first constructor argument. Only its first element is read, as trnType.
    ''' </summary>
    Private mdiFrmCall() As String
    Private userSpec As talderexRAFiles
    Private trnType As String
    ''' <summary>
    ''' Details of this machine from sysD.sysPara. The submit handler and the client-activation
    ''' handler set it, and the verify and activate methods read it.
    ''' </summary>
    Private systemDetail As galreniaActivateItem
    ''' <summary>
    ''' Server-side activation record for the entered product id. It is filled in by the submit
    ''' handler, changed in memory by activateNew or activateExisting, and later passed to
    ''' createLisenceServer.
    ''' </summary>
    Private activateDetail As galreniaActivateItem
    Private WithEvents UDBcsClass As galreniaUDBClientServer
    ''' <summary>
    ''' Expects parString(0) to be a String array and parString(1) to be a talderexRAFiles. If a
    ''' conversion or index fails, the exception is caught before InitializeComponent runs, so the
    ''' form's controls are never created.
    ''' </summary>
    Public Sub New(ParamArray parString() As Object)
        ' This call is required by the designer.
        Try
            talderexGV = New renriZaVariables
            cPnl = New cPanelClass
            sysD = New galreniaSystemPara
            galreniaIStyle = New galreniaInterfaceStyle
            UDBcsClass = New galreniaUDBClientServer
            ' Assigning an Object to a String array works through implicit late-bound conversion.
            ' A value of any other type throws here.
            mdiFrmCall = parString(0)
            userSpec = DirectCast((parString(1)), talderexRAFiles)
            trnType = mdiFrmCall(0)
            InitializeComponent()
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub
    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles _
                   btnSubmit.Click
        Try
            'Variable Initialization
            Dim isValid As Boolean = False
            ' The button stays disabled after this handler ends. Only LLblActivateServer_Click
            ' enables it again, so each submit requires reopening the activate panel.
            btnSubmit.Enabled = False
            lblMessage.Text = ""
            Dim aPathFolder As String = String.Empty
            'Config path
            Dim sysVersionName As String = renriZaVariables.galreniaDictionary("versionName").ToLower
            ' The folder is set only for the "SC" version, compared case-insensitively. For any
            ' other version it stays empty, and activateNew then falls back to the RootPath value
            ' from the initialize list.
            If sysVersionName = "SC".ToLower Then aPathFolder = renriZaVariables.galreniaDictionary("galreniaConfig") 'eg P152090001 (pid)
            'Verify and Set System Details
            updateMessage("Verifying Update Status ................")
            ' Nothing is configured unless the activation-count record for the typed product id
            ' matches exactly and carries the "NewEntry" flag. Any exception inside the check also
            ' yields False and leads to the "Invalid Configuration Status" message.
            If verifyActivateFlag(chkboxConnection.Checked) = True Then 'eg 0000000001NewEntry CS/SC
                'Setting activate system details 
                updateMessage("Verifying Configuration ................")
                ' These two assignments must run before the verify methods below, because those
                ' methods read systemDetail and activateDetail and would otherwise see Nothing or
                ' stale values.
                systemDetail = sysD.sysPara(aPathFolder) 'eg sysdet 00000000200 ..
                activateDetail = cPnl.galreniaActivateDetails(txtActivateProductId.Text, chkboxConnection.Checked)
                'Verify path 
                If verifyActivationNew() = True Then
                    'Activating system as new
                    updateMessage("Configuring as New  ................")
                    If activateNew(aPathFolder) = True Then
                        isValid = True
                    Else
                        updateMessage("New Configure Failed  ................")
                    End If
                ElseIf verifyActivationExisting(aPathFolder) = True Then
                    'Updating activation values
                    updateMessage("Updating Configuration ................")
                    If activateExisting() = True Then
                        isValid = True
                    Else
                        updateMessage("Configuration Update Failed ................")
                    End If
                Else
                    updateMessage("Cannot Configure  ................")
                End If
            Else
                updateMessage("Invalid Configuration Status................")
            End If

            ' File extraction runs only after a successful activation. The checkbox picks
            ' validateTptFile when checked and validateDnlFile otherwise, and both are given the
            ' same product id.
            If isValid = True Then
                updateMessage("Extracting New Files ................")
                If chkboxConnection.Checked = True Then
                    If cPnl.validateTptFile(txtActivateProductId.Text) = True Then
                        updateMessage("Updating Files ................")
                    Else
                        updateMessage("Error Extracting Files ................")
                    End If
                Else
                    If cPnl.validateDnlFile(txtActivateProductId.Text) = True Then
                        updateMessage("Updating Files ................")
                    Else
                        updateMessage("Error Extracting Files ................")
                    End If
                End If
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Recognises an unactivated server record. The product number must equal the text box exactly.
    ''' Each of the remaining six fields must equal its placeholder ("dip", "dis", "dib",
    ''' "activatenew", "path", "name") ignoring case, so a procId of "DIP" passes. A Nothing record
    ''' or field throws and is reported, and the result is False.
    ''' </summary>
    Public Function verifyActivationNew() As Boolean
        verifyActivationNew = False
        Try
            If activateDetail.prodNo = txtActivateProductId.Text Then
                If activateDetail.procId.ToLower = "dip" Then
                    If activateDetail.sigId.ToLower = "dis" Then
                        If activateDetail.basId.ToLower = "dib" Then
                            If activateDetail.sysFlag.ToLower = "activatenew" Then
                                If activateDetail.systemPath.ToLower = "path" Then
                                    If activateDetail.systemName.ToLower = "name" Then
                                        verifyActivationNew = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return verifyActivationNew
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return verifyActivationNew
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Confirms that this machine already holds an activated entry. It reads the stored activate
    ''' file, picks the entry whose systemName equals the local one, and requires the same product
    ''' number in the text box, the server record and that entry. The entry must match both detail
    ''' sets field by field, and the server flag must be "activate". A startupString of "invalid"
    ''' skips every check and returns False.
    ''' </summary>
    Public Function verifyActivationExisting(ByVal aPathStrOf As String) As Boolean
        verifyActivationExisting = False
        Try
            Dim sysDet1 As New List(Of galreniaActivateItem)
            'System Path
            If renriZaVariables.galreniaDictionary("startupString").ToLower <> "invalid" Then
                aPath = talderexGV.talderexFileName("activate", 2, 2, "talderex", aPathStrOf)
                sysDet1 = galreniaActivateItem.systemParaRead(aPath)
                ' Find returns Nothing when no stored entry has this machine's name. Reading
                ' prodNo on the next line then throws, and the catch block returns False.
                Dim isSystemName As galreniaActivateItem = sysDet1.Find(Function(x) x.systemName = systemDetail.systemName)
                If txtActivateProductId.Text = isSystemName.prodNo Then
                    If activateDetail.prodNo = isSystemName.prodNo Then
                        If verifySystemDetails(isSystemName, activateDetail) = True Then
                            If verifySystemDetails(isSystemName, systemDetail) = True Then
                                If activateDetail.sysFlag.ToLower = "activate" Then
                                    verifyActivationExisting = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return verifyActivationExisting
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return verifyActivationExisting
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Compares procId, sigId, basId and systemName exactly, and systemPath after trimming and
    ''' lower-casing, so "C:\App " equals "c:\app". The arguments are ByRef but neither is changed.
    ''' </summary>
    Public Function verifySystemDetails(ByRef sysDet1 As galreniaActivateItem, ByRef sysDet2 As galreniaActivateItem) As Boolean
        verifySystemDetails = False
        Try
            If sysDet1.procId = sysDet2.procId Then
                If sysDet1.sigId = sysDet2.sigId Then
                    If sysDet1.basId = sysDet2.basId Then
                        If sysDet1.systemName = sysDet2.systemName Then
                            If sysDet1.systemPath.ToString.Trim.ToLower = sysDet2.systemPath.ToString.Trim.ToLower Then
                                verifySystemDetails = True
                            End If
                        End If
                    End If
                End If
            End If
            Return verifySystemDetails
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return verifySystemDetails
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Asks cPnl for the activation-count record of the typed product id, in the mode set by the
    ''' checkbox. Returns True only when the record's product number matches exactly and its flag is
    ''' "NewEntry" in any case.
    ''' </summary>
    Public Function verifyActivateFlag(ByVal connectionStatusOf As Boolean) As Boolean
        verifyActivateFlag = False
        Try
            Dim activateD As galreniaActivateItem
            activateD = cPnl.galreniaActivateCountDetails(txtActivateProductId.Text, connectionStatusOf)
            If activateD.prodNo = txtActivateProductId.Text Then
                If activateD.sysFlag.ToLower = "NewEntry".ToLower Then
                    verifyActivateFlag = True
                End If
            End If
            Return verifyActivateFlag
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return verifyActivateFlag
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Turns the server record into an activated one. It copies the local identifiers into it,
    ''' stamps a 14-digit local timestamp, sets the path and the current machine name, and marks it
    ''' "Activate" so that a later verifyActivationExisting can accept it. With the checkbox checked
    ''' it returns True without calling ActivateProductNo, so the change stays in memory.
    ''' </summary>
    Public Function activateNew(Optional ByVal aPathStrOf As String = "") As Boolean
        activateNew = False
        Try
            'Setting activate details
            activateDetail.procId = systemDetail.procId
            activateDetail.basId = systemDetail.basId
            activateDetail.sigId = systemDetail.sigId
            activateDetail.tempId = systemDetail.tempId
            activateDetail.regId = systemDetail.regId
            activateDetail.updateDate = Now.ToString("yyyyMMddHHmmss")
            ' A non-empty folder (set only for the SC version) becomes the system path. Otherwise
            ' the RootPath entry of the initialize list is used.
            If aPathStrOf <> String.Empty Then
                activateDetail.systemPath = aPathStrOf 'eg P152090001 (pid)
            Else
                activateDetail.systemPath = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "RootPath", "", "", "")
            End If
            activateDetail.sysFlag = "Activate"
            activateDetail.systemName = My.Computer.Name
            'verify connecction established
            If chkboxConnection.Checked = True Then
                activateNew = True
            Else
                If cPnl.ActivateProductNo(activateDetail, "ActivateNew") = True Then
                    activateNew = True
                End If
            End If
            Return activateNew
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return activateNew
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Updates an already activated record. Only tempId, regId, updateDate and sysTNo change, and
    ''' the identifiers set by activateNew are left alone. As in activateNew, the server call is
    ''' made only when the checkbox is unchecked.
    ''' </summary>
    Public Function activateExisting() As Boolean
        activateExisting = False
        Try
            ' Treats the first two characters of sysTNo as a number and adds one, keeping the next
            ' two characters, so "0305" becomes "0405" and "030512" also becomes "0405". Val of
            ' non-digits gives 0, so "ab05" becomes "0105". "9905" becomes "10005", since "00"
            ' formatting does not cap the width. A sysTNo shorter than four characters makes
            ' Substring throw, and the method returns False.
            Dim sysT As String = ((Val(activateDetail.sysTNo.Substring(0, 2)) + 1).ToString("00"))
            sysT += activateDetail.sysTNo.Substring(2, 2)
            'Setting activate details
            activateDetail.tempId = systemDetail.tempId
            activateDetail.regId = systemDetail.regId
            activateDetail.updateDate = Now.ToString("yyyyMMddHHmmss")


            activateDetail.sysTNo = sysT
            'verify connecction established
            If chkboxConnection.Checked = False Then
                If cPnl.ActivateProductNo(activateDetail, "Activate") = True Then
                    activateExisting = True
                End If
            Else
                activateExisting = True
            End If
            Return activateExisting
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return activateExisting
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Only the "downloaded" value, in any case, is handled. It writes the licence server file from
    ''' the current activateDetail, which is Nothing if no submit has run yet.
    ''' </summary>
    Private Sub cPnl_processFlagChanged(ByVal mvalue As String) Handles cPnl.processFlagChanged
        Try
            Select Case mvalue.ToLower
                Case "downloaded"
                    'Update server file
                    Dim aPathFolder As String = String.Empty
                    Dim sysVersionName As String = renriZaVariables.galreniaDictionary("versionName")
                    ' Here the version name is compared exactly against "SC" or "AV". The submit
                    ' handler lower-cases it and accepts only SC, so the folders passed in the two
                    ' places can differ.
                    If sysVersionName = "SC" OrElse sysVersionName = "AV" Then
                        aPathFolder = renriZaVariables.galreniaDictionary("galreniaConfig") 'eg P152090001 (pid)
                    End If
                    If cPnl.createLisenceServer(activateDetail, aPathFolder) = True Then
                        updateMessage("Updated Sucsessfully ................")
                    Else
                        updateMessage("Incomplete Update ................")
                    End If
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Resets the panels for activation and refreshes startupString before deciding between
    ''' first-time configuration and reconfiguration.
    ''' </summary>
    Private Sub LLblActivateServer_Click(sender As System.Object, e As System.EventArgs) Handles LLblActivateServer.Click
        Try
            btnSubmit.Enabled = True
            pnlHeading.Visible = True
            lblHeading.Visible = True
            pnlMessage.Visible = True
            pnlActivate.Visible = True
            pnlValidate.Visible = False
            lblMessage.Text = ""
            Dim sysVersionName As String = renriZaVariables.galreniaDictionary("versionName")
            If sysVersionName = "SC" Then
                ' For the SC version, loads a type by reflection, creates an instance and invokes
                ' INFOsaisValidation with the config value. The returned object replaces
                ' startupString, which the Select below and verifyActivationExisting both read.
                Dim galreniaType = talderexGV.galreniaReflection("6517", "activateMethods")
                Dim validationClass As Object = Activator.CreateInstance(galreniaType)
                Dim mValue3 As Object = galreniaType.GetMethod("INFOsaisValidation").Invoke(validationClass, New Object() {renriZaVariables.galreniaDictionary("galreniaConfig")})
                renriZaVariables.galreniaDictionary("startupString") = mValue3
            End If

            ' "invalid", in any case, shows the product-id box empty for entry. Any other value
            ' hides it and fills in the stored productId. The button text changes to "Run" only in
            ' this second branch and is never set back.
            Select Case renriZaVariables.galreniaDictionary("startupString").ToLower
                Case "invalid"
                    txtActivateProductId.Visible = True
                    lblPId.Visible = True
                    lblHeading.Text = "Configure Application"
                    txtActivateProductId.Text = ""
                Case Else
                    'Hide PID
                    txtActivateProductId.Visible = False
                    lblPId.Visible = False

                    btnSubmit.Text = "Run"
                    txtActivateProductId.Text = renriZaVariables.galreniaDictionary("productId")
                    lblHeading.Text = "Reconfigure Application"
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Marks the link as visited so it shows the visited colour. The other LinkClicked handlers
    ''' below do the same for their links.
    ''' </summary>
    Private Sub LLblActivateServer_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LLblActivateServer.LinkClicked
        Try
            e.Link.Visited = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Appends each message on a new line, so after the label is cleared the first message follows
    ''' a blank line. Refresh repaints at once because the handlers run synchronously on the UI
    ''' thread. Without it, only the final text would appear.
    ''' </summary>
    Private Sub updateMessage(ByVal txtMessage As String)
        Try
            lblMessage.Text = lblMessage.Text + vbNewLine + txtMessage
            lblMessage.Refresh()
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Pings a public host and reports the result in a message box. A name-resolution or network
    ''' error makes Ping throw, and that exception goes to the error handler instead of showing a
    ''' message box.
    ''' </summary>
    Private Sub lblMsg_Click(sender As System.Object, e As System.EventArgs)
        Try
            If My.Computer.Network.Ping("www.Google.com") Then
                MsgBox("Internet Connection Ok")
            Else
                MsgBox("No Internet Connection")
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Shows the validate panel in place of the activate panel and enables the validate button,
    ''' which btnValidate_Click disables again on each run.
    ''' </summary>
    Private Sub LLblValidate_Click(sender As System.Object, e As System.EventArgs) Handles LLblValidate.Click
        Try
            btnValidate.Enabled = True
            pnlHeading.Visible = True
            lblHeading.Visible = True
            pnlMessage.Visible = True
            pnlValidate.Visible = True
            pnlActivate.Visible = False
            lblMessage.Text = ""
            btnValidate.Text = "Run"
            lblHeading.Text = "Validating"
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub LLblValidate_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LLblValidate.LinkClicked
        Try
            e.Link.Visited = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Validation starts with isValid True and only the lookup and status checks set it to False.
    ''' The results of validateEntry count only in the new-id branch. When the checkbox is checked,
    ''' a report file is written instead, and the flag update still follows.
    ''' </summary>
    Private Sub btnValidate_Click(sender As Object, e As EventArgs) Handles _
        btnValidate.Click
        Try
            Dim bi As galreniaActivateItem
            Dim systemParaList As New List(Of galreniaActivateItem)
            Dim registryParaList As New List(Of galreniaActivateItem)
            Dim systemFileList As New List(Of galreniaActivateItem)
            'Initialization
            Dim isValid As Boolean = True
            btnValidate.Enabled = False
            lblMessage.Text = ""

            'Config system details
            updateMessage("Initializing ................")
            ' Local details are read with an empty folder here, whatever the version, unlike the
            ' submit handler.
            bi = sysD.sysPara("")
            aPath = talderexGV.talderexFileName("activate", 2, 2, "talderex", "")
            systemParaList = galreniaActivateItem.systemParaRead(aPath) 'sI files 
            ' Checked mode writes an offline report: the stored activate records first, then a
            ' "System Details" block with every field of the local details.
            If chkboxConnection.Checked = True Then
                aPath = talderexGV.talderexFileName("activateOffline", 2, 2, "talderex", "")
                ' Both casings of the extension are replaced, so the written file never keeps the
                ' .talderex extension.
                aPath = aPath.Replace(".TALDEREX", ".@#$").Replace(".talderex", ".@#$")
                Dim Str1 As String = System.IO.Path.GetDirectoryName(aPath)

                If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(aPath)) = False Then
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(aPath))
                End If
                ' The old file is deleted and an empty one is created, so the report never mixes
                ' with an earlier run. Dispose releases the handle so that systemParaWrite and the
                ' later File.Open can open the file.
                If System.IO.File.Exists(aPath) = True Then
                    System.IO.File.Delete(aPath)
                End If

                System.IO.File.Create(aPath).Dispose()
                If Not systemParaList Is Nothing Then
                    galreniaActivateItem.systemParaWrite(aPath, systemParaList)
                End If


                ' Append mode places the details block after the records written by
                ' systemParaWrite instead of overwriting them.
                Dim w As System.IO.StreamWriter = New System.IO.StreamWriter(System.IO.File.Open(aPath, System.IO.FileMode.Append))
                Using w
                    w.WriteLine("")
                    w.WriteLine("")
                    'write system properties here
                    w.WriteLine("System Details")
                    w.WriteLine("basId : " & bi.basId)
                    w.WriteLine("clientId : " & bi.clientId)
                    w.WriteLine("clientName : " & bi.clientName)
                    w.WriteLine("entryId : " & bi.entryId)
                    w.WriteLine("procId : " & bi.procId)
                    w.WriteLine("prodNo : " & bi.prodNo)
                    w.WriteLine("regId : " & bi.regId)
                    w.WriteLine("sigId : " & bi.sigId)
                    w.WriteLine("sysCNo : " & bi.sysCNo)
                    w.WriteLine("sysFlag : " & bi.sysFlag)
                    w.WriteLine("sysLNo : " & bi.sysLNo)
                    w.WriteLine("systemName : " & bi.systemName)
                    w.WriteLine("systemPath : " & bi.systemPath)
                    w.WriteLine("systemType : " & bi.systemType)
                    w.WriteLine("sysTNo : " & bi.sysTNo)
                    w.WriteLine("tempId : " & bi.tempId)
                    w.WriteLine("updateDate : " & bi.updateDate)
                End Using
                w.Close()
            Else
                If Not systemParaList Is Nothing Then
                    ' Picks the stored record for this machine. If none matches, systemD is
                    ' Nothing and the next line throws, which ends validation without the flag
                    ' update.
                    Dim systemD As galreniaActivateItem = systemParaList.Find(Function(x) x.systemName = bi.systemName) 'this parameter

                    ' The first ";"-separated part of clientId is passed through noToAlphabet, and
                    ' the result, lower-cased, is inserted into each configured file name below.
                    Dim aPathStrOf As String = talderexGV.noToAlphabet(systemD.clientId.Split(";")(0))
                    If cPnl.validateClearProdNo(systemD.prodNo) Then
                        ' Uses cPnl's default indexed property keyed by product number. The second
                        ' comma-separated field must be exactly "NewEntry", case included. A reply
                        ' with no comma throws.
                        Dim checkStr As String = cPnl(systemD.prodNo)
                        If Not checkStr Is Nothing Then
                            If checkStr.Split(",")(1) = "NewEntry" Then
                                'file
                                updateMessage("Validating step1 ................")
                                bi.prodNo = systemD.prodNo
                                cPnl.validateEntry(bi)


                                updateMessage("Validating step2 ................")
                                ' Assumes at least two stored records. With fewer, Item(1) throws
                                ' and validation stops there.
                                cPnl.validateEntry(systemParaList.Item(0)) 'file
                                cPnl.validateEntry(systemParaList.Item(1)) 'file

                                aPath = talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actRegFile", "", "")
                                ' The configured value holds a prefix and a suffix around a comma.
                                ' With "ab,.cd" and the fragment "x", the path becomes "abx.cd". A
                                ' value with no comma throws on index 1.
                                aPath = aPath.Split(",")(0) & aPathStrOf.ToLower & aPath.Split(",")(1)
                                registryParaList = sysD.registryParaRead(aPath)
                                ' The registry records and the system-file records are validated
                                ' only when more than one exists. Exactly one record is skipped
                                ' silently.
                                If registryParaList.Count > 1 Then
                                    updateMessage("Validating step3 ................")
                                    cPnl.validateEntry(registryParaList.Item(0))
                                    cPnl.validateEntry(registryParaList.Item(1))
                                End If

                                'systemFile dbf
                                aPath = talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actSystemFile", "", "")
                                aPath = aPath.Split(",")(0) & aPathStrOf.ToLower & aPath.Split(",")(1)
                                ' The built name is placed under the System32 folder of the
                                ' expanded %windir%.
                                aPath = System.IO.Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), aPath)
                                systemFileList = galreniaActivateItem.systemParaRead(aPath)
                                If systemFileList.Count > 1 Then
                                    updateMessage("Validating step4 ................")
                                    cPnl.validateEntry(systemFileList.Item(0))
                                    cPnl.validateEntry(systemFileList.Item(1))
                                End If

                                'Licence file
                                aPath = talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actLicenceFile", "", "")
                                aPath = aPath.Split(",")(0) & aPathStrOf.ToLower & aPath.Split(",")(1)
                                aPath = System.IO.Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), aPath)
                                Dim licenceList = galreniaActivateItem.systemParaRead(aPath)
                                ' Every licence record is validated, each with its own numbered
                                ' step message. The activate-file records below are handled the
                                ' same way.
                                If licenceList.Count > 0 Then
                                    For i As Integer = 0 To licenceList.Count - 1
                                        updateMessage("Validating step5- " & i & " ................")
                                        cPnl.validateEntry(licenceList.Item(i))
                                    Next
                                End If
                                'talderexFile activate
                                aPath = talderexGV.talderexFileName("activate", 1, 2, "talderex", "")
                                Dim itemTalderex = galreniaActivateItem.systemParaRead(aPath)
                                If itemTalderex.Count > 0 Then
                                    For i As Integer = 0 To itemTalderex.Count - 1
                                        updateMessage("Validating step6- " & i & " ................")
                                        cPnl.validateEntry(itemTalderex.Item(i))
                                    Next
                                End If
                            Else
                                updateMessage("Invalid Validate Status  ................")
                                isValid = False
                            End If
                        Else
                            updateMessage("Invalid Validate Status  ................")
                            isValid = False
                        End If
                    Else
                        updateMessage("Validate Clear Failed ................")
                        isValid = False
                    End If
                Else
                    ' With no stored records, validation falls back to the "NewId" key, and its
                    ' reply must likewise have "NewEntry" as its second comma-separated field.
                    Dim prodNoStr As String = cPnl("NewId")
                    ' For strings, "= Nothing" is also True for an empty string, so an empty reply
                    ' is rejected just like a missing one.
                    If Not prodNoStr = Nothing Then
                        If prodNoStr.Split(",")(1) = "NewEntry" Then
                            updateMessage("Validating new step1 ................")
                            If cPnl.validateClearProdNo("NewId") Then
                                bi.prodNo = "NewId"
                                If cPnl.validateEntry(bi) = False Then
                                    isValid = False
                                    updateMessage("Validate New Faliled ................")
                                End If
                            Else
                                updateMessage("Validate Clear Failed ................")
                                isValid = False
                            End If
                        Else
                            updateMessage("Invalid Validate Status (new)  ................")
                            isValid = False
                        End If
                    Else
                        updateMessage("Invalid Validate Status (new)  ................")
                        isValid = False
                    End If
                End If
            End If

            'update thevalidate status
            If isValid = True Then
                'validateFlagUpdate
                Dim urlStr As String = ""
                ' The URL is built as ActivateFolder/validateFlagUpdate?prodNo=<bi.prodNo>. In
                ' checked mode prodNo is whatever sysPara returned. In the other branches it was
                ' set from the stored record or to "NewId".
                urlStr = talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "Activate", "ActivateFolder", "", "")
                urlStr = urlStr & "/" & talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "Activate", "validateFlagUpdate", "", "")
                urlStr += "?"
                urlStr = urlStr & "prodNo=" & bi.prodNo
                Dim fetchV20 = cPnl.isaisrunWebFile(urlStr, "ISAISY20")
                updateMessage("Validation Completed!")
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Sends this machine's details to the application server named in the initialize list. Nothing
    ''' here waits for or reads a reply.
    ''' </summary>
    Private Sub LLblActivateClient_Click(sender As System.Object, e As System.EventArgs) Handles LLblActivateClient.Click
        Try
            Dim sendData As String
            Dim mServer As String = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "appServer", "ServerName", "", "", "")
            systemDetail = sysD.sysPara("") 'get system details
            ' The payload starts with the machine name and "~ClientActivateRequest". It is
            ' followed by one comma-separated item per field, with the value written twice around
            ' "~", so a procId of "P1" becomes "P1~P1".
            sendData = My.Computer.Name & "~ClientActivateRequest," &
                        systemDetail.procId & "~" & systemDetail.procId & "," &
                        systemDetail.sigId & "~" & systemDetail.sigId & "," &
                        systemDetail.basId & "~" & systemDetail.basId & "," &
                        systemDetail.tempId & "~" & systemDetail.tempId & "," &
                        systemDetail.regId & "~" & systemDetail.regId & "," &
                        systemDetail.sysCNo & "~" & systemDetail.sysCNo & "," &
                        systemDetail.sysLNo & "~" & systemDetail.sysLNo & "," &
                        systemDetail.sysTNo & "~" & systemDetail.sysTNo & "," &
                        systemDetail.sysFlag & "~" & systemDetail.sysFlag & "," &
                        systemDetail.prodNo & "~" & systemDetail.prodNo & "," &
                        systemDetail.clientName & "~" & systemDetail.clientName & "," &
                        systemDetail.clientId & "~" & systemDetail.clientId & "," &
                        systemDetail.updateDate & "~" & systemDetail.updateDate & "," &
                        systemDetail.systemName & "~" & systemDetail.systemName & "," &
                        systemDetail.systemPath & "~" & systemDetail.systemPath & "," &
                        systemDetail.systemType & "~" & systemDetail.systemType & "," &
                        systemDetail.entryId & "~" & systemDetail.entryId
            UDBcsClass.sendData(sendData, mServer)
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub LLblActivateClient_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LLblActivateClient.LinkClicked
        Try
            e.Link.Visited = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub lnklblClose_Click(sender As System.Object, e As System.EventArgs) Handles lnklblClose.Click
        Try
            ' Mono: the label still handles this mouse-up after Click returns, and a label disposed
            ' by the close then ends the program; the form closes once the click is handled.
            BeginInvoke(Sub() Me.Close())
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub lnklblClose_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblClose.LinkClicked
        Try
            e.Link.Visited = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Shows the system name of the first record in the activate file. It uses the same SC-only
    ''' folder rule as the submit handler. An empty file makes Item(0) throw, and the exception is
    ''' reported.
    ''' </summary>
    Private Sub lnklblSystemName_Click(sender As System.Object, e As System.EventArgs) Handles lnklblSystemName.Click
        Try
            Dim mSystemPath As String
            Dim activateP As List(Of galreniaActivateItem)

            'preactivate system
            pnlMessage.Visible = True

            activateP = New List(Of galreniaActivateItem)
            Dim aPathStrOf As String = String.Empty
            Dim sysVersionName As String = renriZaVariables.galreniaDictionary("versionName").ToLower
            If sysVersionName = "SC".ToLower Then aPathStrOf = renriZaVariables.galreniaDictionary("galreniaConfig") 'eg P152090001 (pid)
            mSystemPath = talderexGV.talderexFileName("activate", 2, 2, "talderex", aPathStrOf)
            If mSystemPath Is Nothing = False Then
                activateP = galreniaActivateItem.systemParaRead(mSystemPath)
            End If

            If activateP Is Nothing = False Then
                lblMessage.Text = activateP.Item(0).systemName
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub lnklblSystemName_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblSystemName.LinkClicked
        Try
            e.Link.Visited = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Requests an update key for the typed product number from
    ''' FixFolder/UpdateKeyGenerate?prodNo=&lt;text&gt;. An empty box returns early before the
    ''' message label is cleared.
    ''' </summary>
    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        Try
            Dim urlStr As String
            If txtProdNo.TextLength = 0 Then Exit Sub
            lblMessage.Text = String.Empty
            'Call the remote file
            urlStr = ""
            urlStr = talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "FixTool", "FixFolder", "", "")
            urlStr &= "/" & talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "FixTool", "UpdateKeyGenerate", "", "")
            urlStr += "?"
            urlStr = urlStr & "prodNo=" & txtProdNo.Text
            Dim fetchV20 = cPnl.isaisrunWebFile(urlStr, "ISAISY20")
            Dim isValid As Boolean = False
            ' The key box changes only for a non-empty reply, so an empty reply leaves the
            ' previous key showing. A Nothing reply throws on Length and is reported.
            If fetchV20.Length > 0 Then
                txtKey.Text = fetchV20
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
