Imports MySql.Data.MySqlClient

''' <summary>
''' vallaDex.galreniaActivate (menu key 9625) and galreniaServiceCentre (9626): every licence job
''' ends in its refusal here. The control-panel stand-in refuses every grant; this machine's
''' identity comes from the System.Management stand-in (stubs/Management). Licence files go to
''' %windir%\System32: a folder of the test's own.
''' </summary>
Public Class ActivationTests

    ' Runs form work with %windir% at an empty folder of its own; returns that folder's System32.
    ' config: the client's config folder (galreniaConfig) that SC reads its activation files from.
    Private Shared Function RunForm(key As String, work As Action(Of Form), ByRef messages As List(Of String), Optional config As String = Nothing) As String
        ' Each run gets a fresh folder under the temp path as %windir%, so any licence file the
        ' form writes to %windir%\System32 lands in a folder no other run shares. System32 is
        ' created up front so the form finds the folder already there.
        Dim windir As String = TempFolder("windir-")
        Dim system32 As String = Path.Combine(windir, "System32")
        Directory.CreateDirectory(system32)
        ' The variable is process-wide, so the outer Finally clears it even when the UI work
        ' throws.
        Environment.SetEnvironmentVariable("windir", windir)
        Try
            ' RunUi runs the delegate and returns the messages it collected. Callers assert on
            ' that list after the form and window are gone.
            messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 ' The shipped config folder is read before any override, so the
                                 ' inner Finally can put it back. Without this, later tests in the
                                 ' same process would read this test's temporary folder.
                                 Dim shippedConfig As String = renriZaVariables.galreniaDictionary("galreniaConfig")
                                 ' When no folder is passed, the form reads the shipped config
                                 ' folder.
                                 If config IsNot Nothing Then renriZaVariables.galreniaDictionary("galreniaConfig") = config
                                 ' The server side listens on a port of this test run (the shipped one may be
                                 ' another program's on this machine), or on the one it already listens on.
                                 Dim portRow As talderexRAFiles = renriZaVariables.talderexListObject(renriZaVariables.mlistInitialize, "=", "Item", "appServer", "ServerPort")
                                 ' The row object from the shared list is changed in place. Its
                                 ' old value is kept here and restored in the Finally.
                                 Dim shippedPort As String = portRow.fldValue
                                 portRow.fldValue = ServerPort()
                                 Try
                                     ' ClickMenu opens the module form for the menu key, 9625 or
                                     ' 9626. The work then drives that form directly.
                                     Dim moduleForm As Form = ClickMenu(window, key)
                                     work(moduleForm)
                                     ' The module form is closed before the main window is
                                     ' disposed.
                                     moduleForm.Close()
                                 Finally
                                     ' Shared state is restored before the window is disposed. A
                                     ' failure inside the work still leaves the config entry and
                                     ' the port row as they were shipped.
                                     renriZaVariables.galreniaDictionary("galreniaConfig") = shippedConfig
                                     portRow.fldValue = shippedPort
                                     window.Dispose()
                                 End Try
                             End Sub)
        Finally
            ' Setting the variable to Nothing removes it from the process environment again.
            Environment.SetEnvironmentVariable("windir", Nothing)
        End Try
        ' The folder is returned but not deleted, so callers can inspect what the form wrote after
        ' the UI has closed.
        Return system32
    End Function

    Private Shared Function ServerPort() As String
        ' Reads the private shared listener field of galreniaUDBClientServer by reflection. If a
        ' server already listens in this process, its port is used, so the client and that
        ' listener meet.
        Dim running = CType(GetType(vallaDex.galreniaUDBClientServer).GetField("listener", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Net.Sockets.TcpListener)
        If running IsNot Nothing Then Return CType(running.LocalEndpoint, Net.IPEndPoint).Port.ToString
        ' Binding loopback port 0 lets the system pick an unused port. The number is read and the
        ' probe stopped, so the server can bind that port itself.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        ' Assigning to the function name sets the value the function returns when it ends.
        ServerPort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port.ToString
        probe.Stop()
    End Function

    Private Shared Function TempFolder(prefix As String) As String
        ' The "N" format gives the GUID as 32 hex digits without hyphens, so each call makes a new
        ' folder. This class never deletes these folders.
        Dim folder As String = Path.Combine(Path.GetTempPath(), prefix & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' A record of the control panel's store (the stand-in's schema), removed again by Forget.
    Private Shared Sub StoreRow(table As String, values As Dictionary(Of String, String))
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex;Database=cpanel_standin;SslMode=None")
            cn.Open()
            ' Column names are the keys in backquotes, and the placeholders run @p0, @p1 and so on
            ' in key order. For example, keys prodNo, sysFlag and sysTNo give "INSERT INTO
            ' `activatecount` (`prodNo`,`sysFlag`,`sysTNo`) VALUES (@p0,@p1,@p2)".
            Dim cmd As New MySqlCommand("INSERT INTO `" & table & "` (`" & String.Join("`,`", values.Keys) & "`) VALUES (" & String.Join(",", values.Keys.Select(Function(k, i) "@p" & i)) & ")", cn)
            For i As Integer = 0 To values.Count - 1
                ' The dictionary yields Values in the same order as Keys, so @pi gets the value of
                ' the i-th column.
                cmd.Parameters.AddWithValue("@p" & i, values.Values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Sub Forget(table As String, column As String, value As String)
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex;Database=cpanel_standin;SslMode=None")
            cn.Open()
            ' Removes every row whose column equals the value, including duplicates left by
            ' earlier runs.
            Dim cmd As New MySqlCommand("DELETE FROM `" & table & "` WHERE `" & column & "` = @p", cn)
            cmd.Parameters.AddWithValue("@p", value)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub ActivateServerOnAMachineWithoutActivationFilesFindsItInvalidAndAsksForTheProductId()
        Dim heading As String = Nothing, askShown As Boolean
        Dim messages As List(Of String) = Nothing
        ' An empty config folder holds no activation files, so the activate-server check has
        ' nothing to validate against.
        RunForm("9625", Sub(activate)
                            ClickLink(Find(Of LinkLabel)(activate, "LLblActivateServer"))
                            heading = Find(Of Label)(activate, "lblHeading").Text
                            askShown = Find(Of TextBox)(activate, "txtActivateProductId").Visible
                        End Sub, messages, TempFolder("config-"))
        ' The form records its verdict in the shared dictionary's startupString entry.
        Assert.Equal("Invalid", renriZaVariables.galreniaDictionary("startupString"))
        Assert.Equal("Configure Application", heading)
        Assert.True(askShown)
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub ActivateANewEntryIsNotConfiguredAndWritesNoLicence()
        ' The prefix plus the time down to milliseconds makes a product number that earlier runs'
        ' rows are unlikely to share. For example, 14:30:15.123 gives "P9143015123".
        Dim prodNo As String = "P9" & Now.ToString("HHmmssfff")
        ' The count table marks the product as a new entry, and the activate table marks it
        ' ActivateNew. Between them they steer the submit into the configure-as-new path.
        StoreRow("activatecount", New Dictionary(Of String, String) From {{"prodNo", prodNo}, {"sysFlag", "NewEntry"}, {"sysTNo", "0101"}})
        StoreRow("activate", New Dictionary(Of String, String) From {{"prodNo", prodNo}, {"procId", "dip"}, {"sigId", "dis"}, {"basId", "dib"}, {"tempId", "dit"}, {"regId", "dir"},
                 {"sysFlag", "ActivateNew"}, {"systemPath", "path"}, {"systemName", "name"}, {"clientId", "standin;0001;2;SV"}, {"sysTNo", "0101"}})
        Dim shown As String = Nothing
        Dim messages As List(Of String) = Nothing
        Dim system32 As String, config As String = TempFolder("config-")
        ' The rows are removed in the Finally before any Assert runs, so a failing assertion
        ' leaves no records at the control panel.
        Try
            system32 = RunForm("9625", Sub(activate)
                                           ClickLink(Find(Of LinkLabel)(activate, "LLblActivateServer"))
                                           Find(Of TextBox)(activate, "txtActivateProductId").Text = prodNo
                                           Find(Of Button)(activate, "btnSubmit").PerformClick()
                                           shown = Find(Of Label)(activate, "lblMessage").Text
                                       End Sub, messages, config)
        Finally
            Forget("activatecount", "prodNo", prodNo)
            Forget("activate", "prodNo", prodNo)
        End Try
        Assert.Contains("Configuring as New", shown)
        ' The message shows the new-configure step starting and then failing. The extract step
        ' must never be reached.
        Assert.EndsWith("New Configure Failed  ................", shown)
        Assert.DoesNotContain("Extracting New Files", shown)
        Assert.Empty(messages)
        ' Both folders must stay empty: a refused configure writes no licence and no activation
        ' file.
        Assert.Empty(Directory.GetFiles(system32))
        Assert.Empty(Directory.GetFiles(config))
    End Sub

    <Fact>
    Public Sub ActivateAProductWithoutANewEntryIsAnInvalidStatus()
        Dim shown As String = Nothing
        Dim messages As List(Of String) = Nothing
        RunForm("9625", Sub(activate)
                            ClickLink(Find(Of LinkLabel)(activate, "LLblActivateServer"))
                            ' This product number has no row in either table.
                            Find(Of TextBox)(activate, "txtActivateProductId").Text = "P0NORECORD"
                            Find(Of Button)(activate, "btnSubmit").PerformClick()
                            shown = Find(Of Label)(activate, "lblMessage").Text
                        End Sub, messages)
        Assert.EndsWith("Invalid Configuration Status................", shown)
    End Sub

    <Fact>
    Public Sub ValidateANewMachineIsRefusedByTheControlPanel()
        ' Clears any row left by an interrupted run first, so the insert below does not add a
        ' second "NewId" row.
        Forget("validate", "prodNo", "NewId")
        StoreRow("validate", New Dictionary(Of String, String) From {{"prodNo", "NewId"}, {"sysFlag", "NewEntry"}})
        Dim shown As String = Nothing
        Dim messages As List(Of String) = Nothing
        Try
            RunForm("9625", Sub(activate)
                                ' A new machine: no activate file in the settings folder.
                                Dim activateFile As String = renriZaVariables.talderexFileName("activate", 2, 2, "talderex", "")
                                Dim kept As String = activateFile & ".kept"
                                ' A real activate file is moved aside so the form sees a new
                                ' machine. The Finally moves it back even if the clicks throw.
                                If File.Exists(activateFile) Then File.Move(activateFile, kept)
                                Try
                                    ClickLink(Find(Of LinkLabel)(activate, "LLblValidate"))
                                    Find(Of Button)(activate, "btnValidate").PerformClick()
                                    shown = Find(Of Label)(activate, "lblMessage").Text
                                Finally
                                    If File.Exists(kept) Then File.Move(kept, activateFile)
                                End Try
                            End Sub, messages)
        Finally
            Forget("validate", "prodNo", "NewId")
        End Try
        ' The control panel refuses the new machine, so the message ends in the failure text and
        ' never reaches completion.
        Assert.EndsWith("Validate Clear Failed ................", shown)
        Assert.DoesNotContain("Validation Completed!", shown)
    End Sub

    ' Disconnected: nothing is validated; this machine's details go to the offline file for the vendor.
    <Fact>
    Public Sub ValidateDisconnectedWritesThisMachinesDetailsToTheOfflineFile()
        Dim shown As String = Nothing, written As String = Nothing
        Dim messages As List(Of String) = Nothing
        RunForm("9625", Sub(activate)
                            ' The offline file has the activate-offline path with its extension,
                            ' in either case, replaced by ".@#$".
                            Dim offline As String = renriZaVariables.talderexFileName("activateOffline", 2, 2, "talderex", "").Replace(".TALDEREX", ".@#$").Replace(".talderex", ".@#$")
                            Try
                                ClickLink(Find(Of LinkLabel)(activate, "LLblValidate"))
                                ' Checking chkboxConnection selects the disconnected path.
                                ' Validation then writes the offline file instead of contacting
                                ' the control panel.
                                Find(Of CheckBox)(activate, "chkboxConnection").Checked = True
                                Find(Of Button)(activate, "btnValidate").PerformClick()
                                shown = Find(Of Label)(activate, "lblMessage").Text
                                written = File.ReadAllText(offline)
                            Finally
                                ' File.Delete does not throw when the file is absent, so this
                                ' cleanup is harmless if nothing was written.
                                File.Delete(offline)
                            End Try
                        End Sub, messages)
        Assert.Empty(messages)
        Assert.EndsWith("Validation Completed!", shown)
        Assert.Contains("System Details", written)
        Assert.Contains("systemName : " & My.Computer.Name, written)
        ' The processor identity must be written as at least three non-blank characters, whatever
        ' this machine reports.
        Assert.Matches("procId : \S{3}", written)
    End Sub

    <Fact>
    Public Sub GenerateKeyGetsNoKey()
        Dim key As String = Nothing
        Dim messages As List(Of String) = Nothing
        RunForm("9625", Sub(activate)
                            Find(Of TextBox)(activate, "txtProdNo").Text = "P152090001"
                            Find(Of Button)(activate, "btnGenerate").PerformClick()
                            key = Find(Of TextBox)(activate, "txtKey").Text
                        End Sub, messages)
        Assert.Empty(messages)
        ' The generated key box stays empty; the grant is refused without any message.
        Assert.Equal("", key)
    End Sub

    ' Configure Client sends this machine's details to the server (appServer, here this program's
    ' own listener), which answers ~ClientCannotActivate: the form shows no answer, and the client's
    ' system file that an activation writes beside the licence file stays unwritten.
    <Fact>
    Public Sub ConfigureClientIsRefusedByTheServerWithoutAFreeClientLine()
        ' The server's licence file: its own line and a client line already taken by another machine.
        Dim messages As List(Of String) = Nothing
        Dim licence As String = Nothing, before As Byte() = Nothing
        Dim system32 As String = RunForm("9625", Sub(activate)
                                                     ' One SERVER line and one CLIENT line, both for
                                                     ' other machine names. The licence then has no free
                                                     ' client line for this machine.
                                                     Dim lines As New List(Of vallaDex.galreniaActivateItem)
                                                     For Each type As String In {"SERVER", "CLIENT"}
                                                         lines.Add(New vallaDex.galreniaActivateItem With {.procId = "P-" & type, .sigId = "S", .basId = "B", .tempId = "T", .regId = "R",
                                                                   .systemName = "OTHER-" & type, .systemPath = "/x", .systemType = type, .clientId = "standin;0001;2;SV", .entryId = "1"})
                                                     Next
                                                     ' The licence is placed where RunForm pointed
                                                     ' %windir%. Its name is built from ipnlic, the
                                                     ' configured client name and the .talderex
                                                     ' extension.
                                                     licence = Path.Combine(Environment.GetEnvironmentVariable("windir"), "System32", "ipnlic" & renriZaVariables.galreniaDictionary("clientName") & ".talderex")
                                                     vallaDex.galreniaActivateItem.systemParaWrite(licence, lines)
                                                     ' A byte snapshot taken before the click, compared
                                                     ' after the form closes.
                                                     before = File.ReadAllBytes(licence)
                                                     ClickLink(Find(Of LinkLabel)(activate, "LLblActivateClient"))
                                                 End Sub, messages)
        Assert.Empty(messages)
        ' The refused activation must leave the licence byte for byte unchanged.
        Assert.Equal(before, File.ReadAllBytes(licence))
        ' Each file in System32 is mapped to the same name in the licence's folder, and the result
        ' must be the licence alone. Any extra file, such as the client's system file, would add a
        ' second entry and fail.
        Assert.Equal({licence}, Directory.GetFiles(system32).Select(Function(f) Path.Combine(Path.GetDirectoryName(licence), Path.GetFileName(f))))
    End Sub

    <Fact>
    Public Sub SystemNameShowsTheMachineOfTheActivationFile()
        Dim config As String = TempFolder("config-")
        ' The config folder gets an activateT2.talderex holding one item. The system-name link
        ' shows that item's systemName.
        vallaDex.galreniaActivateItem.systemParaWrite(Path.Combine(config, "activateT2.talderex"), New List(Of vallaDex.galreniaActivateItem) From {
            New vallaDex.galreniaActivateItem With {.systemName = "ACTIVATED-PC", .clientId = "standin;0001;2;SV"}})
        Dim shown As String = Nothing
        Dim messages As List(Of String) = Nothing
        RunForm("9625", Sub(activate)
                            ClickLink(Find(Of LinkLabel)(activate, "lnklblSystemName"))
                            shown = Find(Of Label)(activate, "lblMessage").Text
                        End Sub, messages, config)
        Assert.Empty(messages)
        Assert.Equal("ACTIVATED-PC", shown)
    End Sub

    ' A dealer and a product record of the test's own at the control panel; the service centre
    ' (menu 9626) signs in as that dealer and uploads the product (btnUpdate), then the work goes
    ' on. The records are removed after.
    Private Shared Function UploadAtServiceCentre(prodNo As String, sysFlag As String, work As Action(Of Form)) As List(Of String)
        ' A dealer named after the product number, so concurrent or leftover records of other runs
        ' do not match this sign-in.
        StoreRow("users", New Dictionary(Of String, String) From {{"AUserName", "dealer" & prodNo}, {"AUserPassword", "secret"}, {"AUserPermission", "activate"}, {"AUserNote", ""}})
        ' The product's sysFlag decides what the upload finds, for example ActivateNew or
        ' Activate.
        StoreRow("activate", New Dictionary(Of String, String) From {{"prodNo", prodNo}, {"sysFlag", sysFlag}, {"clientId", "standin;0001;2;SV"}})
        Dim messages As List(Of String) = Nothing
        Try
            RunForm("9626", Sub(centre)
                                ClickLink(Find(Of LinkLabel)(centre, "LLblUpload"))
                                Find(Of TextBox)(centre, "txtUserName").Text = "dealer" & prodNo
                                Find(Of TextBox)(centre, "txtPassWord").Text = "secret"
                                Find(Of TextBox)(centre, "txtUploadProductId").Text = prodNo
                                ' The upload runs before the work, so the work sees the form in
                                ' its state after the upload.
                                Find(Of Button)(centre, "btnUpdate").PerformClick()
                                work(centre)
                            End Sub, messages)
        Finally
            ' Both records are removed even when the form or the work throws.
            Forget("users", "AUserName", "dealer" & prodNo)
            Forget("activate", "prodNo", prodNo)
        End Try
        Return messages
    End Function

    <Fact>
    Public Sub ServiceCentreRegistrationOfANewClientIsRefused()
        Dim asked As String = Nothing, shown As String = Nothing
        Dim messages As List(Of String) = UploadAtServiceCentre("P7" & Now.ToString("HHmmssfff"), "ActivateNew",
            Sub(centre)
                asked = Find(Of Label)(centre, "lblMessage").Text
                Find(Of TextBox)(centre, "txtCompName").Text = "Stand-in Traders"
                ' btnAddress sends the entered company details, which leads to the control panel's
                ' registration answer.
                Find(Of Button)(centre, "btnAddress").PerformClick()
                shown = Find(Of Label)(centre, "lblMessage").Text
            End Sub)
        ' After the upload, the ActivateNew product is reported as a client not yet registered.
        Assert.EndsWith("Client not registered................", asked)
        Assert.Contains("Updating client detail", shown)
        ' The control panel's answer is shown, not evaluated (cPanelClass.initActivateCount).
        Assert.Contains("Registration Refused", Assert.Single(messages))
    End Sub

    <Fact>
    Public Sub ServiceCentreUploadOfAnActivatedProductIsRefused()
        Dim shown As String = Nothing
        ' A product already flagged Activate goes to file verification, where the control panel
        ' refuses it.
        Dim messages As List(Of String) = UploadAtServiceCentre("P8" & Now.ToString("HHmmssfff"), "Activate",
            Sub(centre) shown = Find(Of Label)(centre, "lblMessage").Text)
        Assert.Contains("Verifying Files", shown)
        ' Assert.Single requires exactly one message, and that message carries the refusal.
        Assert.Contains("Registration Refused", Assert.Single(messages))
    End Sub

End Class
