''' <summary>
''' valmeLix.talderexDBUpdate (menu key 9620), part 1: Update Database I and II, Verify Balance,
''' Refresh and the database builders, run from the open form with CONFIRM where they ask.
''' The jobs that change the shipped schemas run against an empty MariaDB of their own (port 3410,
''' data under the temp folder) loaded with the shipped database scripts.
''' </summary>
Public Class DbUpdateSchemaTests

    Private Shared ReadOnly scratch As String = Path.Combine(Path.GetTempPath, "dbupdate-schema")

    ' Opens the console from the main window for an edition (the activation file's row of this
    ' computer, as a passed activation leaves it), runs the action on it and closes it.
    Friend Shared Function WithConsole(action As Action(Of Form), edition As String, ParamArray answers() As String) As List(Of String)
        Return RunUi(Sub()
                         Dim window As talderexMdiParent = MainWindow.Open()
                         Dim activation As String = renriZaVariables.talderexFileName("activate", 2, 2, "talderex", "")
                         Dim before As Byte() = If(File.Exists(activation), File.ReadAllBytes(activation), Nothing)
                         Dim line As New vallaDex.galreniaActivateItem With {.systemName = My.Computer.Name, .clientId = "standin;01;1;" & edition, .systemType = "SERVER"}
                         Call New vallaDex.activateMethods().listTOfile(activation, New List(Of vallaDex.galreniaActivateItem) From {line})
                         Dim console As Form = ClickMenu(window, "9620")
                         Try
                             action(console)
                         Finally
                             console.Close()
                             window.Dispose()
                             If before Is Nothing Then File.Delete(activation) Else File.WriteAllBytes(activation, before)
                         End Try
                     End Sub, answers)
    End Function

    ' An empty MariaDB with the shipped scripts; the program's host settings point at it until
    ' the action ends, then the server is stopped by its process id.
    Friend Shared Sub OnScratchServer(action As Action)
        Dim scripts As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "IPSupport", "database"))
        Shell("([ -f {0}/pid ] && kill $(cat {0}/pid) && sleep 2; true) && rm -rf {0} && mkdir -p {0} && mariadb-install-db --user=root --datadir={0}/data --skip-test-db >/dev/null 2>&1 && " &
              "(setsid mariadbd --user=root --datadir={0}/data --port=3410 --bind-address=127.0.0.1 --socket={0}/sock --pid-file={0}/pid >{0}/log 2>&1 &) && " &
              "for i in $(seq 120); do mysqladmin -S {0}/sock ping >/dev/null 2>&1 && break; sleep 0.5; done; " &
              "cat {1}/talderex.sql {1}/talderex_base.sql | mysql -uroot -S {0}/sock", scratch, scripts)
        SetPort("3410")
        Try
            action()
        Finally
            SetPort("3306")
            Shell("kill $(cat {0}/pid); for i in $(seq 120); do [ -e {0}/sock ] || break; sleep 0.5; done", scratch)
        End Try
    End Sub

    Private Shared Sub SetPort(port As String)
        For Each entry As talderexRAFiles In renriZaVariables.mlistInitialize.Where(Function(r) r.fldId = "talderexServerPort")
            entry.fldValue = port
        Next
    End Sub

    Private Shared Function Shell(command As String, ParamArray args() As Object) As String
        Dim start As New ProcessStartInfo("sh", "-c '" & String.Format(command, args) & "'") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(start)
            Dim output As String = p.StandardOutput.ReadToEnd
            p.WaitForExit()
            Return output
        End Using
    End Function

    ' A statement run as root on the scratch server; its first column's values, one a line.
    Friend Shared Function Query(sql As String) As String
        Dim start As New ProcessStartInfo("mysql", "-uroot -N -S " & scratch & "/sock") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(start)
            p.StandardInput.WriteLine(sql)
            p.StandardInput.Close()
            Dim output As String = p.StandardOutput.ReadToEnd
            p.WaitForExit()
            Return output.Trim
        End Using
    End Function

    ' The state that the Remove AI scripts leave on the def tables that Update I makes
    ' with an AUTO_INCREMENT key: the builders drop the copies' unique keys on mautono.
    Private Shared Sub RemovedAutoIncrement()
        For Each table As String In {"def_0000_defaults", "def_0018_partition", "def_0019_autonumber"}
            Query("ALTER TABLE srv_01_def." & table & " CHANGE COLUMN mautono mautono INT(11) UNSIGNED NOT NULL DEFAULT 0, DROP PRIMARY KEY")
        Next
    End Sub

    ' Clicks a job's link label, then types CONFIRM and clicks Proceed.
    Private Shared Sub RunConfirmed(console As Form, link As String)
        ClickLink(Find(Of LinkLabel)(console, link))
        Find(Of TextBox)(console, "txtConfirm").Text = "CONFIRM"
        ClickLink(Find(Of LinkLabel)(console, "lnklblProceed"))
    End Sub

    ' Update Database I, then II, for every edition (XX) on an empty MariaDB with the shipped
    ' scripts and a settings row (TableSettings) as a client's activation leaves it. The only
    ' errors I logs are its legacy steps, which rename or change tables of an older release that
    ' its own CREATE statements (and the start's talderex.sql) already make in the new form, and
    ' its CREATE (without IF NOT EXISTS) of the quotations that the shipped scripts already hold.
    <Fact>
    Public Sub UpdateDatabaseOneThenTwoRunOnTheShippedScripts()
        Dim legacy As String() = {
            "RENAME srv_talderex_6500.`def_6500_defaults`", "RENAME `def_0011_financialyear`", "ALTER `talderex_0011_financialyear`",
            "RENAME srv_talderex_6500.`talderex_6500_user`", "ALTER `def_0000_defaults` - fldautono_UNIQUE", "ALTER `def_0000_defaults` - ind_description",
            "ALTER `def_0000_defaults`.", "ALTER `def_0018_partition` - `fldautono_UNIQUE`", "ALTER `def_0018_partition` - `fldautono_UNIQUE`",
            "ALTER `def_0018_partition`.", "ALTER `def_0019_autonumber`.", "CREATE `acc_95_quotation_mst`"}
        Dim errors1 As String = Nothing, log1 As String = Nothing, version1 As String = Nothing, errors2 As String = Nothing
        Dim version2 As String = Nothing, columns As String = Nothing, balances As String = Nothing, terminal As String = Nothing
        Dim messages = WithConsole(Sub(console)
                                       OnScratchServer(Sub()
                                                           Query("INSERT INTO srv_talderex_6500.talderex_6500_defaults (defgroup, defid) VALUES ('0000', 'standin')")
                                                           Query("INSERT INTO srv_01_mst.mst_01_customer (flddebtorid, flddebtordtbal, flddebtorclbal) VALUES ('BAL-1', 100, 30), ('BAL-2', 7, 2)")
                                                           ' No terminal yet: I seeds this one's row.
                                                           Query("DELETE FROM srv_talderex_6500.talderex_6500_terminal")
                                                           RunConfirmed(console, "lnklblStructure_Font_7")
                                                           terminal = Query("SELECT CONCAT_WS(',', fldgroup, fldtype, flddescription) FROM srv_talderex_6500.talderex_6500_terminal")
                                                           balances = Query("SELECT CONCAT(fldid, ':', flddtbal, '/', fldclbal) FROM srv_01_mst.mst_01_customer_balance WHERE fldid LIKE 'BAL-%' ORDER BY fldid")
                                                           errors1 = Find(Of RichTextBox)(console, "rtbErrorLog").Text
                                                           log1 = Find(Of RichTextBox)(console, "rtbLog").Text
                                                           version1 = Query("SELECT ipversion FROM srv_talderex_6500.talderex_6500_defaults")
                                                           RunConfirmed(console, "lnklblStructure1_Font_7")
                                                           errors2 = Find(Of RichTextBox)(console, "rtbErrorLog").Text
                                                           version2 = Query("SELECT ipversion FROM srv_talderex_6500.talderex_6500_defaults")
                                                           columns = Query("SELECT CONCAT(TABLE_NAME, '.', COLUMN_NAME, ':', DATA_TYPE) FROM information_schema.COLUMNS WHERE " &
                                                                           "(TABLE_SCHEMA, TABLE_NAME, COLUMN_NAME) IN (('srv_01_mst', 'mst_00_country', 'fldcountryid'), ('srv_01_mst', 'mst_01_customer', 'mstatus'), ('srv_talderex_6500', 'talderex_6500_terminal', 'fldstatus')) ORDER BY 1")
                                                       End Sub)
                                   End Sub, "XX")
        Assert.Empty(messages)
        Dim lines = errors1.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(legacy.Length, lines.Length)
        Assert.All(lines.Zip(legacy, Function(l, name) l.StartsWith(name)), Sub(ok) Assert.True(ok))
        Assert.EndsWith("Completed!", log1.Trim)
        Assert.Equal("20220110", version1)
        ' The customers' balances moved into the balance table before I dropped them from the master.
        Assert.Equal("BAL-1:100.0000/30.0000" & vbLf & "BAL-2:7.0000/2.0000", balances)
        ' Terminal 50 in company 01's branch 01.
        Assert.Equal("50,0101,01", terminal)
        Assert.Equal("", errors2)
        Assert.Equal("02_20220201", version2)
        ' I created mst_00_country; II added the terminal's status and made the short text columns CHAR.
        Assert.Equal("mst_00_country.fldcountryid:char" & vbLf & "mst_01_customer.mstatus:char" & vbLf & "talderex_6500_terminal.fldstatus:varchar", columns)
    End Sub

    <Fact>
    Public Sub VerifyBalanceSumsAndSavesItsLog()
        Dim log As String = Nothing, saved As String = Nothing
        Dim messages = WithConsole(Sub(console)
                                       OnScratchServer(Sub()
                                                           Query("INSERT INTO srv_01_mst.mst_01_customer_balance (fldclbal) VALUES (120.5), (5)")
                                                           Query("INSERT INTO srv_01_trd.trd_20_salesinvoice_mst (mtno, mdate, mamt) VALUES ('T1', CURDATE(), 40)")
                                                           ' The program's own server folder, which the lower-cased server path names.
                                                           Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "server", "ref", "reffiles")
                                                           If Directory.Exists(folder) Then Directory.Delete(folder, True)
                                                           ClickLink(Find(Of LinkLabel)(console, "lnklblBalance_Font_7"))
                                                           log = Find(Of RichTextBox)(console, "rtbLog").Text
                                                           saved = File.ReadAllText(Directory.GetFiles(folder, "*bal.@#$").Single)
                                                       End Sub)
                                   End Sub, "XX")
        Assert.Empty(messages)
        Assert.Contains("CST -> 125.5", log)
        Assert.Contains("20 --> 40", log)
        Assert.Contains("CST -> 125.5", saved)
        Assert.EndsWith("Completed!", log.Trim)
    End Sub

    ' MC has no product cleanup, so the orphan product feature stays; its work units are read in prd as XX's are.
    <Theory>
    <InlineData("XX", "C1|0|U1,U2")>
    <InlineData("MC", "C1|1|U1,U2")>
    Public Sub RefreshDeletesOrphanRows(edition As String, expected As String)
        Dim left As String = Nothing
        Dim messages = WithConsole(Sub(console)
                                       OnScratchServer(Sub()
                                                           Query("INSERT INTO srv_01_mst.mst_01_customer (mautono, flddebtorid) VALUES (1, 'C1')")
                                                           Query("INSERT INTO srv_01_mst.mst_01_customer_feature (mautono, fldftrdebtorid) VALUES (1, 'C1'), (2, 'GONE')")
                                                           Query("INSERT INTO srv_01_prd.prd_05_product_feature (mautono, fldftrproductid) VALUES (1, 'GONE')")
                                                           ' Work units: U2 comes from U1, U3 from one that is gone, U4 hands on to one that is gone.
                                                           Query("INSERT INTO srv_01_prd.prd_00_workunit (mtno, ftno, ctno) VALUES ('U1', NULL, NULL), ('U2', 'U1', NULL), ('U3', 'GONE', NULL), ('U4', NULL, 'GONE')")
                                                           ClickLink(Find(Of LinkLabel)(console, "lnklblRefresh_Font_7"))
                                                           left = Query("SELECT GROUP_CONCAT(fldftrdebtorid) FROM srv_01_mst.mst_01_customer_feature") & "|" & Query("SELECT COUNT(*) FROM srv_01_prd.prd_05_product_feature") &
                                                                  "|" & Query("SELECT GROUP_CONCAT(mtno ORDER BY mtno) FROM srv_01_prd.prd_00_workunit")
                                                       End Sub)
                                   End Sub, edition)
        Assert.Empty(messages)
        Assert.Equal(expected, left)
    End Sub

    ' In a service edition (AM) after Update Database I, which makes the service tables
    ' (svc_J5_jobtype among them) where the shipped ones are not there yet.
    <Fact>
    Public Sub CreateSyncDefaultTablesListsTheTablesToSync()
        Dim listed As String = Nothing
        Dim messages = WithConsole(Sub(console)
                                       OnScratchServer(Sub()
                                                           Query("INSERT INTO srv_talderex_6500.talderex_6500_defaults (defgroup, defid) VALUES ('0000', 'standin')")
                                                           RunConfirmed(console, "lnklblStructure_Font_7")
                                                           ClickLink(Find(Of LinkLabel)(console, "lnklblSyncDefTbl_Font_7"))
                                                           listed = Query("SELECT GROUP_CONCAT(CONCAT(flddbname, '.', fldtblname) ORDER BY fldtblname) FROM srv_01_def.def_0001_sync_tables")
                                                       End Sub)
                                   End Sub, "AM")
        Assert.Empty(messages)
        Assert.Contains("srv_01_def.def_0000_defaults", listed)
        Assert.Contains("srv_01_svc.svc_J5_jobtype", listed)
        Assert.DoesNotContain("def_0001_sync_tables", listed)
    End Sub

    ' Create Single Database builds the typed schema from the edition's schemas (SC: def), without
    ' rows or partitions; Create Sync Databases then rebuilds the six sync schemas from it.
    <Fact>
    Public Sub CreateSingleThenSyncDatabases()
        Dim built As String = Nothing, sync As String = Nothing, tables As String = Nothing
        Dim messages = WithConsole(Sub(console)
                                       OnScratchServer(Sub()
                                                           RemovedAutoIncrement()
                                                           Find(Of TextBox)(console, "tbSingleDBName").Text = "t10_single"
                                                           ClickLink(Find(Of LinkLabel)(console, "lnklblCreateSingleDb_Font_7"))
                                                           tables = Query("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = 'srv_01_def'")
                                                           built = Query("SELECT CONCAT(COUNT(*), '/', SUM(TABLE_NAME = 'def_0018_partition'), '/', SUM(TABLE_ROWS)) FROM information_schema.TABLES WHERE TABLE_SCHEMA = 't10_single'") & "/" &
                                                                    Query("SELECT COUNT(*) FROM information_schema.PARTITIONS WHERE TABLE_SCHEMA = 't10_single' AND PARTITION_NAME IS NOT NULL")
                                                           ClickLink(Find(Of LinkLabel)(console, "lnkLblCreateSyncDbs_Font_7"))
                                                           sync = Query("SELECT GROUP_CONCAT(TABLE_SCHEMA ORDER BY TABLE_SCHEMA) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'def_0018_partition' AND COLUMN_NAME = 'mautono' AND TABLE_SCHEMA LIKE 'srv\_%\_tables'") & "|" &
                                                                  Query("SELECT GROUP_CONCAT(TABLE_SCHEMA ORDER BY TABLE_SCHEMA) FROM information_schema.COLUMNS WHERE TABLE_NAME = 'def_0018_partition' AND COLUMN_NAME = 'cud_status'")
                                                       End Sub)
                                   End Sub, "SC")
        Assert.Empty(messages)
        Assert.Equal(tables & "/1/0/0", built)
        Dim sorted = sync.Split("|"c).Select(Function(list) String.Join(",", list.Split(","c).OrderBy(Function(n) n, StringComparer.Ordinal)))
        Assert.Equal({"srv_local_tables,srv_lsync_tables,srv_lsyncdel_tables,srv_remote_tables,srv_rsync_tables,srv_rsyncdel_tables", "srv_lsync_tables,srv_rsync_tables"}, sorted)
    End Sub

    <Fact>
    Public Sub ExportDataToSingleDatabaseCopiesTheRows()
        Dim copied As String = Nothing, source As String = Nothing
        Dim messages = WithConsole(Sub(console)
                                       OnScratchServer(Sub()
                                                           RemovedAutoIncrement()
                                                           Find(Of TextBox)(console, "tbSingleDBName").Text = "t10_export"
                                                           ClickLink(Find(Of LinkLabel)(console, "lnklblExportDatastoSingledb_Font_7"))
                                                           source = Query("SELECT COUNT(*) FROM srv_01_def.def_0000_defaults")
                                                           copied = Query("SELECT COUNT(*) FROM t10_export.def_0000_defaults")
                                                       End Sub)
                                   End Sub, "SC")
        Assert.Empty(messages)
        Assert.NotEqual("0", source)
        Assert.Equal(source, copied)
    End Sub

End Class
