Imports MySql.Data.MySqlClient

''' <summary>
''' valmeLix.talderexDBUpdate (menu key 9620), part 3: the log database tools, the client settings
''' links, Update File Path, Client Status (with its e-mail to the mail stand-in), Client Update,
''' Client Initialize and Exit, run from the open form against MariaDB and the stand-ins.
''' </summary>
Public Class DbUpdateClientTests

    Private Shared Function Sql(text As String) As Object
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex;AllowUserVariables=True"), cmd As New MySqlCommand(text, cn)
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ' A generated script run as the mysql client runs it (DELIMITER blocks).
    Private Shared Sub RunScript(file As String)
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex")
            Call New MySqlScript(cn, IO.File.ReadAllText(file)).Execute()
        End Using
    End Sub

    Private Shared Function WithConsole(action As Action(Of Form), ParamArray answers() As String) As List(Of String)
        Return RunUi(Sub()
                         Dim window As talderexMdiParent = MainWindow.Open()
                         Dim console As Form = ClickMenu(window, "9620")
                         Try
                             action(console)
                         Finally
                             console.Close()
                             window.Dispose()
                         End Try
                     End Sub, answers)
    End Function

    ' A client folder as the client links expect it: the terminal marker file and the client's
    ' initialize file (the shipped client settings).
    Private Shared Function NewClient() As String
        Dim folder As String = Path.Combine(Path.GetTempPath, "dbclient-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "6500B_TALDEREX_TML"))
        File.WriteAllText(Path.Combine(folder, "6500B_TALDEREX_TML", "ralvirianet.TALDEREX"), "")
        For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "client"))
            File.Copy(f, Path.Combine(folder, Path.GetFileName(f)))
        Next
        Return folder
    End Function

    ' A control of the form that its tab switching may have taken off the form (the log box).
    Private Shared Function Member(Of T)(console As Form, name As String) As T
        Return CType(console.GetType.GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(console), T)
    End Function

    Private Shared Function Link(console As Form, name As String) As LinkLabel
        Return Find(Of LinkLabel)(console, name)
    End Function

    ' The log tools in the order a user runs them: list the tables afresh (Reset Link Fields runs
    ' BackUp Log Settings and empties the logged tables), tick two (Refresh Link Fields lists them)
    ' and give one its date field (Update Link Fields), set the log defaults and read them
    ' back, create the log database, generate the log triggers and run them, then the block
    ' triggers; the drop script of the triggers on the server is written too.
    <Fact>
    Public Sub LogTriggersLogChangesIntoTheLogDatabase()
        Dim tbl As String = "tstlog_" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim logDb As String = "log_tst_" & tbl.Substring(7)
        Dim folder As String = Path.Combine(Path.GetTempPath, logDb)
        Directory.CreateDirectory(folder)
        Sql("DELETE FROM srv_01_def.def_0044_log_default; CREATE TABLE srv_01_def." & tbl & " (id INT PRIMARY KEY, flddate DATE, fldvalue VARCHAR(20));" &
            "CREATE TABLE srv_01_def." & tbl & "n (id INT PRIMARY KEY, fldvalue VARCHAR(20))")
        Dim got As New List(Of String)
        Try
            Dim messages = WithConsole(Sub(console)
                                           ClickLink(Link(console, "lnklblLogResetFields_Font_7"))
                                           Sql("UPDATE srv_tmp.schemaTables SET tblyn = (tblschema = 'srv_01_def' AND tblname IN ('" & tbl & "', '" & tbl & "n'))")
                                           ClickLink(Link(console, "lnklblLogRefreshFields_Font_7"))
                                           Dim schemas = Member(Of DataGridView)(console, "dgvSchema")
                                           schemas.CurrentCell = schemas.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("tblschema").Value.ToString = "srv_01_def").Cells("tblschema")
                                           GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(schemas, {New DataGridViewCellEventArgs(0, schemas.CurrentCell.RowIndex)})
                                           Member(Of DataGridView)(console, "dgvTable").Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("tblname").Value.ToString = tbl).Cells("tblfielddet").Value = "flddate"
                                           ClickLink(Link(console, "lnklblLogUpdateFields_Font_7"))
                                           Dim box = Function(name As String) Find(Of TextBox)(console, name)
                                           box("tbLogDBName").Text = logDb : box("tbLogFlag").Text = "1" : box("tbLogTimeStamp").Text = "2024-01-01 00:00:00"
                                           box("tbLogCloseDate").Text = "2024-06-30" : box("tbLogDelete").Text = "1"
                                           ClickLink(Link(console, "lnklblLogSetDefaults_Font_7"))
                                           For Each name In {"tbLogDBName", "tbLogFlag", "tbLogTimeStamp", "tbLogCloseDate", "tbLogDelete"} : box(name).Text = "" : Next
                                           ClickLink(Link(console, "lnklblLogGetDefaults_Font_7"))
                                           got.Add(String.Join("|", {"tbLogDBName", "tbLogFlag", "tbLogCloseDate", "tbLogDelete"}.Select(Function(n) box(n).Text)))
                                           ClickLink(Link(console, "lnklblLogCreateDb_Font_7"))
                                           ClickLink(Link(console, "lnklblLogTrigger_Font_7"))
                                           ClickLink(Link(console, "lnklblLogBlockTrigger_Font_7"))
                                           RunScript(Path.Combine(folder, "srv_01_def_log_trigger.sql"))
                                           ClickLink(Link(console, "lnklblLogDropTrigger_Font_7"))
                                       End Sub, folder, folder, folder)
            Assert.Empty(messages)
            Assert.Equal(logDb & "|1|2024-06-30|1", got.Single)
            Sql("INSERT INTO srv_01_def." & tbl & " VALUES (1, '2024-07-01', 'a'); UPDATE srv_01_def." & tbl & " SET fldvalue = 'b'")
            Assert.Equal("INSERT,UPDATE", Sql("SELECT GROUP_CONCAT(cud_status ORDER BY cud_autono) FROM " & logDb & "." & tbl))
            ' A table given no date field is logged with no closing-date check.
            Sql("INSERT INTO srv_01_def." & tbl & "n VALUES (1, 'a')")
            Assert.Equal("INSERT", Sql("SELECT GROUP_CONCAT(cud_status) FROM " & logDb & "." & tbl & "n"))
            Assert.Throws(Of MySqlException)(Sub() Sql("INSERT INTO srv_01_def." & tbl & " VALUES (2, '2024-01-01', 'closed')"))
            RunScript(Path.Combine(folder, "srv_01_def_block_trigger.sql"))
            Assert.Throws(Of MySqlException)(Sub() Sql("UPDATE srv_01_def." & tbl & " SET fldvalue = 'blocked'"))
            Assert.Contains("IF EXISTS BACKUPLOG_INSERT_" & tbl & ";", File.ReadAllText(Path.Combine(folder, "log_trigger_drop.sql")))
        Finally
            Sql("DROP TABLE IF EXISTS srv_01_def." & tbl & ", srv_01_def." & tbl & "n; DROP DATABASE IF EXISTS " & logDb & "; DELETE FROM srv_01_def.def_0044_log_default;" &
                "DELETE FROM srv_01_def.def_0044_log_tables WHERE fldtblname IN ('" & tbl & "', '" & tbl & "n')")
        End Try
    End Sub

    ' A schema's row clicked in the schema grid: its tables are listed in the table grid.
    Private Shared Sub ListTables(console As Form, schema As String)
        ClickCell(Member(Of DataGridView)(console, "dgvSchema").Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("tblschema").Value.ToString = schema).Cells("tblschema"))
    End Sub

    ' A schema of the test's own ticked by a mouse click on its box (its three tables listed
    ' ticked), one table unticked at once by a click on its box: Refresh Link Fields then logs
    ' the two left ticked and lists them in its own mode.
    <Fact>
    Public Sub TablesLeftTickedAreTheLoggedOnes()
        Dim schema As String = "srv_01_tst" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Sql("CREATE SCHEMA " & schema & "; CREATE TABLE " & schema & ".t_a (id INT); CREATE TABLE " & schema & ".t_b (id INT); CREATE TABLE " & schema & ".t_c (id INT)")
        Dim listed As String = Nothing
        Try
            Dim messages = WithConsole(Sub(console)
                                           ClickLink(Link(console, "lnklblLogResetFields_Font_7"))
                                           ClickCell(Member(Of DataGridView)(console, "dgvSchema").Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("tblschema").Value.ToString = schema).Cells("chkBoxS"))
                                           Dim grid = Member(Of DataGridView)(console, "dgvTable")
                                           ClickCell(grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("tblname").Value.ToString = "t_b").Cells("chkBoxT"))
                                           ClickLink(Link(console, "lnklblLogRefreshFields_Font_7"))
                                           ListTables(console, schema)
                                           listed = String.Join(",", grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("tblname").Value.ToString).OrderBy(Function(n) n))
                                       End Sub)
            Assert.Empty(messages)
            Assert.Equal("t_a,t_c", Sql("SELECT GROUP_CONCAT(fldtblname ORDER BY fldtblname) FROM srv_01_def.def_0044_log_tables WHERE flddbname = '" & schema & "'"))
            Assert.Equal("t_a,t_c", listed)
        Finally
            Sql("DROP SCHEMA " & schema & "; DELETE FROM srv_01_def.def_0044_log_tables WHERE flddbname = '" & schema & "'; DELETE FROM srv_tmp.schemaTables WHERE tblschema = '" & schema & "'")
        End Try
    End Sub

    Private Const Mails As String = "/var/lib/standin-mail/Maildir/new"

    ' A client checked with Client Status from the open console: this machine activated for
    ' edition AM in the client folder (the status counts the rows of its accounts, trading and
    ' service transaction tables), on a terminal of no company of the server (so that the
    ' activation's edition counts), its users' folder, the product's fix log on the FixTool
    ' server and the server's clientcheck flag. Then the work of the test; the server rows made
    ' here are removed after. Returns the messages shown.
    Private Shared Function WithCheckedClient(work As Action(Of Form, String, String)) As List(Of String)
        Dim client As String = NewClient()
        Dim prodNo As String = "FT" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
        Sql("INSERT INTO cpanel_standin.log (autono, prodNo, versionNo, systemPath, systemName, systemType, startDate, endDate, statusFlag, clientId, clientName) VALUES (1, '" & prodNo & "', '6.2', 'PATH', 'NAME', 'ST', '2026-01-01', '2099-12-31', 'Done', 'C" & prodNo & "', 'Client')")
        Sql("DELETE FROM srv_talderex_6500.talderex_6500_defaults WHERE defid = 'tstclient'; INSERT INTO srv_talderex_6500.talderex_6500_defaults (defgroup, defid, deftype, defdescription, defvalue, defcount) VALUES ('0000', 'tstclient', 'Client', 'Client Update', '2026-01-01', 3)")
        Try
            Return WithConsole(Sub(console)
                                   renriZaVariables.fixdetTable.Rows.Add("flag", "clientcheck", "ENABLE", "", "ipnsupport")
                                   Call New vallaDex.activateMethods().listTOfile(renriZaVariables.talderexFileName("activate", 2, 2, "talderex", client),
                                       New List(Of vallaDex.galreniaActivateItem) From {New vallaDex.galreniaActivateItem With {.systemName = My.Computer.Name, .prodNo = prodNo, .clientId = "standin;01;1;AM", .systemType = "SERVER"}})
                                   Dim init As String = renriZaVariables.talderexFileName("initialize", 1, 2, "", client)
                                   Dim rows = talderexRAFiles.talderexStreamRead(init)
                                   rows.First(Function(r) r.fldId = "CounterNo").fldValue = "T9"
                                   rows.Add(New talderexRAFiles With {.fldGroup = "talderexPath", .fldType = "Text", .fldId = "clientpath", .fldDescription = "Client Folder", .fldValue = client})
                                   Directory.CreateDirectory(Path.Combine(client, "01660"))
                                   talderexRAFiles.talderexStreamWrite(init, rows)
                                   renriZaVariables.galreniaDictionary("productId") = prodNo
                                   Find(Of TextBox)(console, "txtToPath").Text = client
                                   ClickLink(Link(console, "lnklblClientStatus_Font_7"))
                                   WaitFor(Function() Find(Of Label)(console, "lblMessage_SubHead").Text <> "")
                                   work(console, client, prodNo)
                               End Sub)
        Finally
            Sql("DELETE FROM srv_talderex_6500.talderex_6500_defaults WHERE defid IN ('tstclient', 'C" & prodNo & "'); DELETE FROM cpanel_standin.log WHERE prodNo = '" & prodNo & "'")
        End Try
    End Function

    Private Shared Function RunTask(console As Form, task As String, Optional value As String = Nothing) As String
        Find(Of ComboBox)(console, "cmbUpdate").Text = task
        If value IsNot Nothing Then Find(Of TextBox)(console, "txtValue").Text = value
        Find(Of Button)(console, "btnUpdate").PerformClick()
        ' A step may start the next one from its completion, so wait out the chain.
        For i As Integer = 1 To 3
            WaitFor(Function() Not Member(Of ComponentModel.BackgroundWorker)(console, "bw").IsBusy)
            Application.DoEvents()
        Next
        Return Find(Of Label)(console, "lblMessage_SubHead").Text
    End Function

    ' Client Status: the client's details are logged and the worker validates the client's
    ' activation: the client's file names this machine but holds none of its identifiers, so the
    ' check answers PathFileOk, not ServerOk, and Client Update stays closed. With the support
    ' server's clientcheck flag the chain goes on: the product's fix log, the client's own details,
    ' and the log mailed to the admin and the user.
    <Fact>
    Public Sub ClientStatusChecksTheClientAndMailsTheLog()
        Dim before = Directory.GetFiles(Mails)
        Dim log As String = Nothing, status As String = Nothing, prodNo As String = Nothing
        Dim messages = WithCheckedClient(Sub(console, client, product)
                                             prodNo = product
                                             log = Member(Of RichTextBox)(console, "rtbLog").Text
                                             status = Find(Of Label)(console, "lblMessage_SubHead").Text
                                             ClickLink(Link(console, "lnklblClientUpdate_Font_7"))
                                             status &= "," & RunTask(console, "Update System Date")
                                         End Sub)
        Assert.Empty(messages)
        Assert.Contains("PathFileOk" & vbLf & "False", log)
        Assert.Equal("Completed!,Verify Client Status to Proceed", status)
        Assert.Contains("DValue - 2026-01-01", log)
        ' Exim files each accepted message in the Maildir right after the SMTP session.
        Dim sent As List(Of String) = Nothing
        WaitFor(Function()
                    sent = Directory.GetFiles(Mails).Except(before).Select(Function(f) File.ReadAllText(f)).Where(Function(m) m.Contains("Client Status - " & prodNo)).ToList
                    Return sent.Count >= 2
                End Function)
        Assert.Equal(2, sent.Count)
        Assert.Single(sent, Function(m) m.Contains("To: admin@standin.local"))
        Assert.Single(sent, Function(m) m.Contains("To: user@standin.local") AndAlso m.Contains("DCount - 3"))
    End Sub

    ' Client Update behind the state a passed client status leaves (the activation validated:
    ' clientStatus). Client Update writes the client's settings row and asks the FixTool server
    ' for the activation update, which the stand-in refuses (no "Completed!"); Menu Update writes
    ' the client's menu files; Terminal Initialize adds the terminal and its default; Transaction
    ' Post/ Cancel sets the post status of a voucher's master and detail rows.
    <Fact>
    Public Sub ClientUpdateRunsItsTasksAfterAValidStatus()
        Dim results As New List(Of String), prodNo As String = Nothing, client As String = Nothing
        Dim n As Integer = New Random().Next(100000, 999999), voucher As String = "40T" & n
        Sql("INSERT INTO srv_01_acc.acc_40_paymentvoucher_mst (mautono, mtno, mdate) VALUES (" & n & ", '" & voucher & "', '2026-06-01');" &
            "INSERT INTO srv_01_acc.acc_40_paymentvoucher_det (dautono, dtno, dsno, ddate) VALUES (" & n & ", '" & voucher & "', 1, '2026-06-01')")
        Try
            Dim messages = WithCheckedClient(Sub(console, folder, product)
                                                 prodNo = product : client = folder
                                                 console.GetType.GetField("clientStatus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(console, True)
                                                 ClickLink(Link(console, "lnklblClientUpdate_Font_7"))
                                                 results.Add(Find(Of ComboBox)(console, "cmbUpdate").Items.Count.ToString)
                                                 results.Add(RunTask(console, "Client Update"))
                                                 results.Add(Sql("SELECT CONCAT_WS('|', defvalue, sysvalue, defcount) FROM srv_talderex_6500.talderex_6500_defaults WHERE defid = 'C" & product & "'"))
                                                 results.Add(RunTask(console, "Menu Update"))
                                                 results.Add(RunTask(console, "Terminal Initialize", "T8 | 0101 | " & product & " | 01 | Test Company"))
                                                 results.Add(RunTask(console, "Transaction Post/ Cancel Status Update", voucher & " | Cancel"))
                                             End Sub)
            Assert.Empty(messages)
            Assert.Equal({"16", "", "2099-12-31|" & Now.ToString("yyyy-MM-dd") & "|1", "Menu Updated!", "Terminal Initialize - Completed!", "Transaction Post/ Cancel Status Update - Completed!"}, results)
            Assert.Equal("Cancel|Cancel", Sql("SELECT CONCAT(m.mpost, '|', d.dpost) FROM srv_01_acc.acc_40_paymentvoucher_mst m JOIN srv_01_acc.acc_40_paymentvoucher_det d ON d.dtno = m.mtno WHERE m.mtno = '" & voucher & "'"))
            Assert.Equal(talderexRAFiles.talderexStreamRead(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "menulistT1.xml")).Count, talderexRAFiles.talderexStreamRead(Path.Combine(client, "menulisttmlT1.xml")).Count)
            Assert.True(File.Exists(Path.Combine(client, "menulistT1.xml")))
            Assert.Equal(prodNo, Sql("SELECT fldid FROM srv_talderex_6500.talderex_6500_terminal WHERE fldgroup = 'T8'"))
            Assert.Equal("DISABLE", Sql("SELECT fldvalue FROM srv_01_def.def_0000_defaults WHERE fldgroup = '05' AND fldid = 'T8' AND flddescription = 'PurchasePriceUpdate'"))
        Finally
            Sql("DELETE FROM srv_talderex_6500.talderex_6500_terminal WHERE fldgroup = 'T8'; DELETE FROM srv_01_def.def_0000_defaults WHERE fldgroup = '05' AND fldid = 'T8';" &
                "DELETE FROM srv_01_acc.acc_40_paymentvoucher_mst WHERE mtno = '" & voucher & "'; DELETE FROM srv_01_acc.acc_40_paymentvoucher_det WHERE dtno = '" & voucher & "'")
        End Try
    End Sub

    <Fact>
    Public Sub ClientHostOpensTheSettingsEditorOnTheClientFile()
        Dim client As String = NewClient()
        Dim shown As Boolean, rows As Integer, saved As String = Nothing
        WithConsole(Sub(console)
                        Find(Of TextBox)(console, "txtToPath").Text = client
                        ClickLink(Link(console, "lnklblClientHost1_Font_7"))
                        Dim editor = renriZaVariables.mdiParentForm.optionlist1
                        shown = editor.Visible
                        Dim grid = Find(Of DataGridView)(editor, "dgvCurrent")
                        rows = grid.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
                        grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("fldId").Value = "talderexTerminalHost").Cells("fldValue").Value = "10.9.9.9"
                        Dim strip = editor.Controls.OfType(Of ToolStrip).Concat(editor.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.OfType(Of ToolStrip)))
                        Dim items = strip.SelectMany(Function(t) t.Items.Cast(Of ToolStripItem))
                        items.Single(Function(i) i.Name = "tscbRetain").Text = "Yes"
                        items.Single(Function(i) i.Name = "tsbExit").PerformClick()
                        saved = talderexRAFiles.talderexStreamRead(renriZaVariables.talderexFileName("initialize", 1, 2, "", client)).Single(Function(r) r.fldId = "talderexTerminalHost").fldValue
                    End Sub)
        Assert.True(shown)
        Assert.True(rows > 0)
        Assert.Equal("10.9.9.9", saved)
    End Sub

    ' Update File Path (its first click shows the file chooser) on a file chosen in the file
    ' dialog, with CONFIRM: every value under the file's RootPath moves to the new path.
    <Fact>
    Public Sub UpdateFilePathReplacesTheRootPath()
        Dim file As String = Path.Combine(Path.GetTempPath, "dbfilepath-" & Guid.NewGuid.ToString("N") & ".xml")
        IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "initializeT1.xml"), file)
        Dim before = talderexRAFiles.talderexStreamRead(file)
        Dim root As String = before.First(Function(r) r.fldId = "RootPath").fldValue
        Dim messages = WithConsole(Sub(console)
                                       ClickLink(Link(console, "lnklblUpdateFilePath_Font_7"))
                                       Find(Of Button)(console, "btnSelectFile_Highlight").PerformClick()
                                       Find(Of TextBox)(console, "txtSchema").Text = "/srv/moved"
                                       ClickLink(Link(console, "lnklblUpdateFilePath_Font_7"))
                                       Find(Of TextBox)(console, "txtConfirm").Text = "CONFIRM"
                                       ClickLink(Find(Of LinkLabel)(console, "lnklblProceed"))
                                   End Sub, file)
        Dim after = talderexRAFiles.talderexStreamRead(file)
        Assert.Empty(messages)
        Assert.Equal(before.Count, after.Count)
        Assert.Equal("/srv/moved", after.Single(Function(r) r.fldId = "RootPath").fldValue)
        Assert.Equal(before.Where(Function(r) r.fldValue.Contains(root)).Count, after.Where(Function(r) r.fldValue.Contains("/srv/moved")).Count)
    End Sub

    ' Client Initialize: in the support edition only after a valid client status (the state a
    ' passed status leaves: clientStatus); then Yes and CONFIRM, and the worker resets each
    ' working settings file of the client folder to its original (kindO1/O2 over kindT1/T2).
    <Fact>
    Public Sub ClientInitializeResetsTheClientSettingsAfterConfirm()
        Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "client")
        Dim tag As String = "tstinit" & Guid.NewGuid.ToString("N").Substring(0, 6)
        File.WriteAllText(Path.Combine(folder, tag & "O2.xml"), "original")
        File.WriteAllText(Path.Combine(folder, tag & "T2.xml"), "changed")
        Dim labels As New List(Of String)
        Try
            Dim messages = WithConsole(Sub(console)
                                           Dim label = Find(Of Label)(console, "lblMessage_SubHead")
                                           ClickLink(Link(console, "lnklblClientInitialize_Font_7"))
                                           labels.Add(label.Text)
                                           console.GetType.GetField("clientStatus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(console, True)
                                           ClickLink(Link(console, "lnklblClientInitialize_Font_7"))
                                           Find(Of TextBox)(console, "txtConfirm").Text = "CONFIRM"
                                           ClickLink(Find(Of LinkLabel)(console, "lnklblProceed"))
                                           WaitFor(Function() label.Text <> "" AndAlso label.Text <> labels(0))
                                           labels.Add(label.Text)
                                       End Sub, "Yes")
            Assert.Single(messages, Function(m) m.Contains("reset to Factory Defaults"))
            Assert.Equal({"Verify Client Status to Proceed", "Client Initialized!"}, labels)
            Assert.Equal("original", File.ReadAllText(Path.Combine(folder, tag & "T2.xml")))
        Finally
            For Each f In Directory.GetFiles(folder, tag & "*") : File.Delete(f) : Next
        End Try
    End Sub

    <Fact>
    Public Sub ExitClosesTheConsole()
        Dim closed As Boolean
        WithConsole(Sub(console)
                        ClickLink(Link(console, "lnklblExit_Font_7"))
                        closed = console.IsDisposed OrElse Not console.Visible
                    End Sub)
        Assert.True(closed)
    End Sub

End Class
