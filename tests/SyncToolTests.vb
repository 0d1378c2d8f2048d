Imports MySql.Data.MySqlClient

''' <summary>
''' valmeLix.dbSyncTool (menu key 9621): sync status, terminals, synchronise, upload/download,
''' reset and cancel, run from the form's controls against MariaDB (srv_* here, web_* the remote
''' set) and the control-panel stand-in.
''' </summary>
Public Class SyncToolTests
    Implements IDisposable

    ' xunit makes the class anew for each test and disposes it after: the remote sync defaults are
    ' kept before the test and put back after it.
    Public Sub New()
        Sql("CREATE OR REPLACE TABLE srv_tmp.sync_defaults_kept AS SELECT * FROM web_01_def.def_0002_sync_defaults")
    End Sub

    Private Shared Sub Sql(text As String)
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex;AllowUserVariables=True")
            cn.Open()
            Call New MySqlScript(cn, text).Execute()
        End Using
    End Sub

    Private Shared Function Scalar(text As String) As String
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex"), cmd As New MySqlCommand(text, cn)
            cn.Open()
            Return If(cmd.ExecuteScalar, "").ToString
        End Using
    End Function

    ' The remote sync defaults of terminal 50: flag, push dates, push state, and its sync type.
    Private Shared Sub PrepareDefaults(syncType As String, Optional flag As String = "ENABLE", Optional lastPush As String = "2024-01-01 00:00:00")
        Sql("DELETE FROM web_01_def.def_0002_sync_defaults;" &
            "INSERT INTO web_01_def.def_0002_sync_defaults (mautono, fldgroup, fldid, fldtype, flddescription, fldvalue) VALUES " &
            "(1, 'syncdate', 'startdate', 'Date', '', '2024-01-01 00:00:00'), (2, 'syncdate', 'activeCounters', 'Text', '', '2'), " &
            "(3, 'syncdate', '50', 'counterFlag', '" & flag & "', '0'), (4, 'lastCounterPush', '50', 'Date', '" & flag & "', '" & lastPush & "'), " &
            "(5, 'syncdate', '51', 'counterFlag', 'ENABLE', '0'), (6, 'lastCounterPush', '51', 'Date', 'ENABLE', '2024-03-01 00:00:00'), " &
            "(7, 'pushStatus', 'Status', 'Text', 'Current Push Status', 'Completed'), (8, 'pushStatus', 'Counter', 'Text', '', '51'), " &
            "(9, 'pushStatus', 'Date', 'Date', '', '2024-03-01 00:00:00'), (10, 'lastPush', 'Counter', 'Text', '', '51'), " &
            "(11, 'lastPush', 'Date', 'Date', '', '2024-03-01 00:00:00'), (12, 'activate', '50', 'productid', '" & syncType & "', '');" &
            "UPDATE srv_talderex_6500.talderex_0011_financialyear SET flddescription = 'OPEN';" &
            "UPDATE web_talderex_6500.talderex_0011_financialyear SET flddescription = 'OPEN';")
    End Sub

    ' Opens the sync tool from the main window, runs the action on it and closes it.
    Private Shared Function WithTool(action As Action(Of Form), ParamArray answers() As String) As List(Of String)
        Return WithToolAs("", action, answers)
    End Function

    ' userGroup: the category of the logged-in user (empty: the administrator of MainWindow.Open).
    Private Shared Function WithToolAs(userGroup As String, action As Action(Of Form), ParamArray answers() As String) As List(Of String)
        Return RunUi(Sub()
                         Dim window As talderexMdiParent = MainWindow.Open()
                         If userGroup <> "" Then
                             ' As a login (menu 0036) of a user of that category leaves the main window's user.
                             CType(GetType(talderexMdiParent).GetField("userSpec", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(window), talderexRAFiles).fldGroup = userGroup
                         End If
                         ' The year that choosing company 01 (menu 0010, Current Year) leaves.
                         renriZaVariables.galreniaDictionary("financialYear") = "Current Year"
                         renriZaVariables.galreniaDictionary("databaseYear") = "talderex_curr"
                         Dim tool As Form = ClickMenu(window, "9621")
                         Try
                             action(tool)
                         Finally
                             If Not tool.IsDisposed Then tool.Close()
                             window.Dispose()
                         End Try
                     End Sub, answers)
    End Function

    ' A button clicked as by the mouse. The module form sits hidden in the main window's MDI area
    ' under Mono, where PerformClick does nothing on a control that is not shown.
    Private Shared Sub Press(button As Button)
        GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
    End Sub

    Private Shared Function LogOf(tool As Form) As String
        Return Find(Of RichTextBox)(tool, "rtbLog").Text
    End Function

    <Fact>
    Public Sub SyncStatusPrintsTheDefaults()
        PrepareDefaults("Synchronise")
        Dim log As String = Nothing
        Dim messages = WithTool(Sub(tool)
                                    ClickLink(Find(Of LinkLabel)(tool, "lnllblSyncStatus"))
                                    log = LogOf(tool)
                                End Sub)
        Assert.Empty(messages)
        Assert.Contains("Updates may be available", log)
        Assert.Contains("Sync Date --- 2024-01-01 00:00:00", log)
        Assert.Contains("State --- completed", log)
        Assert.Contains("Counter No --- 51", log)
        Dim line50 = log.Split({vbLf}, StringSplitOptions.None).Single(Function(l) l.Contains("Counter No 50"))
        Assert.Contains("--- Active", line50)
        Assert.Contains("Updated on --- 2024-01-01 00:00:00", line50)
        Assert.Contains("Sucsessfully completed", log)
    End Sub

    <Fact>
    Public Sub TerminalDisabledThenEnabled()
        PrepareDefaults("Synchronise", "ENABLE", "2024-02-01 00:00:00")
        Dim listed As String() = Nothing, disabledLog As String = Nothing, enabledLog As String = Nothing
        Dim active As String = Nothing
        Dim messages = WithTool(Sub(tool)
                                    ClickLink(Find(Of LinkLabel)(tool, "lnklblDisableCounter"))
                                    Dim terminals = Find(Of CheckedListBox)(tool, "clbTerminals")
                                    listed = terminals.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray
                                    terminals.SetItemChecked(terminals.Items.IndexOf("50"), True)
                                    ClickLink(Find(Of LinkLabel)(tool, "lnklblDisableUpdate"))
                                    disabledLog = LogOf(tool)
                                    active = Scalar("SELECT fldvalue FROM web_01_def.def_0002_sync_defaults WHERE fldgroup = 'syncdate' AND fldid = 'activeCounters'")
                                    ClickLink(Find(Of LinkLabel)(tool, "lnklblEnableCounter"))
                                    enabledLog = LogOf(tool)
                                End Sub)
        Assert.Empty(messages)
        Assert.Equal({"50", "51"}, listed)
        Assert.Contains("Selected Counters Disabled Sucessfully.", disabledLog)
        ' Disabling pulls the push date back to the start date and counts one active terminal.
        Assert.Equal("1", active)
        Assert.Contains("Terminal Enabled.", enabledLog)
        Assert.Equal("ENABLE", Scalar("SELECT flddescription FROM web_01_def.def_0002_sync_defaults WHERE fldgroup = 'syncdate' AND fldid = '50'"))
        Assert.Equal("2024-01-01 00:00:00", Scalar("SELECT fldvalue FROM web_01_def.def_0002_sync_defaults WHERE fldgroup = 'lastCounterPush' AND fldid = '50'"))
        Assert.Equal("2", Scalar("SELECT fldvalue FROM web_01_def.def_0002_sync_defaults WHERE fldgroup = 'syncdate' AND fldid = 'activeCounters'"))
    End Sub

    Private Shared ReadOnly SyncSchemas As String() = {"srv_local_tables", "srv_remote_tables", "srv_lsync_tables", "srv_rsync_tables", "srv_lsyncdel_tables", "srv_rsyncdel_tables"}

    Private Shared ReadOnly SyncTables As String() = {"clc_38_patient", "mst_01_customer", "mst_19_branch"}

    ' Tables taken off both sync lists (their rows there, numbered by the shipped autono trigger).
    Private Shared Function Unlist(tables As String()) As String
        Return String.Concat({"srv", "web"}.Select(Function(prefix) "DELETE FROM " & prefix & "_01_def.def_0001_sync_tables WHERE fldtblname IN ('" & String.Join("', '", tables) & "');"))
    End Function

    Private Shared ReadOnly Unlisted As String = Unlist(SyncTables)

    ' A shipped table of a module (its key column in the shipped settings) with the client's
    ' working copies, listed in both sync_tables (local set srv_01_<module>, remote web_01_<module>).
    ' The copies as Create Sync Databases makes them from a Create Single Database schema: without
    ' the unique key on mautono.
    Private Shared Sub ListSyncTable(moduleName As String, table As String)
        Dim script As New Text.StringBuilder(Unlist({table}))
        For Each db In SyncSchemas
            script.Append("DROP TABLE IF EXISTS `" & db & "`.`" & table & "`; CREATE TABLE `" & db & "`.`" & table & "` LIKE srv_01_" & moduleName & "." & table & ";" &
                          "ALTER TABLE `" & db & "`.`" & table & "` DROP INDEX IF EXISTS `mautono_UNIQUE`;")
        Next
        For Each db In {"srv_lsync_tables", "srv_rsync_tables"}
            script.Append("ALTER TABLE `" & db & "`.`" & table & "` ADD COLUMN `cud_status` varchar(10) NOT NULL DEFAULT 'NIL';")
        Next
        For Each prefix In {"srv", "web"}
            script.Append("INSERT INTO " & prefix & "_01_def.def_0001_sync_tables (flddbname, fldtblname) VALUES ('" & prefix & "_01_" & moduleName & "', '" & table & "');")
        Next
        Sql(script.ToString)
    End Sub

    ' clc_38_patient listed, one row changed on each side.
    Private Shared Sub PrepareSyncTable()
        ListSyncTable("clc", "clc_38_patient")
        Sql("INSERT INTO srv_01_clc.clc_38_patient (fldpatientid, fldpatientregno, fldpatientname, updated_at) VALUES ('S901L', 'S901L', 'made here', '2025-01-01 10:00:00'), ('S901O', 'S901O', 'old', '2023-01-01 00:00:00');" &
            "INSERT INTO web_01_clc.clc_38_patient (fldpatientid, fldpatientregno, fldpatientname, updated_at) VALUES ('S901R', 'S901R', 'made there', '2025-01-02 10:00:00'), ('S901O', 'S901O', 'old', '2023-01-01 00:00:00');")
    End Sub

    ' mst_19_branch listed, one row made on each side with an apostrophe in its name and no date
    ' or time (msdate and mstime are nullable there).
    Private Shared Sub PrepareBranches()
        ListSyncTable("mst", "mst_19_branch")
        Sql("INSERT INTO srv_01_mst.mst_19_branch (mautono, fldbranchid, fldbranchname, updated_at) VALUES (901, 'VTB-1', 'O''Brien here', '2025-01-01 10:00:00');" &
            "INSERT INTO web_01_mst.mst_19_branch (mautono, fldbranchid, fldbranchname, updated_at) VALUES (902, 'VTB-2', 'O''Neil there', '2025-01-02 10:00:00');")
    End Sub

    Private Shared Function BranchIn(db As String, id As String) As String
        Return Scalar("SELECT CONCAT(fldbranchname, ',', IFNULL(msdate, 'no date'), ',', IFNULL(mstime, 'no time')) FROM " & db & "_01_mst.mst_19_branch WHERE fldbranchid = '" & id & "'")
    End Function

    ' After each test: the sync defaults as they were, and the rows and working tables that the test adds.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim script As New Text.StringBuilder("DELETE FROM web_01_def.def_0002_sync_defaults; INSERT INTO web_01_def.def_0002_sync_defaults SELECT * FROM srv_tmp.sync_defaults_kept; DROP TABLE srv_tmp.sync_defaults_kept;" &
                                             Unlisted &
                                             "DELETE FROM srv_01_clc.clc_38_patient WHERE fldpatientid LIKE 'S901%'; DELETE FROM web_01_clc.clc_38_patient WHERE fldpatientid LIKE 'S901%';" &
                                             "DELETE FROM srv_01_mst.mst_01_customer WHERE flddebtorid LIKE 'VTC-%'; DELETE FROM web_01_mst.mst_01_customer WHERE flddebtorid LIKE 'VTC-%';" &
                                             "DELETE FROM srv_01_mst.mst_19_branch WHERE fldbranchid LIKE 'VTB-%'; DELETE FROM web_01_mst.mst_19_branch WHERE fldbranchid LIKE 'VTB-%';")
        For Each db In SyncSchemas
            For Each table In SyncTables
                script.Append("DROP TABLE IF EXISTS `" & db & "`.`" & table & "`;")
            Next
        Next
        Sql(script.ToString)
    End Sub

    ' A patient's name in a set (srv or web), by the test's id.
    Private Shared Function NameIn(db As String, id As String) As String
        Return Scalar("SELECT fldpatientname FROM " & db & "_01_clc.clc_38_patient WHERE fldpatientid = '" & id & "'")
    End Function

    <Fact>
    Public Sub SynchroniseMovesAChangedRowBothWays()
        PrepareDefaults("Synchronise")
        ' Six active terminals, five of them (51-55) through this round already: their flags and
        ' this one's add up to ten, so this push marks terminal 50 through too.
        Sql("UPDATE web_01_def.def_0002_sync_defaults SET fldvalue = '6' WHERE fldid = 'activeCounters';" &
            "UPDATE web_01_def.def_0002_sync_defaults SET fldvalue = '2' WHERE fldtype = 'counterFlag' AND fldid = '51';" &
            "INSERT INTO web_01_def.def_0002_sync_defaults (mautono, fldgroup, fldid, fldtype, flddescription, fldvalue) VALUES " &
            "(13, 'syncdate', '52', 'counterFlag', 'ENABLE', '2'), (14, 'syncdate', '53', 'counterFlag', 'ENABLE', '2'), (15, 'syncdate', '54', 'counterFlag', 'ENABLE', '2'), (16, 'syncdate', '55', 'counterFlag', 'ENABLE', '2')")
        PrepareSyncTable()
        PrepareBranches()
        Dim log As String = Nothing
        Dim messages = WithTool(Sub(tool)
                                    Find(Of TextBox)(tool, "txtConfirm").Text = "PROCEED"
                                    ClickLink(Find(Of LinkLabel)(tool, "linklblSyncData"))
                                    log = LogOf(tool)
                                End Sub)
        Assert.Empty(messages)
        Assert.Contains("Sync Completed", log)
        Assert.Equal("made there", NameIn("srv", "S901R"))
        Assert.Equal("made here", NameIn("web", "S901L"))
        Assert.Equal("O'Neil there,no date,no time", BranchIn("srv", "VTB-2"))
        Assert.Equal("O'Brien here,no date,no time", BranchIn("web", "VTB-1"))
        Assert.Equal("Completed", Scalar("SELECT fldvalue FROM web_01_def.def_0002_sync_defaults WHERE fldgroup = 'pushStatus' AND fldid = 'Status'"))
        Assert.Equal("2", Scalar("SELECT fldvalue FROM web_01_def.def_0002_sync_defaults WHERE fldtype = 'counterFlag' AND fldid = '50'"))
        Assert.Equal("OPEN", Scalar("SELECT flddescription FROM srv_talderex_6500.talderex_0011_financialyear"))
    End Sub

    ' Two customers made here go up, then two made there come down: the sync's inserts leave
    ' mautono out and the shipped autono triggers give each new row a number of its own.
    <Fact>
    Public Sub UploadThenDownloadMoveTheChangedRows()
        PrepareDefaults("Upload")
        ListSyncTable("mst", "mst_01_customer")
        Sql("INSERT INTO srv_01_mst.mst_01_customer (flddebtorid, flddebtorname) VALUES ('VTC-1', 'first here'), ('VTC-2', 'second here');" &
            "INSERT INTO web_01_mst.mst_01_customer (flddebtorid, flddebtorname) VALUES ('VTC-3', 'first there'), ('VTC-4', 'second there');")
        Dim names = Function(prefix As String) Scalar("SELECT GROUP_CONCAT(CONCAT(flddebtorid, ':', flddebtorname) ORDER BY flddebtorid) FROM " & prefix & "_01_mst.mst_01_customer WHERE flddebtorid LIKE 'VTC-%'")
        Dim uploaded As String = Nothing, log As String = Nothing
        Dim backups As String = Nothing, before As String() = Nothing, serverYear As String = Nothing
        Dim messages = WithToolAs("User", Sub(tool)
                                    ' A user's sync is backed up first (mysqldump into openssl) under the server folder.
                                    backups = Path.Combine(CStr(renriZaVariables.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "serverpath")).ToLower, "ipdatasync", "backup")
                                    Directory.CreateDirectory(backups)
                                    before = Directory.GetDirectories(backups)
                                    Find(Of TextBox)(tool, "txtConfirm").Text = "PROCEED"
                                    ClickLink(Find(Of LinkLabel)(tool, "linklblSyncData"))
                                    uploaded = names("web") & "|" & names("srv")
                                    serverYear = Scalar("SELECT flddescription FROM web_talderex_6500.talderex_0011_financialyear")
                                    PrepareDefaults("Download")
                                    ClickLink(Find(Of LinkLabel)(tool, "linklblSyncData"))
                                    log = LogOf(tool)
                                End Sub)
        Assert.Empty(messages)
        Dim all As String = "VTC-1:first here,VTC-2:second here,VTC-3:first there,VTC-4:second there"
        Assert.Equal(all & "|VTC-1:first here,VTC-2:second here", uploaded)
        Assert.Equal(all, names("srv"))
        Dim made = Directory.GetDirectories(backups).Except(before).Select(Function(d) Path.GetFileName(d)).ToList
        Assert.Equal(2, made.Count)
        Dim upload = Path.Combine(backups, made.Single(Function(d) d.StartsWith("standinU")), "srv_local_tables.mst_01_customer.@#$")
        Assert.True(New FileInfo(upload).Length > 0)
        Assert.DoesNotContain("first here", File.ReadAllText(upload))
        Assert.Contains("Sync Completed", log)
        Assert.Equal("OPEN", Scalar("SELECT flddescription FROM srv_talderex_6500.talderex_0011_financialyear"))
        ' The server's year, set to SYNC by both runs, is open again after each.
        Assert.Equal("OPEN", serverYear)
        Assert.Equal("OPEN", Scalar("SELECT flddescription FROM web_talderex_6500.talderex_0011_financialyear"))
    End Sub

    ' Cancel during a run leaves the year marked SYNC and the push Running; Reset Sync Status
    ' (answered Yes) reopens the year; Simulate writes the export script; Exit closes the form.
    <Fact>
    Public Sub CancelThenResetSimulateAndExit()
        PrepareDefaults("Synchronise")
        PrepareSyncTable()
        Dim script As String = Nothing
        Dim cancelled As String = Nothing, yearAfterCancel As String = Nothing, pushAfterCancel As String = Nothing
        Dim closed As Boolean
        Dim messages = WithTool(Sub(tool)
                                    ' Where Simulate writes: the settings' server folder as the program lower-cases it.
                                    script = Path.Combine(CStr(renriZaVariables.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "serverpath")).ToLower,
                                                          "ipdatasync", "uploadClient", "dumpexportrsync", "clc_38_patient.sql")
                                    If File.Exists(script) Then File.Delete(script)
                                    Dim cancel = Find(Of Button)(tool, "btnCancel")
                                    Dim act = Find(Of RichTextBox)(tool, "actlog")
                                    ' The user clicks Cancel Sync while the run is scanning.
                                    Dim clicked As Boolean = False
                                    AddHandler act.TextChanged, Sub()
                                                                    If Not clicked AndAlso act.Text.Contains("Create Track Tables") Then
                                                                        clicked = True
                                                                        Press(cancel)
                                                                    End If
                                                                End Sub
                                    Find(Of TextBox)(tool, "txtConfirm").Text = "PROCEED"
                                    ClickLink(Find(Of LinkLabel)(tool, "linklblSyncData"))
                                    cancelled = LogOf(tool)
                                    yearAfterCancel = Scalar("SELECT flddescription FROM srv_talderex_6500.talderex_0011_financialyear")
                                    pushAfterCancel = Scalar("SELECT fldvalue FROM web_01_def.def_0002_sync_defaults WHERE fldgroup = 'pushStatus' AND fldid = 'Status'")
                                    ClickLink(Find(Of LinkLabel)(tool, "lnklblResetStatus"))
                                    Press(Find(Of Button)(tool, "Button1"))
                                    ClickLink(Find(Of LinkLabel)(tool, "linklblExit"))
                                    WaitFor(Function() tool.IsDisposed)
                                    closed = tool.IsDisposed
                                End Sub, "Yes")
        Assert.Contains("Sync Terminated by User", cancelled)
        Assert.DoesNotContain("Sync Completed", cancelled)
        Assert.Equal("SYNC,50", yearAfterCancel)
        Assert.Equal("Running", pushAfterCancel)
        Assert.Single(messages)
        Assert.Contains("Data Syncronization not complete", messages(0))
        Assert.Equal("OPEN", Scalar("SELECT flddescription FROM srv_talderex_6500.talderex_0011_financialyear"))
        Assert.Contains("ON DUPLICATE KEY UPDATE", File.ReadAllText(script))
        Assert.True(closed)
    End Sub

    ' Reset refuses a sync that another terminal runs; Synchronise refuses while the year is not
    ' OPEN, while another terminal's push runs, and without the confirmation text.
    <Fact>
    Public Sub SyncAndResetRefuseOtherTerminalsRuns()
        PrepareDefaults("Synchronise")
        Sql("UPDATE srv_talderex_6500.talderex_0011_financialyear SET flddescription = 'SYNC,51';" &
            "UPDATE web_01_def.def_0002_sync_defaults SET fldvalue = 'Running' WHERE fldgroup = 'pushStatus' AND fldid = 'Status'")
        Dim notOpen As String = Nothing, running As String = Nothing, unconfirmed As String = Nothing
        Dim messages = WithTool(Sub(tool)
                                    Dim confirm = Find(Of TextBox)(tool, "txtConfirm")
                                    Dim sync = Find(Of LinkLabel)(tool, "linklblSyncData")
                                    ClickLink(sync)
                                    unconfirmed = LogOf(tool)
                                    confirm.Text = "FORCESYNC"
                                    ClickLink(sync)
                                    notOpen = LogOf(tool)
                                    ClickLink(Find(Of LinkLabel)(tool, "lnklblResetStatus"))
                                    Sql("UPDATE srv_talderex_6500.talderex_0011_financialyear SET flddescription = 'OPEN'")
                                    ClickLink(sync)
                                    running = LogOf(tool)
                                End Sub, "Yes")
        Assert.Contains("Type Confirmation Text", unconfirmed)
        Assert.Contains("Sync Status not Open", notOpen)
        Assert.Contains("Sync in Progress at terminal 51", running)
        Assert.Single(messages)
        Assert.Contains("Sync in Progress at Terminal - 51", messages(0))
        Assert.Equal("Running", Scalar("SELECT fldvalue FROM web_01_def.def_0002_sync_defaults WHERE fldgroup = 'pushStatus' AND fldid = 'Status'"))
    End Sub

    ' With the remote disconnected (talderexDbsDisconnectRemote ENABLE) the remote changes come as
    ' dumps from the sync server and the local changes go to it as uploaded scripts.
    <Fact>
    Public Sub SynchroniseThroughTheSyncServer()
        PrepareDefaults("Synchronise")
        PrepareSyncTable()
        PrepareBranches()
        Dim log As String = Nothing
        Dim messages = WithTool(Sub(tool)
                                    renriZaVariables.mlistInitialize.First(Function(r) r.fldId = "talderexDbsDisconnectRemote").fldValue = "ENABLE"
                                    Try
                                        Find(Of TextBox)(tool, "txtConfirm").Text = "PROCEED"
                                        ClickLink(Find(Of LinkLabel)(tool, "linklblSyncData"))
                                    Finally
                                        renriZaVariables.mlistInitialize.First(Function(r) r.fldId = "talderexDbsDisconnectRemote").fldValue = "DISABLE"
                                    End Try
                                    log = LogOf(tool)
                                End Sub)
        Assert.Empty(messages)
        Assert.Contains("Sync Completed", log)
        Assert.Equal("made there", NameIn("srv", "S901R"))
        Assert.Equal("made here", NameIn("web", "S901L"))
        Assert.Equal("O'Neil there,no date,no time", BranchIn("srv", "VTB-2"))
        Assert.Equal("O'Brien here,no date,no time", BranchIn("web", "VTB-1"))
    End Sub

End Class
