Imports MySql.Data.MySqlClient

''' <summary>
''' The database compare tool (valmeLix.talderexDBCompare, menu key 9622) from the main window,
''' against two databases that the tests make on MariaDB.
''' </summary>
Public Class DbCompareTests
    Implements IDisposable

    Private Shared Function Scalar(text As String) As Object
        ' Each call opens its own connection, so a session variable such as @flag lives only
        ' within one call's text. AllowUserVariables lets the text use @ variables that are not
        ' command parameters.
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex;AllowUserVariables=True"), cmd As New MySqlCommand(text, cn)
            cn.Open()
            ' ExecuteScalar returns the first column of the first row of the first result set, or
            ' Nothing when there is none.
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ' Two databases with three logged tables (named in def_0044_log_tables): the shipped
    ' mst_01_customer, a test table of which the current one has a column the client lacks
    ' (fldextra) and one of another type (fldname), and one of another module (clc).
    Private Shared Sub MakeDatabases()
        ' Both databases are dropped first, so a run that was interrupted earlier does not make
        ' CREATE fail. The test table differs in two ways: fldname is varchar(40) against
        ' varchar(20), and fldextra exists only in the current database. The customer and clc
        ' tables are identical in both. REPLACE rather than INSERT lets a rerun overwrite rows
        ' with the same key instead of failing.
        Scalar("DROP DATABASE IF EXISTS cmp_current_9915; DROP DATABASE IF EXISTS cmp_client_9915; CREATE DATABASE cmp_current_9915; CREATE DATABASE cmp_client_9915;" &
               "CREATE TABLE cmp_current_9915.mst_9915_cmptest (fldid varchar(10) NOT NULL, fldname varchar(40), fldextra varchar(5), PRIMARY KEY (fldid));" &
               "CREATE TABLE cmp_client_9915.mst_9915_cmptest (fldid varchar(10) NOT NULL, fldname varchar(20), PRIMARY KEY (fldid));" &
               "CREATE TABLE cmp_current_9915.mst_01_customer LIKE srv_01_mst.mst_01_customer; CREATE TABLE cmp_client_9915.mst_01_customer LIKE srv_01_mst.mst_01_customer;" &
               "CREATE TABLE cmp_current_9915.clc_9915_cmptest (fldid varchar(10) NOT NULL, PRIMARY KEY (fldid)); CREATE TABLE cmp_client_9915.clc_9915_cmptest LIKE cmp_current_9915.clc_9915_cmptest;" &
               "REPLACE INTO srv_01_def.def_0044_log_tables (mautono, flddbname, fldtblname) VALUES (99151, 'mst', 'mst_9915_cmptest'), (99152, 'mst', 'mst_01_customer'), (99153, 'clc', 'clc_9915_cmptest');")
    End Sub

    ' After each test: the databases and log-list rows that MakeDatabases adds.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The test class implements IDisposable, so the test framework calls this after each test
        ' on that test's instance.
        Scalar("DELETE FROM srv_01_def.def_0044_log_tables WHERE fldtblname IN ('mst_9915_cmptest', 'mst_01_customer', 'clc_9915_cmptest'); DROP DATABASE IF EXISTS cmp_current_9915; DROP DATABASE IF EXISTS cmp_client_9915")
    End Sub

    ' Opens the tool, compares the two databases and runs the work on the open form.
    Private Shared Function Compared(work As Action(Of Form), ParamArray answers() As String) As List(Of String)
        Return RunUi(Sub()
                         Dim window As talderexMdiParent = MainWindow.Open()
                         Dim compare As Form = ClickMenu(window, "9622")
                         ' The two database names are typed before the compare link is clicked,
                         ' because the compare reads them from these boxes.
                         Find(Of TextBox)(compare, "txtDBCurrent").Text = "cmp_current_9915"
                         Find(Of TextBox)(compare, "txtDBClient").Text = "cmp_client_9915"
                         ClickLink(Find(Of LinkLabel)(compare, "lnklblCompare_Font_7"))
                         work(compare)
                         compare.Close()
                         window.Dispose()
                     End Sub, answers)
    End Function

    ' A double-click on the grid's current cell, as the mouse gives it.
    Private Shared Sub DoubleClickCurrent(grid As DataGridView)
        ' Calls the grid's protected OnCellDoubleClick by reflection, which raises its
        ' CellDoubleClick handlers. The column is always 0; the row is the current cell's row.
        GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New DataGridViewCellEventArgs(0, grid.CurrentCell.RowIndex)})
    End Sub

    <Fact>
    Public Sub CompareMarksMissingAndChangedColumns()
        MakeDatabases()
        Dim marks As New List(Of String)
        Dim messages = Compared(Sub(compare)
                                    For Each row As DataGridViewRow In Find(Of DataGridView)(compare, "dgvCompare").Rows
                                        ' Only rows of the test table count; the grid's new-row
                                        ' placeholder is skipped.
                                        If row.IsNewRow OrElse row.Cells("table_name").Value <> "mst_9915_cmptest" Then Continue For
                                        ' Each mark reads schema.column=status|value, for example
                                        ' srv_01_mst.fldid=MATCHING|fldid.
                                        marks.Add(row.Cells("table_schema").Value & "." & row.Cells("column_name").Value & "=" & row.Cells("column_status").Value & "|" & row.Cells("column_value").Value)
                                    Next
                                End Sub)
        Assert.Empty(messages)
        ' A missing column carries an empty value. A changed type shows the current type, then
        ' <=>, then the client type.
        Assert.Equal({"srv_01_mst.fldextra=MISSING|", "srv_01_mst.fldid=MATCHING|fldid", "srv_01_mst.fldname=VARIANT:varchar(40)<=>varchar(20)|fldname"}, marks)
    End Sub

    <Fact>
    Public Sub EditedValueIsSavedAndSchemaDoubleClickFilters()
        MakeDatabases()
        Dim tables As New List(Of String)
        Dim messages = Compared(Sub(compare)
                                    Dim grid = Find(Of DataGridView)(compare, "dgvCompare")
                                    ' Edits the value cell of the fldextra row directly in the
                                    ' compare grid, before saving.
                                    grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("column_name").Value = "fldextra").Cells("column_value").Value = "n/a"
                                    ClickLink(Find(Of LinkLabel)(compare, "lnklblSave_Font_7"))
                                    Dim schemas = Find(Of DataGridView)(compare, "dgvSchema")
                                    ' Selects the srv_01_mst row of the schema grid. The
                                    ' double-click then fills dgvTable with that schema's tables
                                    ' only.
                                    schemas.CurrentCell = schemas.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(0).Value = "srv_01_mst").Cells(0)
                                    DoubleClickCurrent(schemas)
                                    Dim tableGrid = Find(Of DataGridView)(compare, "dgvTable")
                                    For Each row As DataGridViewRow In tableGrid.Rows
                                        If Not row.IsNewRow Then tables.Add(row.Cells("table_name").Value)
                                    Next
                                    ' A value edited in the column grid of a double-clicked table is saved too.
                                    tableGrid.CurrentCell = tableGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("table_name").Value = "mst_9915_cmptest").Cells("table_name")
                                    DoubleClickCurrent(tableGrid)
                                    ' Double-clicking the table filled dgvColumn with its columns.
                                    ' The edit there must reach the same save.
                                    Find(Of DataGridView)(compare, "dgvColumn").Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("column_name").Value = "fldname").Cells("column_value").Value = "fldid"
                                    ClickLink(Find(Of LinkLabel)(compare, "lnklblSave_Font_7"))
                                End Sub)
        Assert.Empty(messages)
        ' Saved values land in srv_tmp.tmp_9903_compare, keyed by table and column name.
        Assert.Equal("n/a", Scalar("SELECT column_value FROM srv_tmp.tmp_9903_compare WHERE table_name = 'mst_9915_cmptest' AND column_name = 'fldextra'"))
        Assert.Equal("fldid", Scalar("SELECT column_value FROM srv_tmp.tmp_9903_compare WHERE table_name = 'mst_9915_cmptest' AND column_name = 'fldname'"))
        ' Only the two mst tables are listed; the clc table belongs to another schema and is
        ' filtered out.
        Assert.Equal({"mst_01_customer", "mst_9915_cmptest"}, tables)
    End Sub

    <Fact>
    Public Sub GeneratedScriptRestoresALoggedRow()
        MakeDatabases()
        ' The folder is cleared first, so scripts left by an earlier run cannot make the
        ' File.Exists checks pass.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "dbcompare_9915")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        ' A shipped table (mst_01_customer, whose key column the shipped settings list) with its log
        ' table: the table's columns and the log's own.
        Scalar("DELETE FROM srv_01_mst.mst_01_customer WHERE flddebtorid = 'C9915';" &
               "DROP TABLE IF EXISTS srv_01_log.mst_01_customer; CREATE TABLE srv_01_log.mst_01_customer SELECT * FROM srv_01_mst.mst_01_customer WHERE FALSE;" &
               "ALTER TABLE srv_01_log.mst_01_customer ADD cud_autono int(11) UNSIGNED NOT NULL AUTO_INCREMENT PRIMARY KEY, ADD cud_status varchar(20) NOT NULL DEFAULT '', ADD cud_updated timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP;" &
               "INSERT INTO srv_01_log.mst_01_customer (mautono, flddebtorid, flddebtorname, cud_status) VALUES (9915, 'C9915', 'restored', 'INSERT');")
        ' The Generate link's own steps (its closing log line runs Application.DoEvents, which under
        ' Mono loops in this form's layout): each schema double-clicked, then its scripts.
        Dim messages = Compared(Sub(compare)
                                    Dim schemas = Find(Of DataGridView)(compare, "dgvSchema")
                                    For Each schema As DataGridViewRow In schemas.Rows
                                        schemas.CurrentCell = schema.Cells(0)
                                        DoubleClickCurrent(schemas)
                                        ' CallByName calls procedureImportData late-bound, with
                                        ' the schema name and the output folder, right after that
                                        ' schema is selected.
                                        CallByName(compare, "procedureImportData", CallType.Method, schema.Cells(0).Value, folder)
                                    Next
                                End Sub)
        Assert.Empty(messages)
        ' Each schema keeps its own drop script.
        Assert.True(File.Exists(Path.Combine(folder, "srv_01_clc_drop_log_triggers.sql")))
        ' A second schema's script sits beside the first, so one schema's script does not replace
        ' the other's.
        Assert.True(File.Exists(Path.Combine(folder, "srv_01_mst_drop_log_triggers.sql")))
        Dim script As String = Path.Combine(folder, "mst_01_customer_import_log_data.sql")
        ' Feeds the generated script to the mysql client on standard input. Closing the input ends
        ' the client, and exit code 0 shows every statement ran.
        Using mysql As Process = Process.Start(New ProcessStartInfo("mysql", "-h127.0.0.1 -utalderex -ptalderex") With {.RedirectStandardInput = True, .UseShellExecute = False})
            mysql.StandardInput.Write(File.ReadAllText(script))
            mysql.StandardInput.Close()
            mysql.WaitForExit()
            Assert.Equal(0, mysql.ExitCode)
        End Using
        ' Runs the procedure the script created, with an empty argument, and reads its flag in the
        ' same connection.
        Dim flag = Scalar("CALL srv_talderex_6500.log_restore_mst_01_customer('', @flag); SELECT @flag")
        Dim restored = Scalar("SELECT flddebtorname FROM srv_01_mst.mst_01_customer WHERE flddebtorid = 'C9915'")
        ' Test rows, the log table and the procedure are removed before the asserts, so a failed
        ' assert does not leave them behind.
        Scalar("DELETE FROM srv_01_mst.mst_01_customer WHERE flddebtorid = 'C9915'; DROP TABLE srv_01_log.mst_01_customer; DROP PROCEDURE srv_talderex_6500.log_restore_mst_01_customer")
        Assert.Equal("TRUE", flag)
        ' The name comes only from the log row, so finding it shows the restore replayed the
        ' logged INSERT.
        Assert.Equal("restored", restored)
    End Sub

End Class
