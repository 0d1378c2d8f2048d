' Both methods pull changes from a remote MySQL database into local databases, showing progress on
' pb1 and logging through rtbWrite. syncDeletedRecords_XXX reads delete markers from
' def_0003_sync_delete and removes the matching local rows. downloadRecords copies every row of
' each tracked table into the local database picked by the table-name prefix, using INSERT ... ON
' DUPLICATE KEY UPDATE. Each method opens its own connection from talderexGV.talderexDbsConnection
' and disposes it on both the success and error paths. On any exception a method logs it, calls
' talderexErrorHandler and returns False.
Imports System.Diagnostics.Process
Imports MySql.Data.MySqlClient
Imports MySqlBackup
Imports System.Security.Cryptography


Imports vallaDex.galreniaC

Imports renriZa.renriZaVariables
Imports renriZa.talderexDatabaseTools
Imports renriZa.talderexMySqlTools
Imports renriZa.talderexFileIOsTools
Imports renriZa.talderexISCPTools

Imports System.Xml.XPath
Imports System.Windows.Forms.ToolStripRenderMode
Imports System.Windows.Forms.Application

Imports Microsoft.Win32

Imports System.Threading.Thread


Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies remote delete markers locally. A marker is applied only when its row's updated_at is
    ''' not later than the marker's own updated_at.
    ''' </summary>
    Public Function syncDeletedRecords_XXX(
            ByVal update_flagOf As String) As Boolean

        Dim sqlCommand As MySqlCommand
        Dim dtblUpdates As DataTable
        Dim talderexMySqlConnection As MySqlConnection = Nothing

        Try
            sqlCommand = New MySqlCommand
            talderexMySqlConnection = talderexGV.talderexDbsConnection(False)

            talderexMySqlConnection.Open()
            sqlCommand.CommandText = ""
            sqlCommand.Connection = talderexMySqlConnection
            sqlCommand.CommandType = CommandType.Text

            Dim wCmdTxt As String = ""
            Dim DBName As String = ""
            dtblUpdates = New DataTable

            'get all the updates
            DBName = talderexGV.talderexDatabaseName("remote", False, "")

            ' The argument is escaped and compared as text, and Nothing is treated as an empty
            ' string. So only markers whose update_flag sorts after update_flagOf are read.
            wCmdTxt = "SELECT * from `" & DBName & "`.`def_0003_sync_delete` " &
                "WHERE update_flag > '" & MySqlHelper.EscapeString(If(update_flagOf, "")) & "'"
            dtblUpdates = talderexDbsTool.GetListTable(wCmdTxt, 1, False)
            pb1.Maximum = dtblUpdates.Rows.Count
            pb1.Value = 0

            For Each dr As DataRow In dtblUpdates.Rows
                ' The log entry uses the second underscore-separated part of the table name, so
                ' "def_0003_sync_delete" logs as "0003".
                rtbWrite(dr("fldtblname").ToString.Split("_")(1) & "-" &
                         dr("fldwhere") & ", ", False, False, "rtbLog")

                Dim fldwhere As String = ""
                Dim getfldwhere As String() = dr("fldwhere").ToString.Split(",")

                ' fldwhere holds comma-separated name=value pairs. For example, "id=5,branch=2"
                ' becomes id = '5' AND branch = '2' AND, with each name passed through
                ' QuoteIdentifier and each value escaped. A pair without "=" throws and ends the
                ' whole run through the Catch.
                For Each cflds In getfldwhere
                    fldwhere += QuoteIdentifier(cflds.Split("=")(0).Trim) & " = '" & MySqlHelper.EscapeString(cflds.Split("=")(1).Trim) & "' AND "
                Next

                ' Strips the trailing " AND " (five characters) left by the loop above.
                If fldwhere.Length > 0 Then fldwhere = fldwhere.Remove(fldwhere.Length - 5, 5)

                ' A Nothing result means no row matched the key, so the marker is skipped and left
                ' for a later run.
                Dim talderexSqlResult As String = talderexDbsTool.talderexScalarDataValue("updated_at", dr("fldtblname"), fldwhere, False)

                If talderexSqlResult Is Nothing Then
                    'has not been updated in the remote yet
                    Continue For
                Else
                    ' The local row is removed only if it has not been updated since the delete
                    ' was recorded, so newer edits survive.
                    If talderexSqlResult <= dr("updated_at") Then    'this test is debatable
                        'delete the record locally
                        '- update the update state
                        DBName = talderexGV.talderexDatabaseName(dr("fldtblname").ToString.Split("_")(0), False, "")

                        ' The table-name prefix before the first underscore selects the database.
                        ' For example, "inv_0010_items" is deleted from
                        ' talderexDatabaseName("inv", ...).
                        wCmdTxt = "delete from " & DBName & "." & QuoteIdentifier(dr("fldtblname").ToString) & " where " & fldwhere
                        sqlCommand.CommandText = wCmdTxt
                        ra = sqlCommand.ExecuteNonQuery

                        'update the tbl-delete-sync update state at the local db
                        DBName = talderexGV.talderexDatabaseName("def", False, "")
                        ' The marker's timestamp is copied into the local def database. The match
                        ' is on fldwhere text alone, so any local markers with the same key text
                        ' for other tables get the same stamp.
                        wCmdTxt = "update " & DBName & ".`def_0003_sync_delete` " &
                                    "SET updated_at = '" & CDate(dr("updated_at")).ToString("yyyy-MM-dd HH:mm:ss") & "' " &
                                    "WHERE fldwhere = '" & MySqlHelper.EscapeString(dr("fldwhere").ToString) & "'"

                        sqlCommand.CommandText = wCmdTxt
                        ra = sqlCommand.ExecuteNonQuery
                    End If

                    ' Progress only advances for markers that found a row, so pb1 may stop short
                    ' of its Maximum.
                    pb1.Value += 1
                End If
            Next

            sqlCommand = Nothing
            talderexMySqlConnection.Close()
            talderexMySqlConnection.Dispose()

            syncDeletedRecords_XXX = True

        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            talderexErrorHandler(ex)
            ' The Nothing check covers an exception thrown before the connection was created.
            If talderexMySqlConnection IsNot Nothing Then talderexMySqlConnection.Dispose()
            syncDeletedRecords_XXX = False
        End Try

    End Function

    ''' <summary>
    ''' Re-reads every row of each table listed in trackTblOf from the remote database and upserts
    ''' it locally, one statement per row.
    ''' </summary>
    Public Function downloadRecords(
            ByVal update_flagOf As String,
            ByVal trackTblOf As DataTable) As Boolean

        Dim newTable As New DataTable
        Dim talderexMySqlConnection As MySqlConnection = Nothing
        Try
            Dim sqlCommand As MySqlCommand

            Dim isSQLupdate, dbLocal As String
            Dim isSQLresult As Integer
            Dim CmdTxt, dbName, SqlCmdTxt As String

            talderexMySqlConnection = talderexGV.talderexDbsConnection(False)
            talderexMySqlConnection.Open()

            sqlCommand = New MySqlCommand
            sqlCommand.Connection = talderexMySqlConnection
            sqlCommand.CommandType = CommandType.Text

            isSQLresult = 0

            CmdTxt = "" : dbName = "" : dbLocal = "" : SqlCmdTxt = ""

            With trackTblOf
                For Each Row As DataRow In trackTblOf.Rows
                    ' These two tables are kept up to date elsewhere, so they are skipped here.
                    Select Case Row("fldtblname").ToString.ToLower
                        'These are updated using Insert Into ...on Duplicate...
                        Case "def_0001_sync_tables".ToLower,
                            "def_0002_sync_defaults".ToLower

                            Continue For
                    End Select

                    ' dbLocal holds the remote database name and is the source of the SELECT.
                    ' dbName is the local target chosen by the table prefix.
                    dbLocal = talderexGV.talderexDatabaseName("remote", False, "")

                    dbName = talderexGV.talderexDatabaseName(Row("fldtblname").Split("_")(0), False, "")
                    CmdTxt = "select * from " & dbLocal & "." & QuoteIdentifier(Row("fldtblname").ToString)

                    ' The whole table is fetched with no filter, so every row is rewritten on each
                    ' run.
                    newTable = talderexDbsTool.GetListTable(CmdTxt, 1, False)
                    isSQLupdate = String.Empty

                    SqlCmdTxt = ""
                    ' Progress is reset for each table and counts rows within that table only.
                    pb1.Maximum = newTable.Rows.Count
                    pb1.Value = 0
                    rtbWrite(Row("fldtblname").ToString.Split("_")(1) & "-" &
                             newTable.Rows.Count & ", ", False, False, "rtbLog")

                    For Each getRow As DataRow In newTable.Rows
                        isSQLupdate = String.Empty

                        'Write the SQL command to insert/update the record
                        Dim SqlDuplicate As String = ""

                        'determine which fields are up for insert/update
                        SqlCmdTxt =
                            "insert into `" & dbName & "`." & QuoteIdentifier(Row("fldtblname").ToString) & " ("
                        ' The insert column list leaves out ListSno, mautono, dautono and
                        ' cud_status. The value loop below skips the same four names, which keeps
                        ' columns and values aligned.
                        For Each col As DataColumn In newTable.Columns
                            Select Case col.ColumnName.ToLower
                                Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower,
                                    "cud_status".ToLower
                                    Continue For
                            End Select

                            SqlCmdTxt &= QuoteIdentifier(col.ColumnName) & ","
                        Next
                        SqlCmdTxt = SqlCmdTxt.TrimEnd(",") & ") values ("

                        ' Entries from dlistDBupdate for this table hold comma-separated fields.
                        ' Field 0 is a column name and field 3 equal to "true" marks it as a key.
                        ' Each entry needs at least four fields, or indexing throws.
                        Dim rpFiles As List(Of renriZa.talderexRAFiles) =
                            talderexGV.talderexListObject(dlistDBupdate, "=", "List",
                                     Row("fldtblname").ToString.Split("_")(1), Row("fldtblname"), "", "", "")

                        'gets the keys
                        Dim aKey() As String = {}
                        Dim KeyWhere As String = ""

                        For iListX As Integer = 0 To rpFiles.Count - 1
                            Dim wData As String = CType(rpFiles(iListX), renriZa.talderexRAFiles).fldValue
                            Dim talderexParams() As String = wData.Split(",")

                            If talderexParams(3).ToLower = "True".ToLower Then
                                ReDim Preserve aKey(UBound(aKey) + 1)
                                aKey(UBound(aKey)) = talderexParams(0)

                                ' Key values come from the current remote row.
                                KeyWhere &= QuoteIdentifier(talderexParams(0)) & " = '" & MySqlHelper.EscapeString(Convert.ToString(getRow(talderexParams(0)))) & "' AND "
                            End If
                        Next

                        If KeyWhere <> String.Empty Then KeyWhere = KeyWhere.Remove(KeyWhere.Length - 5, 5)

                        ReDim Preserve aKey(UBound(aKey) + 1)
                        aKey(UBound(aKey)) = "mautono".ToLower

                        ReDim Preserve aKey(UBound(aKey) + 1)
                        aKey(UBound(aKey)) = "dautono".ToLower

                        ReDim Preserve aKey(UBound(aKey) + 1)
                        aKey(UBound(aKey)) = "ListSno".ToLower

                        Dim bFound As Boolean = False

                        For Each col As DataColumn In newTable.Columns
                            isSQLupdate = ""
                            bFound = False

                            ' bFound marks key columns, which are written in the insert but kept
                            ' out of the update clause.
                            For iKey As Integer = 0 To aKey.Count - 1
                                If col.ColumnName.ToLower = aKey(iKey).ToLower Then
                                    bFound = True
                                    Exit For
                                End If
                            Next

                            Select Case col.ColumnName.ToLower
                                Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower,
                                    "cud_status".ToLower
                                    Continue For
                            End Select

                            ' The value text is chosen by the .NET type of the column. DateTime
                            ' and TimeSpan values go through scriptDateTimeValue.
                            Select Case col.DataType.Name.ToLower
                                Case "datetime".ToLower
                                    isSQLupdate = scriptDateTimeValue(getRow(col.ColumnName))
                                Case "timespan".ToLower
                                    isSQLupdate = scriptDateTimeValue(getRow(col.ColumnName))
                                Case "String".ToLower
                                    ' A null string is written into the DataRow itself as "", so
                                    ' it is inserted as an empty string, not NULL.
                                    If getRow(col.ColumnName) Is DBNull.Value Then
                                        getRow(col.ColumnName) = ""
                                    End If
                                    Dim txtNote As String =
                                        MySqlHelper.EscapeString(Convert.ToString(getRow(col.ColumnName)))

                                    isSQLupdate = "'" & txtNote & "'"

                                Case Else
                                    'Values that could be a string and need apostrophes
                                    If getRow(col.ColumnName) Is DBNull.Value Then
                                        getRow(col.ColumnName) = 0
                                    End If
                                    isSQLupdate = "'" & MySqlHelper.EscapeString(Convert.ToString(getRow(col.ColumnName))) & "'"

                            End Select

                            ' Only non-key columns are updated on a duplicate. With key id and
                            ' columns name and qty, the clause reads name = 'x', qty = '3'.
                            If bFound = False Then
                                SqlDuplicate &= QuoteIdentifier(col.ColumnName) & " = " & isSQLupdate & ", "
                            End If

                            SqlCmdTxt &= isSQLupdate & ","
                        Next

                        ' Removes the trailing comma and space left by each appended assignment.
                        SqlDuplicate = SqlDuplicate.TrimEnd(","c, " "c)

                        ' The finished statement looks like insert into `db`.tbl (id,name) values
                        ' ('1','x') ON DUPLICATE KEY UPDATE name = 'x';
                        SqlCmdTxt = SqlCmdTxt.TrimEnd(",") & ") ON DUPLICATE KEY UPDATE " & SqlDuplicate & ";"

                        sqlCommand.CommandText = SqlCmdTxt
                        ' Rows are upserted one at a time on the shared connection. The
                        ' affected-row count is stored but not checked.
                        isSQLresult = sqlCommand.ExecuteNonQuery

                        pb1.Value += 1
                    Next
                Next
            End With

            sqlCommand = Nothing
            talderexMySqlConnection.Close()
            talderexMySqlConnection.Dispose()

            downloadRecords = True

        Catch ex As Exception

            rtbWrite(ex.Message, True, True, "actlog")
            talderexErrorHandler(ex)
            ' As in the delete sync, the connection is disposed here because the normal close was
            ' skipped.
            If talderexMySqlConnection IsNot Nothing Then talderexMySqlConnection.Dispose()

            downloadRecords = False
        End Try

    End Function


End Class
