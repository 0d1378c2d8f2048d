' Builds a column-by-column comparison of two MySQL schemas, lets the user review and annotate it
' in grids, and writes SQL scripts that replay logged changes into a target database. compareDB
' fills work tables in the tmp database from INFORMATION_SCHEMA, joins them into the compare table
' and presets column_value for known missing columns. The reload handler then loads that table
' into dsCompare and dtCompare, which every grid and generator reads afterwards. Double-clicking a
' schema filters dtCompare to fill the table grid; double-clicking a table narrows it to that
' table, flags its key columns and binds the column grid. The script generators drive those same
' handlers row by row, so they need a compare or reload to have filled dtCompare first.
Imports System.IO
Imports renriZa


Public Class talderexDBCompare
    ''' <summary>
    ''' Shared helper for database-name lookups, lookups in the lists held by renriZaVariables, and
    ''' form styling.
    ''' </summary>
    Dim talderexGV As New renriZaVariables
    ''' <summary>
    ''' Runs each SQL statement of compareDB and the list queries whose DataTables drive the loops
    ''' of this form.
    ''' </summary>
    Dim WithEvents talderexDbsTool As New talderexDatabaseTools

    Private OutputStream As StreamWriter
    Dim dbsUtil As New galreniaDatabaseUtilities

    ''' <summary>
    ''' Filled from the first constructor argument; its first element becomes trnType.
    ''' </summary>
    Dim mdiFrmCall() As String = {""}
    Dim trnType As String = String.Empty
    ''' <summary>
    ''' Receives the result of each talderexExecuteSQL call in compareDB; each call overwrites the
    ''' previous value.
    ''' </summary>
    Dim ra As String = String.Empty

    Dim cmd As New MySql.Data.MySqlClient.MySqlCommand
    Dim SQLCon As MySql.Data.MySqlClient.MySqlConnection

    ''' <summary>
    ''' dsCompare, mysqlDACompare and dtCompare are replaced together by the reload handler;
    ''' dtCompare is the one table that every grid filters and the adapter writes back, so the three
    ''' must stay in step.
    ''' </summary>
    Private dsCompare As DataSet
    Private mysqlDACompare As New MySql.Data.MySqlClient.MySqlDataAdapter
    Private talderexDACompare As New talderexDataAdapter
    Private dtCompare As DataTable
    ''' <summary>
    ''' Name of the compare table inside the tmp database; compareDB creates and fills it and the
    ''' reload handler reads it through talderexDACompare, so both depend on this one value.
    ''' </summary>
    Dim tblCompare As String = "tmp_9903_compare"


