' Rebuilds one MySQL schema from the tables of several source schemas, and handles three link
' clicks on the talderexDBUpdate form. CreateSingleDatabase opens a connection from talderexGV and
' drops and recreates the target. For each source it reads a table list and a partition list
' through dbsUtil.schema_table, then clones each kept table, optionally with its rows, and adjusts
' columns and indexes according to which database the target is. SqlQuoteIdentifier and
' SqlQuoteLiteral build every name and literal spliced into those statements. The link handlers
' share the form field linkClickedStr and FolderBrowserDialog1, and pass the chosen folder to log
' and sync-tracking script routines.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Data.DataTable
Imports renriZa
Imports renriZa.renriZaVariables
Imports vallaDex.vallaDexVariables
Imports vallaDex.vallaDexFunctions
Imports Microsoft.VisualBasic.FileIO

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Drops and recreates the target schema, then copies the table structures of every database in
    ''' dbsArray into it. Any existing content of dbname is lost. The function always returns
    ''' Nothing, and any error goes to talderexErrorHandler.
    ''' </summary>
    Public Function CreateSingleDatabase(ByVal dbname As String, ByVal dbsArray As String(), Optional ByVal PartitionFlag As Boolean = False, Optional ByVal syncDefaultTblFlag As Boolean = False, Optional ByVal inserData As Boolean = False)
        Dim conn As MySqlConnection = Nothing
        Try

            conn = talderexGV.talderexDbsConnection(False)
            conn.Open()

            Dim _command As New MySqlCommand
            _command.Connection = conn
            _command.CommandType = CommandType.Text

            Dim myResults As Integer = 0
            Dim dt As New DataTable
            Dim dtPartition As New DataTable
            Dim tblCmdStr As String = ""

            ' The connection is already open here, so on this early return the Finally block is
            ' what closes it. An empty dbname returns before anything is dropped; a Nothing dbname
            ' throws on .Length and goes to talderexErrorHandler.
            If dbname.Length <= 0 Then Return Nothing


            ' Any exception after this drop stops the whole method, so the target is left holding
            ' only the tables created so far.
            tblCmdStr = "DROP schema IF EXISTS " & SqlQuoteIdentifier(dbname)
            _command.CommandText = tblCmdStr
            myResults = _command.ExecuteNonQuery

            tblCmdStr = "create schema " & SqlQuoteIdentifier(dbname)
            _command.CommandText = tblCmdStr
            myResults = _command.ExecuteNonQuery


            ' All sources share one command object and run in array order. A table name already
            ' created from an earlier source makes CREATE TABLE fail, because MySQL refuses an
            ' existing table, and that aborts every remaining table.
            For i = 0 To dbsArray.Length - 1
                ' In the tables list, row(1) is used as the source schema and row(2) as the table
                ' name. dtPartition is fetched once per source and searched once per table below.
                dt = dbsUtil.schema_table(dbsArray(i), "tables", "")
                dtPartition = dbsUtil.schema_table(dbsArray(i), "partition", "")
                ' The bar is reset for each source, so it shows progress within the current source
                ' only.
                pb2.Maximum = dt.Rows.Count
                pb2.Value = 0

                For Each row As DataRow In dt.Rows
                    ' GoTo proceed jumps to the end of the loop body, acting as Continue For.
                    ' Every name test lower-cases both sides, so matching ignores case. The six
                    ' aging tables are skipped only when they come from
                    ' srv_01_mjl_talderex_curr_jnl; tables with the same names in other sources
                    ' are still copied.
                    If row(1).ToString.ToLower = "srv_01_mjl_talderex_curr_jnl".ToLower Then
                        Select Case row(2).ToString.ToLower
                            Case "mjl_01_debtoraging".ToLower, "mjl_01_debtoragingdiscount".ToLower, _
                            "mjl_02_creditoraging".ToLower, "mjl_02_creditoragingdiscount".ToLower, _
                            "mjl_03_employeeaging".ToLower, "mjl_03_employeeagingdiscount".ToLower
                                GoTo proceed
                        End Select
                    End If

                    ' The two hold tables are skipped whatever source schema they come from.
                    If row(2).ToString.ToLower = "trd_24h_posinvoicehold_det".ToLower OrElse row(2).ToString.ToLower = "trd_24h_posinvoicehold_mst".ToLower Then
                        GoTo proceed
                    End If

                    ' Unless syncDefaultTblFlag is set, both sync tables are left out entirely.
                    ' When it is set they are created, and the ElseIf below fills only
                    ' def_0001_sync_tables.
                    If Not syncDefaultTblFlag Then
                        Select Case row(2).ToString.ToLower
                            Case "def_0001_sync_tables".ToLower, "def_0002_sync_defaults".ToLower
                                GoTo proceed
                        End Select
                    End If

                    ' CREATE TABLE ... LIKE copies the column and index definitions without any
                    ' rows, so copying data is a separate step below.
                    tblCmdStr = "create TABLE " & SqlQuoteIdentifier(dbname) & "." & SqlQuoteIdentifier(row(2)) & " like " & SqlQuoteIdentifier(row(1)) & "." & SqlQuoteIdentifier(row(2))
                    _command.CommandText = tblCmdStr
                    myResults = _command.ExecuteNonQuery

                    If inserData Then
                        Dim PartitionStr As String = String.Empty

                        If Not dtPartition Is Nothing AndAlso dtPartition.Rows.Count > 0 Then
                            ' A table counts as partitioned if any row of the source's partition
                            ' list has its TABLE_NAME, whatever the schema. In that case only
                            ' partition pcurrent is copied: a listed table orders from schema s
                            ' into t runs INSERT INTO `t`.`orders` SELECT * FROM `s`.`orders`
                            ' PARTITION (`pcurrent`).
                            If dtPartition.Select("TABLE_NAME = '" & row(2) & "'").FirstOrDefault IsNot Nothing Then
                                PartitionStr = " PARTITION (`pcurrent`)"
                            End If
                        End If

                        ' SELECT * works because the target was just created LIKE the source, so
                        ' the columns match in number and order. For the same reason this insert
                        ' must run before the cud_status column is added below.
                        tblCmdStr = "INSERT INTO " & SqlQuoteIdentifier(dbname) & "." & SqlQuoteIdentifier(row(2)) & " SELECT * FROM " & SqlQuoteIdentifier(row(1)) & "." & SqlQuoteIdentifier(row(2)) & PartitionStr
                        _command.CommandText = tblCmdStr
                        myResults = _command.ExecuteNonQuery
                    ElseIf syncDefaultTblFlag Then
                        Select Case row(2).ToString.ToLower
                            Case "def_0001_sync_tables".ToLower
                                tblCmdStr = "INSERT INTO " & SqlQuoteIdentifier(dbname) & "." & SqlQuoteIdentifier(row(2)) & " SELECT * FROM " & SqlQuoteIdentifier(row(1)) & "." & SqlQuoteIdentifier(row(2))
                                _command.CommandText = tblCmdStr
                                myResults = _command.ExecuteNonQuery
                        End Select
                    End If


                    'create cud index
                    Select Case dbname
                        ' Only when the target is the lsync or rsync database does each table gain
                        ' a NOT NULL cud_status column and an index on it. Rows already copied
                        ' above take the default 'NIL'.
                        Case talderexGV.talderexDatabaseName("lsync", False, ""), talderexGV.talderexDatabaseName("rsync", False, "")
                            tblCmdStr = "ALTER TABLE " & SqlQuoteIdentifier(dbname) & "." & SqlQuoteIdentifier(row(2)) & " " & _
                                        "ADD COLUMN `cud_status` VARCHAR(20) NOT NULL DEFAULT 'NIL'," & _
                                        "ADD INDEX `ind_status` (`cud_status` ASC)"
                            _command.CommandText = tblCmdStr
                            myResults = _command.ExecuteNonQuery

                    End Select


                    'remove unique index on autono columns
                    Dim dtIndex As DataTable = Nothing
                    Select Case dbname
                        ' Only when the target equals the name in tbSingleDBName is each unique
                        ' index that includes mautono or dautono found in
                        ' INFORMATION_SCHEMA.STATISTICS and dropped. The lookup has to follow
                        ' CREATE TABLE, because the indexes it finds are the ones LIKE copied.
                        ' SqlQuoteLiteral is used here because these values sit inside quotes, not
                        ' backticks.
                        Case tbSingleDBName.Text
                            dtIndex = talderexDbsTool.GetListTable("SELECT INDEX_NAME FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = " & SqlQuoteLiteral(dbname) & " AND TABLE_NAME = " & SqlQuoteLiteral(row(2)) & " AND NON_UNIQUE = 0 AND " & _
"COLUMN_NAME IN ('mautono', 'dautono')", 1, False)

                            If Not dtIndex Is Nothing AndAlso dtIndex.Rows.Count > 0 Then
                                For Each dr As DataRow In dtIndex.Rows
                                    tblCmdStr = "ALTER TABLE " & SqlQuoteIdentifier(dbname) & "." & SqlQuoteIdentifier(row(2)) & " DROP INDEX " & SqlQuoteIdentifier(dr("INDEX_NAME"))
                                    _command.CommandText = tblCmdStr
                                    myResults = _command.ExecuteNonQuery

                                Next
                            End If
                    End Select


                    ' This line is reached only for tables that were processed, so pb2 ends below
                    ' Maximum whenever a table was skipped.
                    Me.pb2.Value += 1
proceed:
                Next
            Next

            If PartitionFlag Then
                ' With PartitionFlag set, the target's own partition list is read after every copy
                ' is done, and each listed table has its partitioning removed while keeping its
                ' rows. Here row(0) is the table name, unlike row(2) in the source lists.
                dt = dbsUtil.schema_table(dbname, "partition", "")
                pb2.Value = 0
                pb2.Maximum = dt.Rows.Count

                For Each row As DataRow In dt.Rows
                    tblCmdStr = "ALTER TABLE " & SqlQuoteIdentifier(dbname) & "." & SqlQuoteIdentifier(row(0)) & " REMOVE PARTITIONING"
                    _command.CommandText = tblCmdStr
                    myResults = _command.ExecuteNonQuery
                    pb2.Value += 1
                Next
            End If

            _command = Nothing
            conn.Close()

            Return Nothing
        Catch ex As Exception
            ' The error is reported and not rethrown, so a caller cannot tell success from failure
            ' by the return value.
            talderexErrorHandler(ex)
            Return Nothing
        Finally
            If conn IsNot Nothing Then conn.Close()
        End Try
    End Function

    Private Shared Function SqlQuoteIdentifier(ByVal name As Object) As String
        ' Backticks inside the name are doubled so it stays a single identifier: a`b becomes
        ' `a``b`. The Object parameter accepts DataRow values directly.
        Return "`" & Convert.ToString(name).Replace("`", "``") & "`"
    End Function

    Private Shared Function SqlQuoteLiteral(ByVal value As Object) As String
        ' Backslashes are doubled before quotes are, so MySQL's default backslash escaping still
        ' reads the text literally: it's becomes 'it''s' and a\b becomes 'a\\b'.
        Return "'" & Convert.ToString(value).Replace("\", "\\").Replace("'", "''") & "'"
    End Function

    Private Sub lnklblLogSettings_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblLogSettings_Font_7.LinkClicked
        Try
            ' The dump link's handler runs first, with lnklblDump_Font_7 as sender and a link
            ' spanning this label's text. Only afterwards is linkClickedStr set from this label,
            ' so tcSet gets this label's prefix: the name up to the first underscore, e.g.
            ' lnklblLogSettings from lnklblLogSettings_Font_7.
            lnklblDump_LinkClicked(lnklblDump_Font_7, New System.Windows.Forms.LinkLabelLinkClickedEventArgs(New System.Windows.Forms.LinkLabel.Link(0, sender.Text.Length)))
            linkClickedStr = CType(sender, Windows.Forms.LinkLabel).Name.Split("_")(0)

            tcSet(linkClickedStr)

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub lnklblLogTrigger_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblLogTrigger_Font_7.LinkClicked
        Try
            linkClickedStr = CType(sender, Windows.Forms.LinkLabel).Name.Split("_")(0)
            ' linkClickedStr is set even when the dialog is cancelled. Unlike the other two
            ' handlers, this one never calls tcSet.
            If Not FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then Exit Sub

            Dim galreniaDbLog As New galreniaDatabaseLog

            ' The database to log comes from tbLogDBName, and the output folder comes from the
            ' dialog.
            galreniaDbLog.logDBTrigger(tbLogDBName.Text, FolderBrowserDialog1.SelectedPath)

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub lnklblSynckTracking_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblSynckTracking_Font_7.LinkClicked
        Try


            ' Nothing runs, not even tcSet, unless a folder is chosen, and every script below is
            ' written to that same folder.
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
                linkClickedStr = CType(sender, Windows.Forms.LinkLabel).Name.Split("_")(0)
                tcSet(linkClickedStr)


                ' The def database is scripted for every version. The three Select Case blocks
                ' after it are independent, so one versionName can add databases from each: TL
                ' adds acc and mst, skips the second block, then adds cnt.
                scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("def", False, ""), FolderBrowserDialog1.SelectedPath)

                Select Case galreniaDictionary("versionName")
                    Case "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("acc", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("mst", False, ""), FolderBrowserDialog1.SelectedPath)
                End Select

                Select Case galreniaDictionary("versionName")
                    ' ST, TL and TS are in the first list but not in this one, so they get acc and
                    ' mst without prd and trd.
                    Case "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("prd", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("trd", False, ""), FolderBrowserDialog1.SelectedPath)
                End Select

                Select Case galreniaDictionary("versionName")
                    ' XX scripts every database named in the single-version cases below, while AM
                    ' reaches only this block.
                    Case "AM", "SV"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("svc", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "CC"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("clc", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "DC"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("doc", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "DN"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("del", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "MC"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("ctv", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "OP"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("opt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "RT"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("rst", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "SR"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("srl", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "TL"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("cnt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "TT"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("tpt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "TX"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("txt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "ZB"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("13616", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "XX"
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("clc", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("doc", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("del", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("cnt", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("ctv", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("opt", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("rst", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("srl", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("svc", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("tpt", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("txt", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptSyncTrackingTrigger(talderexGV.talderexDatabaseName("13616", False, ""), FolderBrowserDialog1.SelectedPath)

                End Select

                ' The mjl database uses scriptSyncTrackingMJL instead of the trigger script. It
                ' runs last for every version, before the completion message goes to rtbLog.
                scriptSyncTrackingMJL(talderexGV.talderexDatabaseName("mjl", False, ""), FolderBrowserDialog1.SelectedPath)
                rtbWrite("Completed!", True, True, "rtbLog") : rtbLog.Refresh()

            End If


        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

End Class
