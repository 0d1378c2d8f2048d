Imports MySql.Data.MySqlClient

''' <summary>
''' valmeLix.talderexDBUpdate (menu key 9620), part 2: the script generators, the script folder
''' run, the encrypted backup and restore, and the Data Operations workbench, run from the open
''' form against MariaDB. The generators script the schemas of the company, so each test names a
''' company of its own (galreniaDictionary companyId) whose schema and tables it makes and drops.
''' </summary>
Public Class DbUpdateScriptTests

    Private Shared Function Sql(text As String) As Object
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex")
            cn.Open()
            Return New MySqlCommand(text, cn).ExecuteScalar()
        End Using
    End Function

    Private Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath, "dbscript-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' The console open on a company of the test's own (and an edition, when given): its def schema
    ' (srv_<company>_def) made with the given statements ({c} names the company), and every
    ' schema and financial year of the company dropped at the end.
    Private Shared Function WithCompany(tables As String, action As Action(Of Form, String), edition As String, ParamArray answers() As String) As List(Of String)
        Dim company As String = "z" & Guid.NewGuid.ToString("N").Substring(0, 7)
        Dim schema As String = "srv_" & company & "_def"
        Sql("CREATE SCHEMA `" & schema & "`")
        Try
            Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex;Database=" & schema)
                cn.Open()
                Call New MySqlCommand(tables.Replace("{c}", company), cn).ExecuteNonQuery()
            End Using
            Return RunUi(Sub()
                             Dim window As talderexMdiParent = MainWindow.Open()
                             Dim console As Form = ClickMenu(window, "9620")
                             Dim own As String() = {renriZaVariables.galreniaDictionary("companyId"), renriZaVariables.galreniaDictionary("versionName")}
                             renriZaVariables.galreniaDictionary("companyId") = company
                             If edition IsNot Nothing Then renriZaVariables.galreniaDictionary("versionName") = edition
                             Try
                                 action(console, schema)
                             Finally
                                 renriZaVariables.galreniaDictionary("companyId") = own(0)
                                 renriZaVariables.galreniaDictionary("versionName") = own(1)
                                 console.Close()
                                 window.Dispose()
                             End Try
                         End Sub, answers)
        Finally
            Sql("DELETE FROM srv_talderex_6500.talderex_0011_financialyear WHERE fldtype = '" & company & "'")
            For Each name As String In CStr(Sql("SELECT GROUP_CONCAT(SCHEMA_NAME) FROM information_schema.SCHEMATA WHERE SCHEMA_NAME LIKE 'srv\_" & company & "\_%'")).Split(","c)
                Sql("DROP SCHEMA `" & name & "`")
            Next
        End Try
    End Function

    Private Shared Sub Click(console As Form, link As String)
        ClickLink(Find(Of LinkLabel)(console, link))
    End Sub

    ' Select Script Folder to Execute: ticks the files whose names start so, then CONFIRM.
    Private Shared Sub RunScripts(console As Form, fileStart As String)
        Click(console, "lnklblExecuteScript_Font_7")
        For Each row As DataGridViewRow In Find(Of DataGridView)(console, "dgvTable").Rows
            row.Cells("chkBoxT").Value = Path.GetFileName(CStr(row.Cells("fileName").Value)).StartsWith(fileStart)
        Next
        Find(Of TextBox)(console, "txtConfirm").Text = "CONFIRM"
        Click(console, "lnklblProceed")
    End Sub

    <Fact>
    Public Sub AutonoScriptRunsFromTheScriptFolder()
        Dim folder As String = NewFolder()
        Dim numbers As Object = Nothing, left As String() = Nothing
        Dim messages = WithCompany("CREATE TABLE t3_01_auto (fldid VARCHAR(10) PRIMARY KEY, mautono INT UNSIGNED NOT NULL DEFAULT 0)",
                                   Sub(console, schema)
                                       Click(console, "lnklblAutono_Font_7")
                                       Assert.True(File.Exists(Path.Combine(folder, schema & "_trigger_autono.sql")))
                                       RunScripts(console, schema & "_trigger_autono.sql")
                                       left = Directory.GetFiles(folder)
                                       Sql("INSERT INTO `" & schema & "`.t3_01_auto (fldid) VALUES ('a'), ('b')")
                                       numbers = Sql("SELECT GROUP_CONCAT(mautono ORDER BY fldid) FROM `" & schema & "`.t3_01_auto")
                                   End Sub, Nothing, folder, folder)
        Assert.Empty(messages)
        Assert.Equal("1,2", numbers)
        ' The ticked file ran and was deleted; the talderex schema's script was not ticked and stays.
        Assert.Equal({"srv_talderex_6500_trigger_autono.sql"}, left.Select(Function(f) Path.GetFileName(f)).ToArray)
    End Sub

    ' A generator run from its link into a folder, then the script of the test's schema (or
    ' tables) run from that folder; returns what the query gives after.
    Private Shared Function Generated(link As String, tables As String, fileStart As String, query As String, Optional setUp As Action(Of String) = Nothing, Optional edition As String = Nothing) As String
        Dim folder As String = NewFolder()
        Dim result As String = Nothing
        Dim messages = WithCompany(tables, Sub(console, schema)
                                               setUp?.Invoke(schema)
                                               Click(console, link)
                                               RunScripts(console, If(fileStart, schema).Replace("{c}", schema.Split("_"c)(1)))
                                               result = CStr(Sql(query.Replace("{s}", schema).Replace("{c}", schema.Split("_"c)(1))))
                                           End Sub, edition, folder, folder)
        Assert.Empty(messages)
        Return result
    End Function

    <Fact>
    Public Sub DropTriggersScriptDropsTheSchemasTriggers()
        Assert.Equal("0", Generated("lnklblDropTriggers_Font_7", "CREATE TABLE t3_a (id INT); CREATE TRIGGER t3_a_bi BEFORE INSERT ON t3_a FOR EACH ROW SET NEW.id = 1",
                                    Nothing, "SELECT CAST(COUNT(*) AS CHAR) FROM information_schema.TRIGGERS WHERE TRIGGER_SCHEMA = '{s}'"))
    End Sub

    <Fact>
    Public Sub PartitionRemoveScriptRemovesPartitioning()
        Assert.Equal("0", Generated("lnklblRemovePartition_Font_7", "CREATE TABLE t3_p (id INT) PARTITION BY HASH(id) PARTITIONS 2",
                                    Nothing, "SELECT CAST(COUNT(*) AS CHAR) FROM information_schema.PARTITIONS WHERE TABLE_SCHEMA = '{s}' AND PARTITION_NAME IS NOT NULL"))
    End Sub

    <Fact>
    Public Sub RemoveAIScriptsTurnTheKeyIntoAUniqueIndex()
        ' No auto increment and no primary key left; the unique index holds the key and the date.
        Assert.Equal("mautono_UNIQUE:mautono,mdate", Generated("lnklblAIRemove_Font_7", "CREATE TABLE t3_r (mautono INT UNSIGNED AUTO_INCREMENT PRIMARY KEY, mdate DATE, UNIQUE KEY (mdate))",
                                    "t3_r_", "SELECT CONCAT(INDEX_NAME, ':', GROUP_CONCAT(COLUMN_NAME ORDER BY SEQ_IN_INDEX), (SELECT IF(COUNT(*), ' AI', '') FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '{s}' AND EXTRA LIKE '%auto_increment%')) " &
                                    "FROM information_schema.STATISTICS WHERE TABLE_SCHEMA = '{s}' AND INDEX_NAME <> 'mdate' GROUP BY INDEX_NAME"))
    End Sub

    ' The open financial year of the test's company, which the numbering triggers read.
    Private Shared Sub OpenYear(schema As String)
        Dim company As String = schema.Split("_"c)(1)
        Sql("INSERT INTO srv_talderex_6500.talderex_0011_financialyear (fldgroup, fldtype, fldid, flddescription, fldvalue) VALUES ('0011', '" & company & "', '" &
            renriZaVariables.galreniaDictionary("databaseYear") & "', 'OPEN', '" & company & "')")
    End Sub

    ' t3_z has a line number but no transaction column, and gets no trigger.
    <Fact>
    Public Sub SnoScriptNumbersLinesWithinTheirTransaction()
        Assert.Equal("A1,A2,B1", Generated("lnklblSno_Font_7", "CREATE TABLE t3_s (dtno VARCHAR(10), dsno INT NOT NULL DEFAULT 0); CREATE TABLE t3_z (dsno INT NOT NULL DEFAULT 0)", Nothing,
                                    "INSERT INTO `{s}`.t3_s (dtno) VALUES ('A'), ('A'), ('B'); SELECT GROUP_CONCAT(CONCAT(dtno, dsno) ORDER BY dtno, dsno) FROM `{s}`.t3_s", AddressOf OpenYear))
    End Sub

    ' t3_n has a payment type but no number column, and gets no trigger.
    <Fact>
    Public Sub RefnoScriptNumbersReceiptsByPaymentTypeForDocuments()
        Assert.Equal("CAS-00000001,CAS-00000002,CRD-00000001", Generated("lnklblSno_Font_7", "CREATE SCHEMA srv_{c}_doc; CREATE TABLE srv_{c}_doc.t3_m (mcash VARCHAR(10), mino VARCHAR(15)); CREATE TABLE srv_{c}_doc.t3_n (mcash VARCHAR(10))", "srv_{c}_doc_",
                                    "INSERT INTO srv_{c}_doc.t3_m (mcash) VALUES ('Cash'), ('Card'), ('Cash'); SELECT GROUP_CONCAT(mino ORDER BY mino) FROM srv_{c}_doc.t3_m", AddressOf OpenYear, "DC"))
    End Sub

    ' Two transactions of a terminal T8 (its number in mtno) of branch 0101, as the client tool's
    ' Terminal Initialize adds one, numbered within its branch.
    <Fact>
    Public Sub BrTnoScriptNumbersByTheTerminalsBranch()
        Try
            Sql("INSERT INTO srv_talderex_6500.talderex_6500_terminal (fldgroup, fldtype, fldid, flddescription, fldvalue) VALUES ('T8', '0101', 'T8', '01', 'Test Company')")
            Assert.Equal("AA0101-00000001,BB0101-00000002", Generated("lnklblBrTno_Font_7", "CREATE TABLE t3_b (mtno VARCHAR(20), mbrtno VARCHAR(15))", Nothing,
                                        "INSERT INTO `{s}`.t3_b (mtno) VALUES ('AAT801'), ('BBT802'); SELECT GROUP_CONCAT(mbrtno ORDER BY mbrtno) FROM `{s}`.t3_b"))
        Finally
            Sql("DELETE FROM srv_talderex_6500.talderex_6500_terminal WHERE fldgroup = 'T8'")
        End Try
    End Sub

    ' The ledger fields of the account masters (01-04) that the posting triggers read; the shipped
    ' field lists (SC edition) hold no account masters.
    Private Shared Sub LedgerFields(schema As String)
        For Each group As String In {"01", "02", "03", "04"}
            Dim master As String = New renriZaVariables().talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", group, "", "TableMaster")
            For Each field As String In {"fldid", "fldledgertype"}
                renriZaVariables.dlistDBupdate.Add(New talderexRAFiles With {.fldGroup = group, .fldType = field, .fldId = master, .fldDescription = field, .fldValue = field & ",VarChar,255,False"})
            Next
        Next
    End Sub

    <Fact>
    Public Sub VersionScriptPutsThePostingTriggersOnTheVoucherDetails()
        Assert.Equal("acc_40_paymentvoucher_det_ad_post,acc_40_paymentvoucher_det_ai_post,acc_40_paymentvoucher_det_au_post",
                     Generated("lnklblVersion_Font_7", "CREATE SCHEMA srv_{c}_acc; CREATE TABLE srv_{c}_acc.acc_40_paymentvoucher_det (dtno VARCHAR(20), dsno INT, dispsno INT, ddate DATE, " &
                               "dlcode VARCHAR(20), dexpl VARCHAR(100), dino VARCHAR(20), damt DECIMAL(18,3), dpost VARCHAR(10), updated_at TIMESTAMP)", "acc_40_paymentvoucher_det_",
                               "SELECT GROUP_CONCAT(TRIGGER_NAME ORDER BY TRIGGER_NAME) FROM information_schema.TRIGGERS WHERE TRIGGER_SCHEMA = 'srv_{c}_acc'", AddressOf LedgerFields, "AM"))
    End Sub

    ' A table of the test's own (group 77) in the field lists: key fldid, kept in the delete record;
    ' and one (group 78) with no field kept in the delete record, which gets no delete trigger.
    Private Shared Sub SyncFields(schema As String)
        OpenYear(schema)
        renriZaVariables.mlistDBupdate.Add(New talderexRAFiles With {.fldGroup = "77", .fldType = "Table", .fldId = "t3_77_sync", .fldDescription = "fldid,fldvalue", .fldValue = "fldid"})
        renriZaVariables.dlistDBupdate.Add(New talderexRAFiles With {.fldGroup = "77", .fldType = "fldid", .fldId = "t3_77_sync", .fldDescription = "fldid", .fldValue = "fldid,VarChar,25,True"})
        renriZaVariables.dlistDBupdate.Add(New talderexRAFiles With {.fldGroup = "77", .fldType = "fldvalue", .fldId = "t3_77_sync", .fldDescription = "fldsync", .fldValue = "fldvalue,VarChar,25,False"})
        renriZaVariables.mlistDBupdate.Add(New talderexRAFiles With {.fldGroup = "78", .fldType = "Table", .fldId = "t3_78_sync", .fldDescription = "fldid", .fldValue = "fldid"})
        renriZaVariables.dlistDBupdate.Add(New talderexRAFiles With {.fldGroup = "78", .fldType = "fldid", .fldId = "t3_78_sync", .fldDescription = "fldsync", .fldValue = "fldid,VarChar,25,False"})
    End Sub

    <Fact>
    Public Sub SyncTrackingScriptStampsChangesAndRecordsDeletes()
        Dim result As String = Generated("lnklblSynckTracking_Font_7",
            "CREATE TABLE def_0001_sync_tables (flddbname VARCHAR(100), fldtblname VARCHAR(100), update_flag TIMESTAMP NULL); " &
            "CREATE TABLE def_0003_sync_delete (flddbname VARCHAR(100), fldtblname VARCHAR(100), fldid VARCHAR(25), fldwhere VARCHAR(255), update_flag TIMESTAMP NULL, updated_at TIMESTAMP NULL, PRIMARY KEY (flddbname, fldtblname, fldid)); " &
            "CREATE TABLE t3_77_sync (fldid VARCHAR(25) PRIMARY KEY, fldvalue VARCHAR(25), updated_at TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP); " &
            "CREATE TABLE t3_78_sync (fldid VARCHAR(25) PRIMARY KEY, updated_at TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP); " &
            "INSERT INTO def_0001_sync_tables VALUES ('srv_{c}_def', 't3_77_sync', NULL), ('srv_{c}_def', 't3_78_sync', NULL)", "srv_{c}_def_",
            "INSERT INTO `{s}`.t3_77_sync (fldid, fldvalue) VALUES ('k1', 'a'); DELETE FROM `{s}`.t3_77_sync; " &
            "SELECT CONCAT(d.fldtblname, ':', d.fldid, ':', d.fldwhere, ':', t.update_flag IS NOT NULL) FROM `{s}`.def_0003_sync_delete d, `{s}`.def_0001_sync_tables t WHERE t.fldtblname = d.fldtblname", AddressOf SyncFields)
        Assert.Equal("t3_77_sync:k1:fldid= k1:1", result)
    End Sub

    ' A schema ticked in the schema grid of the dump/workbench lists (all its tables marked).
    Private Shared Sub TickSchema(console As Form, schema As String)
        Dim schemas = Find(Of DataGridView)(console, "dgvSchema")
        Dim row = schemas.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("tblschema").Value) = schema)
        ClickCell(row.Cells("chkBoxS"))
    End Sub

    ' Backup and Restore against the server that the settings name, here one on another port
    ' (a server of its own on 3410): two tables of a schema ticked, dumped into encrypted files
    ' with the year marked SYNC meanwhile, then dropped and restored from those files.
    <Fact>
    Public Sub BackUpWritesEncryptedFilesAndRestoreBringsTheRowsBack()
        Dim folder As String = NewFolder()
        Dim backups As String() = Nothing, rows As String = Nothing, lines As String = Nothing
        Dim messages = DbUpdateSchemaTests.WithConsole(
            Sub(console)
                DbUpdateSchemaTests.OnScratchServer(
                    Sub()
                        ' The year that choosing company 01 leaves, closed before the run.
                        renriZaVariables.galreniaDictionary("databaseYear") = "talderex_curr"
                        DbUpdateSchemaTests.Query("CREATE SCHEMA srv_01_tbk; CREATE TABLE srv_01_tbk.t3_bk1 (fldid VARCHAR(10) PRIMARY KEY, fldvalue VARCHAR(40)); CREATE TABLE srv_01_tbk.t3_bk2 LIKE srv_01_tbk.t3_bk1; " &
                                                  "INSERT INTO srv_01_tbk.t3_bk1 VALUES ('a', 'first row'); INSERT INTO srv_01_tbk.t3_bk2 VALUES ('b', 'second row'); " &
                                                  "UPDATE srv_talderex_6500.talderex_0011_financialyear SET flddescription = 'CLOSED'")
                        Click(console, "lnklblDump_Font_7")
                        ' The schema ticked in the schema grid marks all its tables for the backup.
                        TickSchema(console, "srv_01_tbk")
                        Find(Of Button)(console, "btnSelectTo_Highlight").PerformClick()
                        Find(Of Button)(console, "btnBackUp_Highlight").PerformClick()
                        lines = Find(Of Label)(console, "lblMessage_SubHead").Text & DbUpdateSchemaTests.Query("SELECT flddescription FROM srv_talderex_6500.talderex_0011_financialyear")
                        DbUpdateSchemaTests.Query("DROP TABLE srv_01_tbk.t3_bk1, srv_01_tbk.t3_bk2")
                        ' The backup's files of the two tables where the restore picks them up (the chosen folder).
                        backups = Directory.GetFiles(folder, "*.@#$", SearchOption.AllDirectories).Where(Function(f) f.Contains("srv_01_tbk.")).Select(
                            Function(f)
                                File.Move(f, Path.Combine(folder, Path.GetFileName(f)))
                                Return File.ReadAllText(Path.Combine(folder, Path.GetFileName(f)))
                            End Function).ToArray
                        Click(console, "lnklblRestore_Font_7")
                        Find(Of Button)(console, "btnSelectTo_Highlight").PerformClick()
                        For Each file As DataGridViewRow In Find(Of DataGridView)(console, "dgvTable").Rows
                            file.Cells("chkBoxT").Value = True
                        Next
                        Find(Of Button)(console, "btnBackUp_Highlight").PerformClick()
                        rows = DbUpdateSchemaTests.Query("SELECT CONCAT((SELECT fldvalue FROM srv_01_tbk.t3_bk1), ',', (SELECT fldvalue FROM srv_01_tbk.t3_bk2))")
                    End Sub)
            End Sub, "SC", folder, folder)
        Assert.Empty(messages)
        Assert.Equal("Completed!OPEN", lines)
        Assert.Equal(2, backups.Length)
        Assert.All(backups, Sub(backup)
                                Assert.DoesNotContain(" row", backup)
                                Assert.DoesNotContain("CREATE TABLE", backup)
                            End Sub)
        Assert.Equal("first row,second row", rows)
    End Sub

    ' Client DB Files: a schema's box ticked by mouse (its three tables listed ticked), then one
    ' table unticked at once: the boxes show so, and only the tables left ticked are backed up.
    <Fact>
    Public Sub OnlyTheTablesLeftTickedAreBackedUp()
        Dim folder As String = NewFolder()
        Dim shown As String = Nothing, dumped As String = Nothing
        Dim messages = WithCompany("CREATE TABLE t3_u1 (id INT); CREATE TABLE t3_u2 (id INT); CREATE TABLE t3_u3 (id INT)",
            Sub(console, schema)
                OpenYear(schema)
                Click(console, "lnklblDump_Font_7")
                TickSchema(console, schema)
                Dim grid = Find(Of DataGridView)(console, "dgvTable")
                Dim box = Function(name As String) grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("tblname").Value) = name).Cells("chkBoxT")
                ClickCell(box("t3_u1"))
                shown = String.Join(",", {"t3_u1", "t3_u2", "t3_u3"}.Select(Function(name) name & ":" & box(name).FormattedValue.ToString))
                Find(Of Button)(console, "btnSelectTo_Highlight").PerformClick()
                Find(Of Button)(console, "btnBackUp_Highlight").PerformClick()
                dumped = String.Join(",", Directory.GetFiles(folder, "*.@#$", SearchOption.AllDirectories).Select(Function(f) Path.GetFileName(f)).Where(Function(f) f.StartsWith(schema)).Select(Function(f) f.Replace(schema, "{s}")).OrderBy(Function(f) f))
            End Sub, Nothing, folder)
        Assert.Empty(messages)
        Assert.Equal("t3_u1:False,t3_u2:True,t3_u3:True", shown)
        Assert.Equal("{s}.t3_u2.@#$,{s}.t3_u3.@#$", dumped)
    End Sub

    ' The workbench: a lookup type or action chosen, then Go or Generate.
    Private Shared Sub Choose(console As Form, combo As String, item As String)
        Find(Of ComboBox)(console, combo).SelectedItem = item
    End Sub

    Private Shared Function Go(console As Form, Optional query As String = Nothing) As String
        If query IsNot Nothing Then Find(Of RichTextBox)(console, "rtbQuery").Text = query
        ' Back on the operations page (a result shows the data page).
        Find(Of TabControl)(console, "tcBottom").SelectedIndex = 0
        Find(Of Button)(console, "btnGo").PerformClick()
        ' The first column of a result is the row number.
        Dim data = Find(Of DataGridView)(console, "dgvData")
        Return If(data.DataSource Is Nothing, Find(Of Label)(console, "lblMessage_SubHead").Text, String.Join(",", CType(data.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r(1).ToString)))
    End Function

    <Fact>
    Public Sub WorkbenchLooksUpRunsQueriesAndWritesTableScripts()
        Dim results As New List(Of String)
        Dim messages = WithCompany("CREATE TABLE t3_w (fldid VARCHAR(10) PRIMARY KEY, fldvalue VARCHAR(20)); CREATE TRIGGER t3_w_bi BEFORE INSERT ON t3_w FOR EACH ROW SET NEW.fldvalue = UPPER(NEW.fldvalue)",
            Sub(console, schema)
                Click(console, "lnklblWB_Font_7")
                Find(Of TextBox)(console, "txtSchema").Text = schema
                Find(Of TextBox)(console, "txtTable").Text = "t3_w"
                Choose(console, "cmbType", "STR") : results.Add(Go(console))
                Choose(console, "cmbType", "IND") : results.Add(Go(console))
                Choose(console, "cmbType", "TRG") : results.Add(Go(console))
                Choose(console, "cmbType", "PRT") : results.Add(Go(console))
                Choose(console, "cmbType", "QRY")
                Choose(console, "cmbAction", "INSERT") : results.Add(Find(Of RichTextBox)(console, "rtbQuery").Text)
                results.Add(Go(console, "INSERT INTO " & schema & ".t3_w VALUES ('k1', 'abc')"))
                results.Add(Go(console, "SELECT fldvalue FROM " & schema & ".t3_w"))
                ' TRUNCATE of the tables ticked in the schema grid, written into the query box, then run.
                TickSchema(console, schema)
                Find(Of TabControl)(console, "tcBottom").SelectedIndex = 0
                Choose(console, "cmbAction", "TRUNCATE")
                Find(Of Button)(console, "btnGenerate").PerformClick()
                results.Add(Find(Of RichTextBox)(console, "rtbQuery").Text.Trim)
                Go(console)
                results.Add(CStr(Sql("SELECT COUNT(*) FROM " & schema & ".t3_w")))
                Find(Of Button)(console, "btnClear").PerformClick()
                results.Add(Find(Of RichTextBox)(console, "rtbQuery").Text & Find(Of TextBox)(console, "txtSchema").Text)
                results = results.Select(Function(r) r.Replace(schema, "{s}")).ToList
            End Sub, Nothing)
        Assert.Empty(messages)
        Assert.Equal({"fldid,fldvalue", "PRIMARY", "t3_w_bi", "", "INSERT INTO {s}.t3_w VALUES ()", "Executed!", "ABC",
                      "TRUNCATE `{s}`.`t3_w`;", "0", ""}, results.ToArray)
    End Sub

    Private Shared Function Generate(console As Form, action As String) As String
        Find(Of TabControl)(console, "tcBottom").SelectedIndex = 0
        Choose(console, "cmbAction", action)
        Find(Of Button)(console, "btnGenerate").PerformClick()
        Return Find(Of RichTextBox)(console, "rtbQuery").Text
    End Function

    ' The data operations on the shipped company 01, on a server of its own (the scripts empty
    ' and refill the masters, whose rows the shipped autono triggers number): default masters,
    ' then the barcodes of the default product's two units, the masters' balances (two stores'
    ' among them) zeroed with their rows kept, and the control accounts moved to the shipped branch.
    <Fact>
    Public Sub WorkbenchDataOperationsWriteScriptsThatRun()
        Dim folder As String = NewFolder()
        Dim results As New List(Of String)
        Dim messages = DbUpdateSchemaTests.WithConsole(
            Sub(console)
                DbUpdateSchemaTests.OnScratchServer(
                    Sub()
                        Click(console, "lnklblWB_Font_7")
                        Choose(console, "cmbType", "QRY")
                        Generate(console, "DEFAULTMASTERS") : results.Add(Go(console))
                        results.Add(DbUpdateSchemaTests.Query("SELECT CONCAT(COUNT(*), ':', MAX(flddebtorname)) FROM srv_01_mst.mst_01_customer") & "/" &
                                    DbUpdateSchemaTests.Query("SELECT COUNT(*) FROM srv_01_mst.mst_04_accounts"))
                        ' A second unit of the default product (a box of 12), as a user adds one.
                        DbUpdateSchemaTests.Query("INSERT INTO srv_01_prd.prd_05_product_unit (fldunitproductid, fldunitdsno, fldunitproductunit, fldunitrelation) VALUES ('0550-000001', 2, 'BOX', 12)")
                        Generate(console, "GENERATEBARCODE") : Go(console)
                        results.Add(DbUpdateSchemaTests.Query("SELECT GROUP_CONCAT(CONCAT(mautono, ':', fldbarcode) ORDER BY mautono) FROM srv_01_prd.prd_05_product_barcode"))
                        ' Two stores' balances of the product, as postings leave them.
                        DbUpdateSchemaTests.Query("INSERT INTO srv_01_prd.prd_08_stores_balance (fldstorid, fldprodid, pcurrent, fldclbal) VALUES ('0850-000001', '0550-000001', 5, 5), ('0850-000002', '0550-000001', 7, 7)")
                        results.Add(Generate(console, "INITIALIZEMASTERS").Contains("UPDATE prd_08_stores_balance SET").ToString & Go(console))
                        results.Add(DbUpdateSchemaTests.Query("SELECT GROUP_CONCAT(CONCAT(fldstorid, ':', fldprodid, ':', pcurrent + fldclbal) ORDER BY fldstorid) FROM srv_01_prd.prd_08_stores_balance"))
                        Generate(console, "BRANCHCONTROLACCOUNTS") : Go(console)
                        results.Add(DbUpdateSchemaTests.Query("SELECT GROUP_CONCAT(DISTINCT fldid ORDER BY fldid) FROM srv_01_def.def_0000_defaults WHERE fldgroup = '0014'"))
                        ' The TX edition's default masters hold two more employees; its own tables (txt),
                        ' which the shipped database of this edition (SC) doesn't hold, come after them.
                        Dim edition As String = renriZaVariables.galreniaDictionary("versionName")
                        renriZaVariables.galreniaDictionary("versionName") = "TX"
                        Try
                            Generate(console, "DEFAULTMASTERS") : results.Add(Go(console))
                        Finally
                            renriZaVariables.galreniaDictionary("versionName") = edition
                        End Try
                        results.Add(DbUpdateSchemaTests.Query("SELECT GROUP_CONCAT(fldemployeename ORDER BY fldemployeeid) FROM srv_01_mst.mst_03_employees"))
                    End Sub)
            End Sub, "SC", folder, folder)
        Assert.Contains("Table 'srv_01_txt.txt_11_size' doesn't exist", Assert.Single(messages))
        Assert.Equal({"Executed!", "1:General Customer/24", "1:1550000000016,2:2550000000015", "TrueExecuted!", "0850-000001:0550-000001:0.00,0850-000002:0550-000001:0.00", ",0101",
                      "Executed!", "General Employee,Cutting Master,Tailor"}, results.ToArray)
    End Sub

    ' Sync Tracking (SC: def and the journal) on the shipped company 01, on a server of its own:
    ' the tables listed by Create Sync Default Tables, the scripts run, then a change to two def
    ' tables stamps their rows of the list, and an aging row's delete is recorded (and stamped).
    <Fact>
    Public Sub SyncTrackingScriptsRunOnTheShippedTables()
        Dim folder As String = NewFolder()
        Dim stamped As String = Nothing, deleted As String = Nothing
        Dim messages = DbUpdateSchemaTests.WithConsole(
            Sub(console)
                DbUpdateSchemaTests.OnScratchServer(
                    Sub()
                        ' The year that choosing company 01 (menu 0010, Current Year) leaves, which the delete triggers read.
                        renriZaVariables.galreniaDictionary("databaseYear") = "talderex_curr"
                        Click(console, "lnklblSyncDefTbl_Font_7")
                        Click(console, "lnklblSynckTracking_Font_7")
                        RunScripts(console, "srv_01_")
                        DbUpdateSchemaTests.Query("UPDATE srv_01_def.def_0001_sync_tables SET update_flag = '2001-01-01'; " &
                                                  "INSERT INTO srv_01_def.def_0018_partition (fldgroup, fldtype, fldid, flddescription, fldvalue) VALUES ('0018', '01', 'ptest', 'Partition', 'TEST'); " &
                                                  "UPDATE srv_01_def.def_0000_defaults SET fldvalue = 'tracked' WHERE fldgroup = '0012' LIMIT 1; " &
                                                  "INSERT INTO srv_01_mjl.mjl_01_debtoraging (atno, atsno, ajno, ajsno) VALUES ('T1', 1, 'J1', 2); DELETE FROM srv_01_mjl.mjl_01_debtoraging")
                        stamped = DbUpdateSchemaTests.Query("SELECT GROUP_CONCAT(fldtblname ORDER BY fldtblname) FROM srv_01_def.def_0001_sync_tables WHERE update_flag > '2001-01-01'")
                        deleted = DbUpdateSchemaTests.Query("SELECT CONCAT(fldtblname, ':', fldid, ':', fldwhere) FROM srv_01_def.def_0003_sync_delete")
                    End Sub)
            End Sub, "SC", folder, folder)
        Assert.Empty(messages)
        Assert.Equal("def_0000_defaults,def_0003_sync_delete,def_0018_partition", stamped)
        Assert.Equal("mjl_01_debtoraging:T1:atno= T1, atsno= 1, ajno= J1, ajsno= 2", deleted)
    End Sub

    ' The builders for an edition whose list holds both mst and prd (XX), on the shipped tables on a
    ' server of its own after the console's Remove AI scripts: Create Sync Default Tables and
    ' Create Single Database, each run twice, take every table of the edition's databases once.
    <Fact>
    Public Sub BuildersTakeEveryTableOfTheEditionOnce()
        Dim folder As String = NewFolder()
        Dim results As New List(Of String)
        Dim messages = DbUpdateSchemaTests.WithConsole(
            Sub(console)
                DbUpdateSchemaTests.OnScratchServer(
                    Sub()
                        ' The Remove AI scripts of the main window's edition, then Refresh, which
                        ' resolves the edition from the activation as each job that checks it does.
                        Click(console, "lnklblAIRemove_Font_7")
                        RunScripts(console, "")
                        Click(console, "lnklblRefresh_Font_7")
                        ' Create Single Database asks for the name first.
                        Click(console, "lnklblCreateSingleDb_Font_7")
                        Find(Of TextBox)(console, "tbSingleDBName").Text = "t3_single"
                        For run As Integer = 1 To 2
                            Click(console, "lnklblSyncDefTbl_Font_7")
                            Click(console, "lnklblCreateSingleDb_Font_7")
                            ' The edition's tables that each builder left out.
                            results.Add(DbUpdateSchemaTests.Query("SELECT GROUP_CONCAT(TABLE_NAME ORDER BY TABLE_NAME) FROM information_schema.TABLES WHERE TABLE_SCHEMA LIKE 'srv\_01\_%' AND " &
                                                                  "TABLE_NAME NOT IN (SELECT fldtblname FROM srv_01_def.def_0001_sync_tables)") & "|" &
                                        DbUpdateSchemaTests.Query("SELECT GROUP_CONCAT(TABLE_NAME ORDER BY TABLE_NAME) FROM information_schema.TABLES WHERE TABLE_SCHEMA LIKE 'srv\_01\_%' AND " &
                                                                  "TABLE_NAME NOT IN (SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = 't3_single')"))
                        Next
                    End Sub)
            End Sub, "XX", folder, folder)
        Assert.Empty(messages)
        ' The sync list leaves out its own two tables, the balances and the held POS lines; the single database the held POS lines.
        Dim leftOut As String = "def_0001_sync_tables,def_0002_sync_defaults,mst_01_customer_balance,mst_02_supplier_balance,mst_03_employees_balance," &
                                "mst_04_accounts_balance,prd_05_product_balance,prd_08_stores_balance,trd_24h_posinvoicehold_det|trd_24h_posinvoicehold_det"
        Assert.Equal({leftOut, leftOut}, results.ToArray)
    End Sub

    ' The sync prepared through the console on the shipped tables, on a server of its own (SC: the
    ' def tables): Remove AI and its scripts, Create Single Database, Create Sync Databases, Create
    ' Sync Default Tables and the Sync Tracking scripts. The first Synchronise, with the shipped
    ' sync dates: of three partition rows that both sides hold, two are deleted on the client and
    ' are deleted on the server; two partition rows made and two shipped defaults edited on the
    ' client reach the server, and no row is written twice on either side.
    <Fact>
    Public Sub SynchroniseDeletesOnTheServerTheRowsDeletedOnTheClient()
        Dim folder As String = NewFolder()
        Dim left As String = Nothing, log As String = Nothing
        Dim messages = DbUpdateSchemaTests.WithConsole(
            Sub(console)
                DbUpdateSchemaTests.OnScratchServer(
                    Sub()
                        DbUpdateSchemaTests.Query("INSERT INTO srv_01_def.def_0018_partition (fldgroup, fldtype, fldid, fldvalue, updated_at) VALUES ('0018', 't3', 'p1', 'P1', '2023-06-01'), ('0018', 't3', 'p2', 'P2', '2023-06-01'), ('0018', 't3', 'p3', 'P3', '2023-06-01');" &
                                                  "INSERT INTO web_01_def.def_0018_partition (fldgroup, fldtype, fldid, fldvalue, updated_at) SELECT fldgroup, fldtype, fldid, fldvalue, updated_at FROM srv_01_def.def_0018_partition WHERE fldtype = 't3'")
                        ' The year that choosing company 01 (menu 0010, Current Year) leaves, which the delete triggers read.
                        renriZaVariables.galreniaDictionary("financialYear") = "Current Year"
                        renriZaVariables.galreniaDictionary("databaseYear") = "talderex_curr"
                        Click(console, "lnklblAIRemove_Font_7")
                        RunScripts(console, "")
                        Click(console, "lnklblCreateSingleDb_Font_7")
                        Find(Of TextBox)(console, "tbSingleDBName").Text = "t3_single"
                        Click(console, "lnklblCreateSingleDb_Font_7")
                        Click(console, "lnkLblCreateSyncDbs_Font_7")
                        Click(console, "lnklblSyncDefTbl_Font_7")
                        Click(console, "lnklblSynckTracking_Font_7")
                        RunScripts(console, "srv_01_")
                        DbUpdateSchemaTests.Query("DELETE FROM srv_01_def.def_0018_partition WHERE fldid IN ('p1', 'p2'); " &
                                                  "INSERT INTO srv_01_def.def_0018_partition (fldgroup, fldtype, fldid, fldvalue) VALUES ('0018', 't3', 'n1', 'N1'), ('0018', 't3', 'n2', 'N2'); " &
                                                  "UPDATE srv_01_def.def_0000_defaults SET fldvalue = 'Edited' WHERE fldgroup = '0012' AND flddescription IN ('Address 1', 'Address 2')")
                        Dim tool As Form = ClickMenu(renriZaVariables.mdiParentForm, "9621")
                        Find(Of TextBox)(tool, "txtConfirm").Text = "FORCESYNC"
                        ClickLink(Find(Of LinkLabel)(tool, "linklblSyncData"))
                        log = Find(Of RichTextBox)(tool, "rtbLog").Text
                        tool.Close()
                        left = DbUpdateSchemaTests.Query("SELECT CONCAT_WS('|', (SELECT GROUP_CONCAT(fldid ORDER BY fldid) FROM web_01_def.def_0018_partition WHERE fldtype = 't3'), " &
                                                         "(SELECT GROUP_CONCAT(flddescription ORDER BY flddescription) FROM web_01_def.def_0000_defaults WHERE fldvalue = 'Edited'), " &
                                                         "(SELECT COUNT(*) FROM srv_01_def.def_0000_defaults), (SELECT COUNT(*) FROM web_01_def.def_0000_defaults), " &
                                                         "(SELECT COUNT(*) FROM srv_01_def.def_0018_partition), (SELECT COUNT(*) FROM web_01_def.def_0018_partition))")
                    End Sub)
            End Sub, "SC", folder, folder, folder, folder)
        Assert.Empty(messages)
        Assert.Contains("Sync Completed", log)
        Assert.Equal("n1,n2,p3|Address 1,Address 2|130|130|4|4", left)
    End Sub

    ' Every edition's tables (XX) on the shipped company 01, on a server of its own, the edition
    ' resolved by Refresh: Remove AI's scripts, then the Sync Tracking scripts, run from the folder.
    ' The masters get their name's full-text index, every table its tracking triggers, and a
    ' customer's and a sales invoice's deletes are recorded by their keys.
    <Fact>
    Public Sub SyncTrackingAndRemoveAIScriptsLoadForEveryTableOfTheEdition()
        Dim folder As String = NewFolder()
        Dim results As New List(Of String)
        Dim messages = DbUpdateSchemaTests.WithConsole(
            Sub(console)
                DbUpdateSchemaTests.OnScratchServer(
                    Sub()
                        renriZaVariables.galreniaDictionary("databaseYear") = "talderex_curr"
                        Click(console, "lnklblRefresh_Font_7")
                        Click(console, "lnklblAIRemove_Font_7")
                        RunScripts(console, "")
                        Click(console, "lnklblSynckTracking_Font_7")
                        RunScripts(console, "srv_01_")
                        DbUpdateSchemaTests.Query("INSERT INTO srv_01_mst.mst_01_customer (flddebtorid) VALUES ('C9'); DELETE FROM srv_01_mst.mst_01_customer WHERE flddebtorid = 'C9'; " &
                                                  "INSERT INTO srv_01_trd.trd_20_salesinvoice_mst (mtno, mdate) VALUES ('T9', '2024-01-01'); DELETE FROM srv_01_trd.trd_20_salesinvoice_mst WHERE mtno = 'T9'")
                        results.Add(DbUpdateSchemaTests.Query("SELECT GROUP_CONCAT(TABLE_NAME ORDER BY TABLE_NAME) FROM information_schema.STATISTICS WHERE TABLE_SCHEMA LIKE 'srv\_01\_%' AND INDEX_NAME = 'ind_name' AND INDEX_TYPE = 'FULLTEXT'"))
                        results.Add(DbUpdateSchemaTests.Query("SELECT GROUP_CONCAT(TABLE_NAME ORDER BY TABLE_NAME) FROM information_schema.TABLES t WHERE TABLE_SCHEMA LIKE 'srv\_01\_%' AND TABLE_SCHEMA <> 'srv_01_mjl' AND " &
                                                              "(SELECT COUNT(*) FROM information_schema.TRIGGERS WHERE EVENT_OBJECT_SCHEMA = t.TABLE_SCHEMA AND EVENT_OBJECT_TABLE = t.TABLE_NAME AND TRIGGER_NAME LIKE '%SYNC_TRACKING%') < 3"))
                        results.Add(DbUpdateSchemaTests.Query("SELECT GROUP_CONCAT(CONCAT(fldtblname, ':', fldid, ':', fldwhere) ORDER BY fldtblname SEPARATOR '|') FROM srv_01_def.def_0003_sync_delete"))
                    End Sub)
            End Sub, "XX", folder, folder, folder, folder)
        ' The one box: cnt_36_ticket_mst's mautono_UNIQUE, which Update I already names on (mino, mdate).
        Assert.Equal({"InfoPlus: Duplicate key name 'mautono_UNIQUE'"}, messages.Select(Function(m) m.Trim).ToArray)
        ' The ten masters (and the airways, shipped so) have the full-text name index.
        Assert.Equal("cnt_a9_airways,mst_01_customer,mst_02_supplier,mst_03_employees,mst_04_accounts,mst_06_group,mst_10_location," &
                     "prd_05_product,prd_07_productgroup,prd_08_stores,prd_09_productbrand", results(0))
        ' Only the tables that the script leaves out lack a trigger (the delete list has no delete trigger).
        Assert.Equal("def_0001_sync_tables,def_0002_sync_defaults,def_0003_sync_delete,mst_01_customer_balance,mst_02_supplier_balance,mst_03_employees_balance," &
                     "mst_04_accounts_balance,prd_05_product_balance,prd_08_stores_balance,trd_24h_posinvoicehold_det", results(1))
        Assert.Equal("mst_01_customer:C9:flddebtorid= C9|trd_20_salesinvoice_mst:T9:mtno= T9, mdate= 2024-01-01", results(2))
    End Sub

    ' New Company asks the control panel (stand-in) for the product's activation record; a product
    ' with none gets no script. (The script it writes otherwise empties the shared talderex
    ' tables, so no test runs it.)
    <Fact>
    Public Sub NewCompanyWritesNoScriptWithoutAnActivationRecord()
        Dim text As String = Nothing
        Dim messages = WithCompany("SELECT 1", Sub(console, schema)
                                                   Dim own As String = renriZaVariables.galreniaDictionary("productId")
                                                   renriZaVariables.galreniaDictionary("productId") = schema
                                                   Try
                                                       Click(console, "lnklblWB_Font_7")
                                                       Choose(console, "cmbType", "QRY")
                                                       text = Generate(console, "NEWCOMPANY") & "|" & Find(Of Label)(console, "lblMessage_SubHead").Text
                                                   Finally
                                                       renriZaVariables.galreniaDictionary("productId") = own
                                                   End Try
                                               End Sub, Nothing)
        Assert.Empty(messages)
        Assert.Equal("NEWCOMPANY|No Active Records!", text)
    End Sub

End Class