#Region "Initilization"

    ''' <summary>
    ''' Expects parString(0) to be a String array whose first element is the transaction type; a
    ''' missing or differently typed argument raises inside the Try and goes to the shared error
    ''' handler, skipping the rest of the setup.
    ''' </summary>
    Public Sub New(ByVal ParamArray parString() As Object)

        Try
            Me.mdiFrmCall = parString(0)
            Me.trnType = mdiFrmCall(0)

            InitializeComponent()
            ' Runs after InitializeComponent so the form's controls exist when the style is
            ' applied.
            talderexGV.setFormStyleOf(Me)

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    Private Sub lnklbl_Exit_Font_7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblExit_Font_7.LinkClicked
        Try
            Me.Close()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

    End Sub
#End Region

#Region " Utility of Program "

    ''' <summary>
    ''' Appends one line to the log box and repaints at once, so progress shows during long runs.
    ''' With timeOf the text is prefixed by the current date and time and " - ", otherwise by a
    ''' single space. An empty txtLine writes only a line break, whatever the flags. Both paths
    ''' return Nothing; callers use it only for its side effect.
    ''' </summary>
    Public Function rtbWrite(Optional ByVal txtLine As String = "" _
                             , Optional ByVal vbcrlfOf As Boolean = True _
                             , Optional ByVal timeOf As Boolean = True _
                             , Optional ByVal rtbOf As String = "rtbLog")


        Try
            Dim rtb As RichTextBox = Nothing

            ' Only the name "rtbLog", compared without regard to case, selects a control; the
            ' argument is a key, not a control lookup.
            Select Case rtbOf.ToLower
                Case "rtbLog".ToLower
                    rtb = rtbLog

            End Select

            Dim actionStr As String = String.Empty

            If ( _
                    timeOf = True _
                    ) Then
                actionStr = CStr(Now) & " - " & txtLine
            Else
                actionStr = " " & txtLine
            End If

            ' For example, rtbWrite("Done", False) appends "<time> - Done" with no break, so the
            ' next write continues on the same line.
            If ( _
                    txtLine.Length = 0 _
                    ) Then
                rtb.AppendText(vbCrLf)
            Else
                rtb.AppendText(actionStr)

                If (vbcrlfOf = True) Then
                    rtb.AppendText(vbCrLf)
                End If
            End If

            ' ScrollToCaret keeps the newest text visible; DoEvents lets the box repaint and the
            ' form handle input while the caller's loop is still running.
            rtb.ScrollToCaret()

            Application.DoEvents()

            Return Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        End Try

    End Function

#End Region

#Region "Main"

    ''' <summary>
    ''' Rebuilds the compare table from scratch on every run. It snapshots both schemas' columns
    ''' into work tables, keeps only logged tables, assigns each row a schema, joins the two sides,
    ''' and presets column_value for known missing columns before reloading the grids.
    ''' </summary>
    Private Sub compareDB()
        Try
            Dim dbName As String = talderexGV.talderexDatabaseName("tmp")
            Dim dbCurrent As String = dbName & ".tmp_9903_current"
            Dim dbClient As String = dbName & ".tmp_9903_client"
            Dim dbCompare As String = dbName & "." & tblCompare

            ' Every column is varchar(100) with an empty default except column_primary, which
            ' defaults to 'FALSE'. Rows inserted later without that column therefore start as
            ' non-key until the table grid handler marks them.
            ra = talderexDbsTool.talderexExecuteSQL("CREATE TABLE IF NOT EXISTS " & dbCompare & " (`table_schema` varchar(100) NOT NULL DEFAULT '', `table_name` varchar(100) NOT NULL DEFAULT '', `column_name` varchar(100) NOT NULL DEFAULT '', `column_type` varchar(100) NOT NULL DEFAULT '', `column_status` varchar(100) NOT NULL DEFAULT '', `column_value` varchar(100) NOT NULL DEFAULT '', `column_primary` varchar(100) NOT NULL DEFAULT 'FALSE' )")

            ' The current and client work tables are cloned from the compare table's layout with
            ' LIKE, so the compare table has to be created first.
            ra = talderexDbsTool.talderexExecuteSQL("CREATE TABLE IF NOT EXISTS " & dbCurrent & " LIKE " & dbCompare)
            ra = talderexDbsTool.talderexExecuteSQL("CREATE TABLE IF NOT EXISTS " & dbClient & " LIKE " & dbCompare)

            ' Truncating before each insert makes a repeated compare start from empty work tables
            ' instead of adding duplicate rows.
            ra = talderexDbsTool.talderexExecuteSQL("TRUNCATE " & dbCurrent & "")
            ' Copies every column of the schema named in txtDBCurrent, leaving table_schema,
            ' column_status and column_value blank to be filled later. Single quotes in the typed
            ' name are doubled to keep the literal intact.
            ra = talderexDbsTool.talderexExecuteSQL("INSERT INTO " & dbCurrent & " (`table_schema`, `table_name`, `column_name`, `column_type`, `column_status`, `column_value`) (SELECT '', TABLE_NAME, COLUMN_NAME, COLUMN_TYPE, '', '' from INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & txtDBCurrent.Text.Replace("'", "''") & "')")

            ra = talderexDbsTool.talderexExecuteSQL("TRUNCATE " & dbClient & "")
            ra = talderexDbsTool.talderexExecuteSQL("INSERT INTO " & dbClient & " (`table_schema`, `table_name`, `column_name`, `column_type`, `column_status`, `column_value`) (SELECT '', TABLE_NAME, COLUMN_NAME, COLUMN_TYPE, '', '' from INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & txtDBClient.Text.Replace("'", "''") & "')")

            ' Keeps only tables listed in the fldtblname column of a table in the def database;
            ' that table's name comes from the list lookup. Both sides are filtered by the same
            ' list.
            ra = talderexDbsTool.talderexExecuteSQL("DELETE FROM " & dbCurrent & " WHERE `table_name` NOT IN (SELECT `fldtblname` FROM `" & talderexGV.talderexDatabaseName("def") & "`.`" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0044", , "TableLogTables") & "`)")
            ra = talderexDbsTool.talderexExecuteSQL("DELETE FROM " & dbClient & " WHERE `table_name` NOT IN (SELECT `fldtblname` FROM `" & talderexGV.talderexDatabaseName("def") & "`.`" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0044", , "TableLogTables") & "`)")

            Dim dt As DataTable
            dt = talderexDbsTool.GetListTable("SELECT DISTINCT table_name FROM " & dbCurrent, 1)
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                Dim dr As DataRow
                For Each dr In dt.Rows
                    ' The schema comes from the table name's prefix before the first underscore.
                    ' For example, "abc_def" is looked up as talderexDatabaseName("abc"), and a name
                    ' without an underscore is passed whole. Both sides use the same mapping, so
                    ' the join on table_schema still lines up.
                    Dim tblName As String = talderexGV.talderexDatabaseName(dr("table_name").split("_")(0))
                    ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & dbCurrent & " SET table_schema = '" & tblName & "' WHERE table_name = '" & dr("table_name") & "'")
                Next
            End If

            dt = talderexDbsTool.GetListTable("SELECT DISTINCT table_name FROM " & dbClient, 1)
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                Dim dr As DataRow
                For Each dr In dt.Rows
                    Dim tblName As String = talderexGV.talderexDatabaseName(dr("table_name").split("_")(0))
                    ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & dbClient & " SET table_schema = '" & tblName & "' WHERE table_name = '" & dr("table_name") & "'")
                Next
            End If

            ra = talderexDbsTool.talderexExecuteSQL("TRUNCATE " & dbCompare & "")
            ' The LEFT JOIN keeps every column of the current side, and columns that exist only on
            ' the client do not appear. Same type on both sides gives MATCHING, and absence from
            ' the client gives MISSING with an empty column_value. Otherwise both types are
            ' recorded; decimal(12,2) on current and decimal(10,2) on client gives
            ' VARIANT:decimal(12,2)<=>decimal(10,2). MATCHING and VARIANT rows start with
            ' column_value equal to the column name.
            ra = talderexDbsTool.talderexExecuteSQL("INSERT INTO " & dbCompare & " (`table_schema`, `table_name`, `column_name`, `column_type`, `column_status`, `column_value`) " & _
                                          "SELECT t1.table_schema, t1.table_name, t1.column_name, t1.column_type, CASE WHEN t1.column_type = t2.column_type THEN 'MATCHING' " & _
                                          "WHEN t2.column_type IS NULL THEN 'MISSING' ELSE CONCAT('VARIANT:', t1.column_type, '<=>', t2.column_type) END column_status, " & _
                                          "CASE WHEN t2.column_type IS NULL THEN '' ELSE t1.column_name END column_value FROM " & dbCurrent & " t1 LEFT JOIN " & dbClient & " t2 ON " & _
                                          "t1.table_schema = t2.table_schema and t1.table_name = t2.table_name and t1.column_name = t2.column_name")

            ' Drops tables that have no columns at all on the client, so a table absent from the
            ' client is left out rather than reported column by column as MISSING.
            ra = talderexDbsTool.talderexExecuteSQL("DELETE FROM " & dbCompare & " WHERE table_name NOT IN (SELECT DISTINCT table_name FROM " & dbClient & ")")

            'Update the comparing table to SKIP missing column with reference of tblrefno (Those columns should be exists on target database)
            ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & dbCompare & " SET column_value = 'SKIP' WHERE (column_status = 'MISSING' AND column_name IN ('dautono', 'drefwrate', 'fldunitwprice', 'flddebtorsaletype', 'fldftrcreditdays', 'mautono', 'mbrtno', 'mdays', 'mstatus', 'mtrack', 'mtype', 'tsno', 'ttno'))")

            'Update the comparing table to value 1900-01-01 of missing column (Receipt/Journal MasterData ddate)
            ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & dbCompare & " SET column_value = '1900-01-01' WHERE (column_status = 'MISSING' AND column_name IN ('ddate'))")

            'Update the comparing table to value Post of missing column (SI/PI dPost)
            ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & dbCompare & " SET column_value = 'Post' WHERE (column_status = 'MISSING' AND column_name IN ('dpost'))")

            'Update the comparing table to value Not Applicable of missing column (saletax mb  - Exchange Rate)
            ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & dbCompare & " SET column_value = 'Not Applicable' WHERE (column_status = 'MISSING' AND column_name IN ('fldemirate'))")

            'Update the comparing table to value D of missing column (Receipt/Journal detaillist - mvatinclusive )
            ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & dbCompare & " SET column_value = 'D' WHERE (column_status = 'MISSING' AND column_name IN ('mvatinclusive'))")

            'Update the comparing table to value -1 of missing column (Receipt/Journal detaillist - mtaxable, mnamt, mitemdisc)
            ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & dbCompare & " SET column_value = '-1' WHERE (column_status = 'MISSING' AND column_name IN ('mtaxable', 'mnamt', 'mitemdisc'))")

            'Update the comparing table to value cud_updated:FIELD of missing column (update_flag, updated_at)
            ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & dbCompare & " SET column_value = 'cud_updated:FIELD' WHERE (column_status = 'MISSING' AND column_name IN ('update_flag', 'updated_at'))")


            ' The preset column_value forms are read by procedureImportData: SKIP drops the
            ' column, plain text becomes a quoted literal, and name:FIELD uses the procedure
            ' variable _name. Reloading replaces dsCompare and dtCompare with the new rows and
            ' clears the table and column grids.
            lnklblReload_Font_7_LinkClicked(lnklblReload_Font_7, Nothing)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Filters dtCompare's default view to the schema in the current cell, not the cell given in e,
    ''' so programmatic callers set CurrentCell first. dgvCompare is bound to the same table, so its
    ''' rows are filtered too until the refresh link clears the filter. The table grid receives the
    ''' distinct table names of the filtered rows as a separate copy.
    ''' </summary>
    Private Sub dgvSchema_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSchema.CellDoubleClick

        Try
            dtCompare.DefaultView.RowFilter = "table_schema = '" & dgvSchema.CurrentCell.Value & "'"
            dgvTable.DataSource = dtCompare.DefaultView.ToTable(True, "table_name")
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Narrows dtCompare's default view to one table, marks its key columns and binds the column
    ''' grid to those rows. Key columns come from the dlistDBupdate entry keyed by the text after
    ''' the table name's first underscore; a name without an underscore has no second part, so the
    ''' lookup raises and goes to the error handler.
    ''' </summary>
    Private Sub dgvTable_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvTable.CellDoubleClick
        Try
            dtCompare.DefaultView.RowFilter = "table_name = '" & dgvTable.CurrentCell.Value & "'"

            Dim listToCheckPrimary As List(Of talderexRAFiles) = CType(talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", dgvTable.CurrentCell.Value.ToString.Split("_")(1), dgvTable.CurrentCell.Value), List(Of talderexRAFiles))
            Dim listBoolSplit() As String = Nothing
            Dim dataRowOnColumnName As DataRow = Nothing

            For dlc As Integer = 0 To listToCheckPrimary.Count - 1
                ' Each fldValue is comma-separated, with the column name first and the key flag
                ' fourth; "docno,a,b,True" marks the docno row, compared without regard to case.
                listBoolSplit = listToCheckPrimary(dlc).fldValue.Split(",")
                If (listBoolSplit(3).ToLower = "True".ToLower) Then '' that is primary key
                    dataRowOnColumnName = dtCompare.Select("table_name = '" & dgvTable.CurrentCell.Value & "' AND column_name = '" & listBoolSplit(0) & "'").FirstOrDefault
                    ' The flag is set on dtCompare's row, so it becomes a pending change that the
                    ' next adapter Update can write back, and the generators read it through the
                    ' column grid.
                    With dataRowOnColumnName
                        .BeginEdit()
                        .Item("column_primary") = "TRUE"
                        .EndEdit()
                    End With

                End If
            Next

            ' A view of its own over dtCompare's filtered rows: cell edits reach dtCompare, which
            ' the compare adapter saves, and the script generators read column values from this grid.
            dgvColumn.DataSource = New DataView(dtCompare, dtCompare.DefaultView.RowFilter, "", DataViewRowState.CurrentRows)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Each finished cell edit writes all pending dtCompare changes to the compare table, including
    ''' column_primary flags set by the table grid handler; dsCompare and the adapter come from the
    ''' last reload.
    ''' </summary>
    Private Sub dgvColumn_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvColumn.CellEndEdit
        Try
            mysqlDACompare.Update(dsCompare)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shared by the column and compare grids. sender is used late-bound, so both grids need
    ''' columns with these names. Entering any of the five identifying columns makes that cell
    ''' read-only, leaving column_value and column_primary editable.
    ''' </summary>
    Private Sub dgv_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvColumn.CellEnter, dgvCompare.CellEnter
        Try
            Dim rowRow As Object = sender.CurrentCell.ColumnIndex
            If (rowRow = sender.Columns("table_schema").Index) OrElse (rowRow = sender.Columns("table_name").Index) OrElse _
            (rowRow = sender.Columns("column_name").Index) OrElse (rowRow = sender.Columns("column_type").Index) OrElse _
            (rowRow = sender.Columns("column_status").Index) Then
                sender.CurrentCell.ReadOnly = True
            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the log, then runs the compare only when both database names are filled; otherwise it
    ''' writes a prompt and switches to the action-log tab so the message is seen.
    ''' </summary>
    Private Sub lnklblCompare_Font_7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblCompare_Font_7.LinkClicked

        Try
            rtbLog.Text = ""
            rtbLog.Refresh()
            If (txtDBCurrent.TextLength <= 0 OrElse txtDBClient.TextLength <= 0) Then
                rtbWrite("Enter Database Name")
                tcTop.SelectedTab = tptActionLog
                Exit Sub
            End If

            compareDB()

            ' compareDB has already replaced dtCompare through the reload handler, so this binds
            ' the grid to the freshly loaded table.
            dgvCompare.DataSource = dtCompare
            dgvCompare.Refresh()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try

    End Sub

    Private Sub lnklblRefresh_Font_7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblRefresh_Font_7.LinkClicked

        Try
            ' Removes the schema or table filter left on dtCompare's default view by the
            ' double-click handlers, so dgvCompare again shows every compare row; dgvTable and
            ' dgvColumn keep their own copies and views.
            dtCompare.DefaultView.RowFilter = Nothing
            dgvCompare.DataSource = dtCompare
            dgvCompare.Refresh()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub lnklblReload_Font_7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblReload_Font_7.LinkClicked

        Try

            ' A new DataSet and adapter on each reload keep rows from an earlier compare from
            ' mixing with the new ones.
            dsCompare = New DataSet
            mysqlDACompare = talderexDACompare.talderexDA(tblCompare)
            ' Maps the adapter's default "Table" name to the compare table's name, so Fill and
            ' Update work on the same DataTable.
            mysqlDACompare.TableMappings.Add("Table", tblCompare)
            dsCompare.Clear()
            ' Rows come back sorted by schema, table and column, which is the order the grids show
            ' and the generators walk.
            mysqlDACompare.SelectCommand = talderexDACompare.talderexDASelectCriteria("*", tblCompare, , , "table_schema, table_name, column_name")
            mysqlDACompare.Fill(dsCompare, tblCompare)
            dtCompare = dsCompare.Tables(0)
            dgvCompare.DataSource = dtCompare

            With dgvSchema
                ' The schema grid gets the distinct schemas; its only column is sized to the grid
                ' width less 50 pixels.
                .DataSource = dtCompare.DefaultView.ToTable(True, "table_schema")
                .Columns(0).Width = .Width - 50
            End With
            ' Table and column grids are cleared because they were built from the replaced
            ' dtCompare.
            dgvTable.DataSource = Nothing
            dgvColumn.DataSource = Nothing

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try

    End Sub

    Private Sub lnklblSave_Font_7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblSave_Font_7.LinkClicked
        Try
            ' Writes every pending dtCompare change to the compare table; the same call also runs
            ' after each cell edit in the column grid.
            mysqlDACompare.Update(dsCompare)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub lnklblGenerate_Font_7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblGenerate_Font_7.LinkClicked

        Try
            If (FolderBrowserDialog1.ShowDialog = DialogResult.OK) Then
                pb1.Maximum = dgvSchema.RowCount
                pb1.Value = 0

                ' For each schema row it selects the cell and calls the schema double-click
                ' handler, which reads CurrentCell, so dgvTable holds that schema's tables before
                ' procedureImportData writes their scripts into the chosen folder.
                For Each rw As DataGridViewRow In dgvSchema.Rows
                    dgvSchema.CurrentCell = rw.Cells("table_schema")
                    dgvSchema_CellDoubleClick(Nothing, New System.Windows.Forms.DataGridViewCellEventArgs(rw.Cells("table_schema").ColumnIndex, rw.Cells("table_schema").RowIndex))
                    procedureImportData(rw.Cells("table_schema").Value, FolderBrowserDialog1.SelectedPath)
                Next
                rtbWrite("Completed!")
                rtbLog.Refresh()
            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' For one schema, writes a trigger-drop script plus one file per table, each holding a stored
    ''' procedure that replays that table's log rows into dbsName. It relies on dgvTable listing the
    ''' schema's tables and, through the table double-click handler, on dgvColumn showing each
    ''' table's compare rows. A missing scriptFolder falls back to the Scripts folder under the
    ''' configured ToolsPath. Both paths return Nothing.
    ''' </summary>
    Public Function procedureImportData(ByVal dbsName As String, Optional ByVal scriptFolder As String = Nothing)
        Try
            pb2.Maximum = dgvTable.RowCount
            pb2.Value = 0
            Dim fileName As String = scriptFolder
            If (fileName = Nothing) Then
                fileName = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath") & "\Scripts"
            End If

            Dim dropLogFile As String = String.Empty
            dropLogFile = My.Computer.FileSystem.CombinePath(fileName, dbsName & "_drop_log_triggers.sql")

            If Not Directory.Exists(fileName) Then
                Directory.CreateDirectory(fileName)
            End If

            ' Deleting and recreating the file leaves it empty; FileMode.OpenOrCreate alone would
            ' write over an old file from its start and keep any longer old tail.
            If File.Exists(dropLogFile) Then
                File.Delete(dropLogFile)
            End If

            File.Create(dropLogFile).Dispose()

            Dim otherDBS As String = txtDBClient.Text

            ' Builds one DROP TRIGGER IF EXISTS line, already ending in $$, for each trigger in
            ' dbsName whose name up to the first underscore is BACKUPLOG.
            Dim dtDropTriggers As DataTable = talderexDbsTool.GetListTable("SELECT CONCAT('DROP TRIGGER  IF EXISTS ', TRIGGER_NAME, '$$') as dropStr FROM  INFORMATION_SCHEMA.TRIGGERS WHERE TRIGGER_SCHEMA = '" & dbsName & "' AND SUBSTRING_INDEX(TRIGGER_NAME, '_', 1) = 'BACKUPLOG'", 1)

            Using writer1 As New StreamWriter(File.Open(dropLogFile, FileMode.OpenOrCreate))
                ' The delimiter is switched to $$ so each statement, including the trigger drops,
                ' ends with $$; the last line restores the semicolon.
                writer1.WriteLine("DELIMITER $$")
                writer1.WriteLine("USE `" & dbsName & "`$$")           ''Change before execute procedure
                writer1.WriteLine(" ")
                ' Marks the financial-year row for this company and year with SYNC and the counter
                ' number before the trigger drops.
                writer1.WriteLine("UPDATE `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", , "TableFinancialYear") & "` ")
                writer1.WriteLine("SET `flddescription`= '" & "SYNC," & renriZaVariables.galreniaDictionary("counterNo") & "' WHERE ")
                writer1.WriteLine("fldtype = '" & renriZaVariables.galreniaDictionary("companyId") & "' AND ")
                writer1.WriteLine("fldid = '" & renriZaVariables.galreniaDictionary("databaseYear") & "'$$")
                writer1.WriteLine(" ")

                If Not (dtDropTriggers Is Nothing) AndAlso dtDropTriggers.Rows.Count > 0 Then
                    Dim drt As DataRow

                    For Each drt In dtDropTriggers.Rows
                        writer1.WriteLine(drt("dropStr"))
                    Next

                    writer1.WriteLine(" ")
                End If

                writer1.WriteLine("DELIMITER ;")

            End Using

            ''Init the tables of log db.
            Dim logDBS As String = talderexGV.talderexDatabaseName("log")
            Dim primaryConnect As String
            Dim restoreFields As String
            Dim restoreValues As String
            Dim restoreUpdate As String
            Dim restoreLog As String
            Dim restoreColumns As String
            Dim updatedName As String
            Dim listPrimaryTemp() As String = Nothing


            For Each irwTables As DataGridViewRow In dgvTable.Rows
                primaryConnect = String.Empty
                restoreFields = String.Empty
                restoreValues = String.Empty
                restoreUpdate = String.Empty
                restoreLog = String.Empty
                restoreColumns = String.Empty
                ' Selecting the row and calling the handler refreshes dgvColumn and the
                ' column_primary flags for this table before its columns are read.
                dgvTable.CurrentCell = irwTables.Cells("table_name")
                dgvTable_CellDoubleClick(Nothing, New System.Windows.Forms.DataGridViewCellEventArgs(irwTables.Cells("table_name").ColumnIndex, irwTables.Cells("table_name").RowIndex))
                Dim listToCheckPrimary As List(Of talderexRAFiles) = CType(talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", irwTables.Cells("table_name").Value.ToString.Split("_")(1), irwTables.Cells("table_name").Value), List(Of talderexRAFiles))
                ' The first comma field of this table's mlistDBupdate value names the key column
                ' that is placed first in the WHERE clause.
                Dim listPrimary As String = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Value", irwTables.Cells("table_name").Value.ToString.Split("_")(1), irwTables.Cells("table_name").Value).ToString

                listPrimaryTemp = listPrimary.Split(",")
                updatedName = listPrimaryTemp(0) '' using this variable as primary key
                Dim listBoolSplit() As String = Nothing

                ' Builds `col` = _col terms for the key columns. With keys a then b and b as the
                ' leading key, a gives "`a` = _a AND ", then b is put in front to give "`b` = _b
                ' AND `a` = _a AND "; the trailing five-character " AND " is removed below.
                For dlc As Integer = 0 To listToCheckPrimary.Count - 1
                    listBoolSplit = listToCheckPrimary(dlc).fldValue.Split(",")

                    If (listBoolSplit(3).ToLower = "True".ToLower) Then '' that is primary key
                        If (listBoolSplit(0) = updatedName) Then
                            primaryConnect = "`" & listBoolSplit(0) & "` = _" & listBoolSplit(0) & " AND " & primaryConnect
                        Else
                            primaryConnect = primaryConnect & "`" & listBoolSplit(0) & "` = _" & listBoolSplit(0) & " AND "
                        End If
                    End If
                Next

                If (primaryConnect <> String.Empty) Then
                    primaryConnect = primaryConnect.Remove(primaryConnect.Length - 5, 5)
                End If

                ' One procedure file per table, named after the table and recreated empty like the
                ' drop script.
                Dim scriptFileName As String = My.Computer.FileSystem.CombinePath(fileName, irwTables.Cells("table_name").Value & "_import_log_data.sql")

                If Not Directory.Exists(fileName) Then
                    Directory.CreateDirectory(fileName)
                End If

                If File.Exists(scriptFileName) Then
                    File.Delete(scriptFileName)
                End If

                File.Create(scriptFileName).Dispose()

                Using writer1 As New StreamWriter(File.Open(scriptFileName, FileMode.OpenOrCreate))
                    writer1.WriteLine("USE `srv_talderex_6500`;")
                    writer1.WriteLine("DROP procedure IF EXISTS `log_restore_" & irwTables.Cells("table_name").Value & "`;")
                    writer1.WriteLine("")
                    writer1.WriteLine("DELIMITER $$")
                    writer1.WriteLine("")
                    writer1.WriteLine("USE `srv_talderex_6500`$$")
                    ' The procedure is named log_restore_ plus the table name, and the DROP above
                    ' lets the script be run again over an existing one. procflag is returned as
                    ' 'FALSE' until the replay loop finishes.
                    writer1.WriteLine("CREATE DEFINER=`root`@`localhost` PROCEDURE `log_restore_" & irwTables.Cells("table_name").Value & "`" _
                                    & "(IN logdb VARCHAR(50), OUT procflag VARCHAR(50))")
                    writer1.WriteLine("")
                    writer1.WriteLine("BEGIN")

                    ' A column whose value is SKIP is left out entirely. Columns present on both
                    ' sides are fetched from the log into a _name variable declared with the
                    ' current side's type, and their VALUES entry uses column_value, which starts
                    ' as the column name. Key columns stay out of the UPDATE SET list and are
                    ' matched through primaryConnect instead.
                    For Each drwColumn As DataGridViewRow In dgvColumn.Rows
                        If (drwColumn.Cells("column_value").Value.ToString.ToLower = "SKIP".ToLower) Then
                            Continue For
                        End If
                        restoreFields &= "`" & drwColumn.Cells("column_name").Value & "`, "

                        Select Case drwColumn.Cells("column_status").Value.ToString.Split(":")(0).ToLower
                            Case "MATCHING".ToLower, "VARIANT".ToLower
                                restoreLog &= "_" & drwColumn.Cells("column_name").Value & ", "
                                restoreColumns &= "`" & drwColumn.Cells("column_name").Value & "`, "
                                restoreValues &= "_" & drwColumn.Cells("column_value").Value & ", "
                                If (drwColumn.Cells("column_primary").Value.ToString.ToLower = "FALSE".ToLower) Then
                                    restoreUpdate &= "`" & drwColumn.Cells("column_name").Value & "`  = _" & drwColumn.Cells("column_value").Value & ", "
                                End If

                                writer1.WriteLine(vbTab & "DECLARE _" & drwColumn.Cells("column_name").Value.ToString.ToLower & " " & drwColumn.Cells("column_type").Value & ";")
                            ' A column missing from the client gets a constant. An empty or plain
                            ' column_value becomes a quoted literal such as '1900-01-01'. A value
                            ' like cud_updated:FIELD uses the variable _cud_updated, which the
                            ' FETCH fills.
                            Case "MISSING".ToLower
                                Dim valueDrop As String = drwColumn.Cells("column_value").Value.ToString
                                If (valueDrop = "") Then
                                    '' This missing field should be declare on sql file
                                    restoreValues &= "'" & drwColumn.Cells("column_value").Value & "', "
                                    restoreUpdate &= "`" & drwColumn.Cells("column_name").Value & "`  = '" & drwColumn.Cells("column_value").Value & "', "
                                Else
                                    Dim splitColumn() As String = drwColumn.Cells("column_value").Value.ToString.Split(":")
                                    If (splitColumn.Length = 1) Then
                                        restoreValues &= "'" & drwColumn.Cells("column_value").Value & "', "
                                        restoreUpdate &= "`" & drwColumn.Cells("column_name").Value & "`  = '" & drwColumn.Cells("column_value").Value & "', "
                                    ElseIf (splitColumn(1).ToLower = "FIELD".ToLower) Then
                                        'assign the value of field on report table by running remark once on config
                                        restoreValues &= "_" & splitColumn(0) & ", "
                                        restoreUpdate &= "`" & drwColumn.Cells("column_name").Value & "`  = _" & splitColumn(0) & ", "
                                    End If
                                End If
                        End Select

                    Next

                    ' Each list ends with ", ", so its last two characters are cut.
                    restoreLog = restoreLog.Remove(restoreLog.Length - 2, 2)
                    restoreFields = restoreFields.Remove(restoreFields.Length - 2, 2)
                    restoreValues = restoreValues.Remove(restoreValues.Length - 2, 2)
                    restoreUpdate = restoreUpdate.Remove(restoreUpdate.Length - 2, 2)
                    ' MySQL requires variable declarations before the cursor and the cursor before
                    ' the handler, which is why the column DECLAREs are written inside the loop
                    ' above and these follow straight after it.
                    writer1.WriteLine(vbTab & "DECLARE _cud_updated timestamp;")
                    writer1.WriteLine(vbTab & "DECLARE _cud_status char(20);")
                    writer1.WriteLine(vbTab & "DECLARE _done INT DEFAULT FALSE;")
                    writer1.WriteLine("")
                    ' Ordering by cud_autono replays the logged changes in the order they were
                    ' recorded.
                    ' The cursor reads the log table's columns; the _ names are the variables that
                    ' FETCH fills (a _ name in the SELECT would read the variable itself).
                    writer1.WriteLine(vbTab & "DECLARE logrows CURSOR FOR SELECT " & restoreColumns & "`cud_updated`, `cud_status` FROM `" & logDBS & "`.`" & irwTables.Cells("table_name").Value & "` ORDER BY `cud_autono`;")
                    writer1.WriteLine("")
                    ' When FETCH finds no more rows the handler sets _done and execution
                    ' continues, so the check after the FETCH leaves the loop.
                    writer1.WriteLine(vbTab & "DECLARE CONTINUE HANDLER FOR NOT FOUND SET _done = TRUE;")
                    writer1.WriteLine("")
                    writer1.WriteLine(vbTab & "SET procflag = 'FALSE';")
                    writer1.WriteLine("")
                    writer1.WriteLine(vbTab & "OPEN logrows;")
                    writer1.WriteLine(vbTab & "loop_logrows: LOOP")
                    writer1.WriteLine("        " & "FETCH logrows INTO " & restoreLog & ", _cud_updated, _cud_status;")
                    writer1.WriteLine("        " & "IF _done THEN")
                    writer1.WriteLine("            LEAVE loop_logrows;")
                    writer1.WriteLine("        " & "END IF;")
                    writer1.WriteLine("")
                    ' Each fetched log row is applied according to its cud_status. Any other
                    ' status ends the replay at that row, after which the cursor is still closed
                    ' and procflag is set to 'TRUE'.
                    writer1.WriteLine(vbTab & vbTab & "CASE _cud_status")
                    writer1.WriteLine(vbTab & vbTab & vbTab & "WHEN 'INSERT' THEN")
                    writer1.WriteLine(vbTab & vbTab & vbTab & vbTab & "INSERT INTO `" & dbsName & "`.`" & irwTables.Cells("table_name").Value & "` (" & restoreFields & ")")
                    writer1.WriteLine(vbTab & vbTab & vbTab & vbTab & "VALUES (" & restoreValues & ");")
                    writer1.WriteLine("")
                    writer1.WriteLine(vbTab & vbTab & vbTab & "WHEN 'UPDATE' THEN")
                    ' Updates and deletes find the target row by the key values just fetched from
                    ' the log row.
                    writer1.WriteLine(vbTab & vbTab & vbTab & vbTab & "UPDATE `" & dbsName & "`.`" & irwTables.Cells("table_name").Value & "` SET " & restoreUpdate & " WHERE " & primaryConnect & ";")
                    writer1.WriteLine("")
                    writer1.WriteLine(vbTab & vbTab & vbTab & "WHEN 'DELETE' THEN")
                    writer1.WriteLine(vbTab & vbTab & vbTab & vbTab & "DELETE FROM `" & dbsName & "`.`" & irwTables.Cells("table_name").Value & "` WHERE " & primaryConnect & ";")
                    writer1.WriteLine("")
                    writer1.WriteLine(vbTab & vbTab & vbTab & "ELSE")
                    writer1.WriteLine(vbTab & vbTab & vbTab & vbTab & "LEAVE loop_logrows;")
                    writer1.WriteLine(vbTab & vbTab & "END CASE;")
                    writer1.WriteLine("")
                    writer1.WriteLine(vbTab & "END LOOP;")
                    writer1.WriteLine("")
                    writer1.WriteLine(vbTab & "CLOSE logrows;")
                    writer1.WriteLine("")
                    writer1.WriteLine(vbTab & "SET procflag = 'TRUE';")
                    writer1.WriteLine("")
                    writer1.WriteLine("END$$")
                End Using
                pb2.Value = pb2.Value + 1
            Next

            Return Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Writes one script for a schema using set-based statements instead of procedures. After the
    ''' same financial-year update and trigger drops, each table gets an INSERT with ON DUPLICATE
    ''' KEY UPDATE, an UPDATE and a DELETE. These read the rows of the same-named table in the
    ''' client database, chosen by cud_status. It walks dgvTable and relies on the table
    ''' double-click handler to fill dgvColumn. Both paths return Nothing.
    ''' </summary>
    Public Function scriptImportData(ByVal dbsName As String, Optional ByVal scriptFolder As String = Nothing)
        Try
            pb2.Maximum = dgvTable.RowCount
            pb2.Value = 0
            Dim fileName As String = scriptFolder

            If (fileName = Nothing) Then
                fileName = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath") & "\Scripts"
            End If

            Dim scriptFileName As String = My.Computer.FileSystem.CombinePath(fileName, dbsName & "_import_log_data.sql")

            If Not Directory.Exists(fileName) Then
                Directory.CreateDirectory(fileName)
            End If

            If File.Exists(scriptFileName) Then
                File.Delete(scriptFileName)
            End If

            File.Create(scriptFileName).Dispose()

            Dim otherDBS As String = txtDBClient.Text
            Dim dtDropTriggers As DataTable = talderexDbsTool.GetListTable("SELECT CONCAT('DROP TRIGGER  IF EXISTS ', TRIGGER_NAME, '$$') as dropStr FROM  INFORMATION_SCHEMA.TRIGGERS WHERE TRIGGER_SCHEMA = '" & dbsName & "' AND SUBSTRING_INDEX(TRIGGER_NAME, '_', 1) = 'BACKUPLOG'", 1)

            Using writer1 As New StreamWriter(File.Open(scriptFileName, FileMode.OpenOrCreate))
                writer1.WriteLine("DELIMITER $$")
                writer1.WriteLine("USE `" & dbsName & "`$$")           ''Change before execute procedure
                writer1.WriteLine(" ")
                writer1.WriteLine("UPDATE `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", , "TableFinancialYear") & "` ")
                writer1.WriteLine("SET `flddescription`= '" & "SYNC," & renriZaVariables.galreniaDictionary("counterNo") & "' WHERE ")
                writer1.WriteLine("fldtype = '" & renriZaVariables.galreniaDictionary("companyId") & "' AND ")
                writer1.WriteLine("fldid = '" & renriZaVariables.galreniaDictionary("databaseYear") & "'$$")
                writer1.WriteLine(" ")

                If Not (dtDropTriggers Is Nothing) AndAlso dtDropTriggers.Rows.Count > 0 Then
                    Dim drt As DataRow

                    For Each drt In dtDropTriggers.Rows
                        writer1.WriteLine(drt("dropStr"))
                    Next

                    writer1.WriteLine(" ")
                End If

                For Each irwTables As DataGridViewRow In dgvTable.Rows
                    Dim restoreFields As String = String.Empty
                    Dim restoreValues As String = String.Empty
                    Dim restoreUpdate As String = String.Empty
                    Dim primaryConnect As String = String.Empty
                    Dim columnList As String = String.Empty

                    dgvTable.CurrentCell = irwTables.Cells("table_name")
                    dgvTable_CellDoubleClick(Nothing, New System.Windows.Forms.DataGridViewCellEventArgs(irwTables.Cells("table_name").ColumnIndex, irwTables.Cells("table_name").RowIndex))
                    Dim listToCheckPrimary As List(Of talderexRAFiles) = CType(talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", irwTables.Cells("table_name").Value.ToString.Split("_")(1), irwTables.Cells("table_name").Value), List(Of talderexRAFiles))
                    Dim listBoolSplit() As String = Nothing

                    ' Key columns become join terms joined with AND; keys a and b give "logtbl.a=
                    ' orgtbl.a AND logtbl.b= orgtbl.b" once the trailing AND is trimmed.
                    For dlc As Integer = 0 To listToCheckPrimary.Count - 1
                        listBoolSplit = listToCheckPrimary(dlc).fldValue.Split(",")

                        If (listBoolSplit(3).ToLower = "True".ToLower) Then '' that is primary key
                            primaryConnect += "logtbl." & listBoolSplit(0) & "= orgtbl." & listBoolSplit(0) & " AND "
                        End If
                    Next

                    If (primaryConnect <> String.Empty) Then
                        primaryConnect = primaryConnect.Remove(primaryConnect.Length - 5, 5)
                    End If

                    For Each drwColumn As DataGridViewRow In dgvColumn.Rows
                        columnList += "`" & drwColumn.Cells("column_name").Value & "`, "

                        Dim columnValue As String = String.Empty
                        ' An empty column_value gets a default chosen by the type name before the
                        ' first parenthesis: decimal(12,2) gives '0.00' and int(11) gives '0'. A
                        ' type not listed leaves columnValue empty.
                        If (drwColumn.Cells("column_value").Value.ToString = "") Then
                            Select Case drwColumn.Cells("column_type").Value.ToString.Split("(")(0)
                                Case "varchar", "char"
                                    columnValue = "''"
                                Case "int", "smallint", "tinyint", "mediumint", "bigint"
                                    columnValue = "'0'"
                                Case "decimal"
                                    columnValue = "'0.00'"
                                Case "date"
                                    columnValue = "'2000-01-01'"
                                Case "time"
                                    columnValue = "'00:00:00'"
                                Case "datetime", "timestamp"
                                    columnValue = "'2000-01-01 00:00:00'"
                            End Select
                        Else
                            columnValue = drwColumn.Cells("column_value").Value
                        End If

                        ' restoreFields holds the SELECT expressions in the same order as
                        ' columnList: the type default, or the column_value text as written.
                        restoreFields &= columnValue & ", "
                        ' column_value is used as the log table column to read from; a column with
                        ' none (missing on the client) takes the default above.
                        Dim logValue As String = If(drwColumn.Cells("column_value").Value.ToString = "", columnValue, "logtbl.`" & drwColumn.Cells("column_value").Value & "`")
                        restoreValues &= "`" & drwColumn.Cells("column_name").Value & "` = " & logValue & ", "
                        restoreUpdate &= "orgtbl.`" & drwColumn.Cells("column_name").Value & "` = " & logValue & ", "
                    Next

                    ' Each list ends with ", ", so its last two characters are cut before the
                    ' statements are written.
                    columnList = columnList.Remove(columnList.Length - 2, 2)
                    restoreFields = restoreFields.Remove(restoreFields.Length - 2, 2)
                    restoreValues = restoreValues.Remove(restoreValues.Length - 2, 2)
                    restoreUpdate = restoreUpdate.Remove(restoreUpdate.Length - 2, 2)

                    ' Log rows marked INSERT are inserted; a row whose key already exists is
                    ' overwritten from the log instead.
                    writer1.WriteLine("INSERT INTO `" & dbsName & "`.`" & irwTables.Cells("table_name").Value & "` (")
                    writer1.WriteLine(columnList & ") (")
                    writer1.WriteLine("SELECT " & restoreFields & " ")
                    writer1.WriteLine("FROM `" & otherDBS & "`.`" & irwTables.Cells("table_name").Value & "` logtbl ")
                    writer1.WriteLine("WHERE logtbl.`cud_status` = 'INSERT' ORDER BY logtbl.`cud_updated`) ")
                    writer1.WriteLine("ON DUPLICATE KEY UPDATE ")
                    writer1.WriteLine(restoreValues & "$$")
                    writer1.WriteLine(" ")

                    ' Through the LEFT JOIN, target rows without an UPDATE log row get a NULL
                    ' cud_updated, the comparison is not true, and they stay unchanged. Only log
                    ' rows newer than the target's updated_at apply.
                    writer1.WriteLine("UPDATE `" & dbsName & "`.`" & irwTables.Cells("table_name").Value & "` orgtbl ")
                    writer1.WriteLine("LEFT JOIN (SELECT * FROM `" & otherDBS & "`.`" & irwTables.Cells("table_name").Value & "` ")
                    writer1.WriteLine("WHERE cud_status = 'UPDATE'  ORDER BY `cud_updated`) logtbl ON ")
                    writer1.WriteLine(primaryConnect & " ")
                    writer1.WriteLine("SET " & restoreUpdate & " ")
                    writer1.WriteLine("WHERE logtbl.`cud_updated` > orgtbl.`updated_at`$$")
                    writer1.WriteLine(" ")

                    ' Deletes target rows that have a DELETE log row with the same key recorded
                    ' after the row's updated_at.
                    writer1.WriteLine("DELETE orgtbl FROM `" & dbsName & "`.`" & irwTables.Cells("table_name").Value & "` orgtbl ")
                    writer1.WriteLine("INNER JOIN (SELECT * FROM `" & otherDBS & "`.`" & irwTables.Cells("table_name").Value & "` ")
                    writer1.WriteLine("WHERE cud_status = 'DELETE'  ORDER BY `cud_updated`) logtbl ON ")
                    writer1.WriteLine(primaryConnect & " ")
                    writer1.WriteLine("AND (logtbl.`cud_updated` > orgtbl.`updated_at`)$$")
                    writer1.WriteLine(" ")

                    pb2.Value = pb2.Value + 1
                Next

                writer1.WriteLine("DELIMITER ;")

            End Using

            Return Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        End Try

    End Function


#End Region


End Class
