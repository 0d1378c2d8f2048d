' Handles the link and grid events of a form's backup-and-restore area. Each link stores its own
' name prefix in linkClickedStr, and the grid and folder handlers read that shared value to decide
' what to show. The dump link fills a scratch table in the tmp database with every base table on
' the server and lists its schemas. A schema click then lists that schema's tables, while in
' restore mode the folder button lists matching files instead. A separate link passes each
' database the current versionName needs, with a chosen folder, to scriptRemoveAI, and
' OnDataReceived1 copies a process's output lines into OutputStream.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports renriZa
Imports renriZa.renriZaVariables

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region "Backup-Restore"
    ''' <summary>
    ''' Nothing runs until a folder is picked, and every call then gets that folder. The databases
    ''' to process come from galreniaDictionary("versionName") across three Select Case blocks, each
    ''' adding to the ones before. For "MC" the list is def, acc, mjl, mst and ctv; for "CC" it is
    ''' def and clc; "XX" takes every key. An exception from any call stops the remaining ones and
    ''' skips the Completed! line.
    ''' </summary>
    Private Sub lnklblAIRemove_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblAIRemove_Font_7.LinkClicked
        Try
            If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
                ' Keeps the text before the first underscore, so lnklblAIRemove_Font_7 gives
                ' lnklblAIRemove; the other handlers in this class branch on this shared value.
                linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
                tcSet(linkClickedStr)
                ' The def database is processed for every version value, including values that no
                ' case below names.
                scriptRemoveAI(talderexGV.talderexDatabaseName("def", False, ""), FolderBrowserDialog1.SelectedPath)

                '###1
                Select Case galreniaDictionary("versionName")
                    ' A version missing from this list, such as CC or DC, skips acc, mjl and mst.
                    Case "AM", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                        '###1 acc
                        scriptRemoveAI(talderexGV.talderexDatabaseName("acc", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 mjl
                        scriptRemoveAI(talderexGV.talderexDatabaseName("mjl", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 mst
                        scriptRemoveAI(talderexGV.talderexDatabaseName("mst", False, ""), FolderBrowserDialog1.SelectedPath)
                End Select

                '###1
                Select Case galreniaDictionary("versionName")
                    ' A shorter list than the block above: MC, ST, TL and TS take the first group
                    ' but not this one.
                    Case "AM", "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                        '###1 prd
                        scriptRemoveAI(talderexGV.talderexDatabaseName("prd", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 pjl
                        scriptRemoveAI(talderexGV.talderexDatabaseName("pjl", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 trd
                        scriptRemoveAI(talderexGV.talderexDatabaseName("trd", False, ""), FolderBrowserDialog1.SelectedPath)
                End Select

                '###1
                Select Case galreniaDictionary("versionName")
                    ' Adds at most one version-specific database, with AM and SV sharing svc; XX,
                    ' at the end, takes all of them.
                    Case "AM", "SV"
                        '###1 svc
                        scriptRemoveAI(talderexGV.talderexDatabaseName("svc", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "CC"
                        '###1 clc
                        scriptRemoveAI(talderexGV.talderexDatabaseName("clc", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "DC"
                        '###1 doc
                        scriptRemoveAI(talderexGV.talderexDatabaseName("doc", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "DN"
                        '###1 del
                        scriptRemoveAI(talderexGV.talderexDatabaseName("del", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "MC"
                        '###1 ctv
                        scriptRemoveAI(talderexGV.talderexDatabaseName("ctv", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "OP"
                        '###1 opt
                        scriptRemoveAI(talderexGV.talderexDatabaseName("opt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "RT"
                        '###1 rst
                        scriptRemoveAI(talderexGV.talderexDatabaseName("rst", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "SR"
                        '###1 srl
                        scriptRemoveAI(talderexGV.talderexDatabaseName("srl", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "TL"
                        '###1 cnt
                        scriptRemoveAI(talderexGV.talderexDatabaseName("cnt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "TT"
                        '###1 tpt
                        scriptRemoveAI(talderexGV.talderexDatabaseName("tpt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "TX"
                        '###1 txt
                        scriptRemoveAI(talderexGV.talderexDatabaseName("txt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "ZB"
                        '###1 13616
                        scriptRemoveAI(talderexGV.talderexDatabaseName("13616", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "XX"
                        '###1 clc
                        scriptRemoveAI(talderexGV.talderexDatabaseName("clc", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 cnt
                        scriptRemoveAI(talderexGV.talderexDatabaseName("cnt", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 ctv
                        scriptRemoveAI(talderexGV.talderexDatabaseName("ctv", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 doc
                        scriptRemoveAI(talderexGV.talderexDatabaseName("doc", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 del
                        scriptRemoveAI(talderexGV.talderexDatabaseName("del", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 opt
                        scriptRemoveAI(talderexGV.talderexDatabaseName("opt", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 rst
                        scriptRemoveAI(talderexGV.talderexDatabaseName("rst", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 srl
                        scriptRemoveAI(talderexGV.talderexDatabaseName("srl", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 svc
                        scriptRemoveAI(talderexGV.talderexDatabaseName("svc", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 tpt
                        scriptRemoveAI(talderexGV.talderexDatabaseName("tpt", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 txt
                        scriptRemoveAI(talderexGV.talderexDatabaseName("txt", False, ""), FolderBrowserDialog1.SelectedPath)
                        '###1 13616
                        scriptRemoveAI(talderexGV.talderexDatabaseName("13616", False, ""), FolderBrowserDialog1.SelectedPath)
                End Select

                'web
                Dim talderexSQL As String = "SELECT SCHEMA_NAME FROM information_schema.SCHEMATA " & _
                                            "WHERE SCHEMA_NAME = '" & talderexGV.talderexDatabaseName("web", False, "") & "'"
                ' The web schema is looked up first, so it is processed only when the server
                ' actually has it; a Nothing result or zero rows skips it.
                Dim chkDTS As DataTable = talderexDbsTool.GetListTable(talderexSQL, 1, False)
                If Not chkDTS Is Nothing AndAlso _
                  chkDTS.Rows.Count > 0 Then
                    scriptRemoveAI(talderexGV.talderexDatabaseName("web", False, ""), FolderBrowserDialog1.SelectedPath)
                End If
                ' Reached only when every call above returned without throwing; Refresh repaints
                ' the log at once.
                rtbWrite("Completed!", True, True, "rtbLog")
                rtbLog.Refresh()
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing Data value marks the end of the output stream and is ignored, so only real lines
    ''' are written.
    ''' </summary>
    Sub OnDataReceived1(Sender As Object, e As DataReceivedEventArgs)
        If e.Data IsNot Nothing Then
            Dim inStr1 As String = e.Data
            Dim tmpBytes1 As Byte()

            ' Turns the line back into bytes with the system default code page and reads those
            ' bytes as UTF-8. This recovers the characters when UTF-8 output was decoded with the
            ' default code page, and plain ASCII text passes through unchanged.
            tmpBytes1 = System.Text.Encoding.Default.GetBytes(inStr1)
            inStr1 = System.Text.Encoding.UTF8.GetString(tmpBytes1)
            ' OutputStream is shared class state and has to be open for writing before output
            ' events arrive.
            OutputStream.WriteLine(inStr1)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the scratch list of tables and shows its schemas. The connection opened here is
    ''' used only for the open and state checks; the statements go through talderexDbsTool. The
    ''' Finally block disposes the connection on every path, including the Exit Sub lines.
    ''' </summary>
    Private Sub lnklblDump_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblDump_Font_7.LinkClicked
        Dim talderexCn As MySqlConnection = talderexGV.talderexDbsConnection(False)
        Try
            ' Uses the same name-prefix rule as the AI link, so lnklblDump_Font_7 gives
            ' lnklblDump.
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
            tcSet(linkClickedStr)

            Dim talderexDBName As String = talderexGV.talderexDatabaseName("tmp", False, "")
            Dim fldSchemaTables2 As String = talderexDBName & ".schemaTables"
            Dim cntColExist As Integer = 0

            talderexCn.Open()
            ' A failed Open throws and lands in the Catch below; this line covers a connection
            ' that returns without error but is not open.
            If Not talderexCn.State = ConnectionState.Open Then lblMessage_SubHead.Text = "Verify Settings" : Exit Sub

            ' The schema and table are created only when absent, so repeated dumps reuse them; the
            ' TRUNCATE then empties rows left by a previous run.
            ra = talderexDbsTool.talderexExecuteSQL("CREATE SCHEMA IF NOT EXISTS " & talderexDBName, 0, False)
            ' Mono: a check-box cell reads only Boolean values (a number is drawn empty and every
            ' click ticks it), and a signed tinyint(1) reaches the grids' tables as Boolean.
            ra = talderexDbsTool.talderexExecuteSQL("CREATE TABLE IF NOT EXISTS " & fldSchemaTables2 & " " & _
                "(`tblyn` tinyint(1) NOT NULL DEFAULT '0', `tblschema` varchar(100) NOT NULL DEFAULT '', `tblname` varchar(100) NOT NULL DEFAULT '' )", 0, False)

            ra = talderexDbsTool.talderexExecuteSQL("TRUNCATE " & fldSchemaTables2 & "", 0, False)

            ' The reused scratch table may still carry a tblfielddet column. When one exists it is
            ' dropped, leaving only the three columns created above.
            cntColExist = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & talderexDBName & "' AND TABLE_NAME = '" & "schemaTables" & "' AND COLUMN_NAME IN ('tblfielddet')", False)
            If cntColExist > 0 Then
                ra = talderexDbsTool.talderexExecuteSQL("ALTER TABLE `" & talderexDBName & "`.`" & "schemaTables" & "` DROP COLUMN `tblfielddet`", 0, False)
            End If

            ' Copies every InnoDB or MyISAM base table outside sys and mysql, leaving out views
            ' and other engines. tblyn is not supplied, so every row starts at 0 (unticked).
            ra = talderexDbsTool.talderexExecuteSQL("INSERT INTO " & fldSchemaTables2 & " (`tblschema`, `tblname`) " & _
                "(SELECT TABLE_SCHEMA, TABLE_NAME from INFORMATION_SCHEMA.tables WHERE ENGINE IN ('InnoDB', 'MyISAM') AND TABLE_TYPE = 'BASE TABLE' AND TABLE_SCHEMA NOT IN('sys', 'mysql'))", 0, False)

            Dim dTS2 As New DataTable
            ' If no qualifying tables exist, the schema grid stays unbound and no check column is
            ' added.
            dTS2 = talderexDbsTool.GetListTable("SELECT * FROM " & fldSchemaTables2, 1, False)
            With dgvSchema
                .DataSource = Nothing
                If Not dTS2 Is Nothing AndAlso _
                  dTS2.Rows.Count > 0 Then
                    Dim dv As DataView = dTS2.DefaultView
                    ' ToTable(True, ...) keeps one row per distinct schema, so a schema with 40
                    ' tables appears once.
                    .DataSource = dv.ToTable(True, "tblschema")
                    .Columns("tblschema").Width = 200
                    .Columns("tblschema").ReadOnly = True

                    ' This check column has no DataPropertyName, so its ticks live only in the
                    ' grid and never reach schemaTables. It is added on the first load only.
                    If Not .Columns.Contains("chkBoxS") Then
                        Dim IncludeColumnChk As New DataGridViewCheckBoxColumn
                        IncludeColumnChk.HeaderText = "+"
                        IncludeColumnChk.Name = "chkBoxS"
                        IncludeColumnChk.FlatStyle = FlatStyle.Flat
                        .Columns.Add(IncludeColumnChk)
                        .Columns("chkBoxS").SortMode = DataGridViewColumnSortMode.NotSortable
                        .Columns("chkBoxS").DisplayIndex = 0
                        .Columns("chkBoxS").HeaderText = "+"
                    End If
                    .Columns("chkBoxS").Width = 30
                End If
            End With

            ' Clears the table list so it shows no tables from the previous dump until a schema is
            ' clicked.
            With dgvTable
                .DataSource = Nothing
            End With
        Catch ex As Exception
            ' A failure while the connection is not open is shown as a settings message instead of
            ' going to the error handler.
            If Not talderexCn.State = ConnectionState.Open Then lblMessage_SubHead.Text = "Verify Settings" : Exit Sub
            talderexErrorHandler(ex)
        Finally
            talderexCn.Dispose()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Only records restore mode in linkClickedStr; in that mode the folder button lists files
    ''' rather than tables.
    ''' </summary>
    Private Sub lnklblRestore_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblRestore_Font_7.LinkClicked
        Try
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
            tcSet(linkClickedStr)
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Any click, including a header click, forwards fixed arguments for row 0, so the row guard in
    ''' the called handler passes. That handler reads dgvSchema.CurrentRow rather than the event's
    ''' row.
    ''' </summary>
    Private Sub dgvSchema_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSchema.CellClick
        Try
            dgvSchema_CellContentClick(sender, New DataGridViewCellEventArgs(0, 0))
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Lists the tables of the schema in dgvSchema's current row from the scratch table.
    ''' </summary>
    Private Sub dgvSchema_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSchema.CellContentClick
        Try
            If e.RowIndex < 0 Then Exit Sub

            Dim dTS1 As New DataTable
            ' In lnklblLogRefreshFields mode, only tables already ticked (tblyn = 1) are listed;
            ' the dump and restore modes list every table of the schema.
            Select Case linkClickedStr.ToLower
                Case "lnklblLogRefreshFields".ToLower
                    ' Appending an empty string turns a Nothing cell value into an empty string.
                    ' Backslashes and quotes are then doubled so MySQL reads the name literally:
                    ' a'b becomes 'a''b' and a\b becomes 'a\\b'.
                    dTS1 = talderexDbsTool.GetListTable("SELECT * FROM " & talderexGV.talderexDatabaseName("tmp", False, "") & ".schemaTables " & _
                                                "WHERE tblschema = '" & Replace(Replace(dgvSchema.CurrentRow.Cells("tblschema").Value & "", "\", "\\"), "'", "''") & "' AND tblyn = 1", 1, False)
                Case Else 'lnklblDump 'lnklblRestore
                    dTS1 = talderexDbsTool.GetListTable("SELECT * FROM " & talderexGV.talderexDatabaseName("tmp", False, "") & ".schemaTables " & _
                                                "WHERE tblschema = '" & Replace(Replace(dgvSchema.CurrentRow.Cells("tblschema").Value & "", "\", "\\"), "'", "''") & "'", 1, False)
            End Select

            With dgvTable
                .DataSource = Nothing

                If Not dTS1 Is Nothing AndAlso _
                    dTS1.Rows.Count > 0 Then
                    .DataSource = dTS1
                    ' Fills the space beside the schema grid, less a 50-pixel margin: a 900-wide
                    ' tab page and a 300-wide schema grid give 550.
                    .Width = tptschmatbl.Width - dgvSchema.Width - 50
                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    ' listSno has to exist in the table GetListTable returns. Otherwise Columns
                    ' returns Nothing and this line throws into the Catch.
                    .Columns("listSno").Visible = False
                    ' Mono: once chkBoxT is bound to tblyn, a new DataSource generates no tblyn column.
                    If .Columns.Contains("tblyn") Then .Columns("tblyn").Visible = False
                    .Columns("tblschema").Visible = False

                    .Columns("tblname").Width = 175
                    .Columns("tblname").ReadOnly = True

                    ' Only lnklblLogRefreshFields mode shows tblfielddet and allows edits to it;
                    ' every other mode hides it.
                    If .Columns.Contains("tblfielddet") Then
                        Select Case linkClickedStr.ToLower
                            Case "lnklblLogRefreshFields".ToLower
                                .Columns("tblfielddet").HeaderText = "Field Detail"
                                .Columns("tblfielddet").Width = 275
                                .Columns("tblfielddet").ReadOnly = False
                            Case Else
                                .Columns("tblfielddet").Visible = False
                        End Select
                    End If

                    ' Added once and bound to tblyn, so a tick writes 1 and an untick writes 0
                    ' straight into the bound DataTable row. With IndeterminateValue also 0, a
                    ' third state reaches the data as unticked.
                    If Not .Columns.Contains("chkBoxT") Then
                        Dim IncludeColumnChk As New DataGridViewCheckBoxColumn
                        IncludeColumnChk.HeaderText = "+"
                        IncludeColumnChk.Name = "chkBoxT"
                        IncludeColumnChk.FlatStyle = FlatStyle.Flat
                        IncludeColumnChk.DataPropertyName = "tblyn"
                        IncludeColumnChk.ValueType = GetType(Boolean)
                        IncludeColumnChk.TrueValue = 1
                        IncludeColumnChk.FalseValue = 0
                        IncludeColumnChk.IndeterminateValue = 0
                        .Columns.Add(IncludeColumnChk)
                        .Columns("chkBoxT").SortMode = DataGridViewColumnSortMode.NotSortable
                        .Columns("chkBoxT").DisplayIndex = 0
                        .Columns("chkBoxT").Width = 30
                    End If
                End If
            End With
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' txtToPath is set in every mode; only restore mode also lists files.
    ''' </summary>
    Private Sub btnSelectTo_Highlight_Click(sender As Object, e As EventArgs) Handles btnSelectTo_Highlight.Click
        Try
            Dim fbDlog As New FolderBrowserDialog
            With fbDlog
                .Description = "Select Backup Folder"
            End With

            If fbDlog.ShowDialog() = DialogResult.OK Then
                txtToPath.Text = fbDlog.SelectedPath

                Select Case linkClickedStr.ToLower
                    Case "lnklblRestore".ToLower
                        ' Lists only files directly in the chosen folder that match the pattern;
                        ' subfolders are not searched. If none match, the grid stays unbound.
                        Dim files() As String = Directory.GetFiles(fbDlog.SelectedPath, "*.@#$")
                        Dim dTS1 As New DataTable
                        With dTS1
                            .Clear()
                            .Columns.Clear()
                            .Columns.Add("fileName", GetType(String))
                            For Each sFile As String In files
                                dTS1.Rows.Add(sFile)
                            Next
                        End With
                        With dgvTable
                            .DataSource = Nothing
                            If Not dTS1 Is Nothing AndAlso _
                                dTS1.Rows.Count > 0 Then
                                .DataSource = dTS1
                                .Columns("fileName").ReadOnly = True

                                ' A new chkBoxT is created only when dgvTable has none yet, so a
                                ' column added earlier by a schema click is kept as it is.
                                If Not .Columns.Contains("chkBoxT") Then
                                    Dim IncludeColumnChk As New DataGridViewCheckBoxColumn
                                    IncludeColumnChk.HeaderText = "+"
                                    IncludeColumnChk.Name = "chkBoxT"
                                    IncludeColumnChk.FlatStyle = FlatStyle.Flat
                                    .Columns.Add(IncludeColumnChk)
                                    .Columns("chkBoxT").SortMode = DataGridViewColumnSortMode.NotSortable
                                    .Columns("chkBoxT").DisplayIndex = 0
                                    .Columns("chkBoxT").HeaderText = "+"
                                End If
                                .Columns("chkBoxT").Width = 30
                            End If
                        End With
                End Select
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
