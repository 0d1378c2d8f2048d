' Applies staged sync data to the databases behind the dbSyncTool form. updateLocalRecords copies
' rows marked INSERT from the lsync database into each listed table, then overwrites rows marked
' UPDATE by joining on the table's key fields. The three delete routines read def_0003_sync_delete
' log rows and turn each fldwhere text into a quoted WHERE condition. verifyDeletedRecords may
' drop log entries, while syncDeletedRecords and mergeDeletedRecords delete matching records whose
' updated_at is older than the logged one. Each routine resets and steps pb1, writes to actlog
' through rtbWrite, checks syncCancel before every row, and returns False on cancel or on any
' exception, disposing the connection in Finally.
Imports System.Data
Imports System.Linq
Imports renriZa
Imports MySql.Data.MySqlClient
Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form


#Region "sync DEF tables"


    ''' <summary>
    ''' Each fldtblname must contain at least one underscore; the prefix before it names the target
    ''' database and the second part is what gets logged. A name without an underscore makes
    ''' Split("_")(1) throw, so the method returns False.
    ''' </summary>
    Public Function updateLocalRecords(ByVal dTableTables As System.Data.DataTable) As Boolean
        Dim cn As MySqlConnection = Nothing
        Try
            Dim cmd As New MySqlCommand
            Dim l_dbs As String
            Dim t_fields As String
            Dim l_rows As Integer
            cn = talderexGV.talderexDbsConnection(False)

            cn.Open()
            cmd.CommandText = ""
            cmd.Connection = cn
            cmd.CommandType = CommandType.Text
            Dim strsqlcmd As String = ""
            l_rows = 0
            l_dbs = ""
            t_fields = ""
            ' t_fields holds the lsync database name, which is the source side of both the INSERT
            ' and the UPDATE below.
            t_fields = talderexGV.talderexDatabaseName("lsync", False, "")
            pb1.Maximum = dTableTables.Rows.Count
            pb1.Value = 0
            For Each drow As DataRow In dTableTables.Rows
                If syncCancel() Then Return False
                logString = drow("fldtblname").ToString().Split("_")(1) & ", "
                rtbWrite(logString, False, False, "actlog")
                ' Tables with a def prefix are skipped, apart from the delete log itself. Because
                ' Continue For jumps past pb1.Value += 1, skipped tables do not advance the bar.
                If drow("fldtblname").ToString().Split("_")(0).ToLower = "def".ToLower Then
                    If drow("fldtblname").ToString() <> "def_0003_sync_delete" Then
                        Continue For
                    End If
                End If
                l_dbs = talderexGV.talderexDatabaseName(drow("fldtblname").ToString().Split("_")(0), False, "")
                '1. get the field with field key

                Dim _lstFldKy As List(Of talderexRAFiles) = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistDBupdate, "=", "List", _
                                              drow("fldtblname").ToString.Split("_")(1), CType(drow("fldtblname"), String), "", "", "")
                Dim allflds As String = ""

                Dim fldKy() As String = {}
                Dim fldSql As String = String.Empty
                ' Each fldValue is a comma list: item 0 is the field name and item 3 marks a key
                ' when it reads True in any case. For example, keys id and code give "t1.id =
                ' t2.id AND t1.code = t2.code" and allflds "id, code, ".
                For i As Integer = 0 To (_lstFldKy.Count - 1)
                    Dim _res() = _lstFldKy(i).fldValue.Split(",")
                    If _res(3).ToLower = "True".ToLower Then
                        ReDim Preserve fldKy(UBound(fldKy) + 1)
                        fldKy(UBound(fldKy)) = _res(0)
                        fldSql &= "t1." & _res(0) & " = " & "t2." & _res(0) & " AND "
                        allflds &= _res(0) & ", "
                    End If

                Next
                If fldSql <> String.Empty Then
                    ' This cuts exactly the five characters of the trailing " AND ". With no key
                    ' fields, fldSql stays empty.
                    fldSql = fldSql.Remove(fldSql.Length - 5, 5) 'remove last " AND "
                End If

                ' These three names are added after the key loop. They therefore never enter the
                ' join, and the column loop below leaves them out of both the copied list and the
                ' SET list.
                ReDim Preserve fldKy(UBound(fldKy) + 1)
                fldKy(UBound(fldKy)) = "mautono"
                ReDim Preserve fldKy(UBound(fldKy) + 1)
                fldKy(UBound(fldKy)) = "dautono"
                ReDim Preserve fldKy(UBound(fldKy) + 1)
                fldKy(UBound(fldKy)) = "cud_status"
                'distinguish between INSERT and UPDATE status

                Dim fldSqlUpdate As String = ""
                Dim dt_tbl As DataTable = schema_table(l_dbs, "columns", CType(drow("fldtblname"), String))
                Dim valueExists As Boolean = False
                ' Any column not in fldKy is appended. With keys id and code and columns id, code,
                ' name and mautono, the result is allflds "id, code, name" and fldSqlUpdate
                ' "t1.name = t2.name".
                For Each row As DataRow In dt_tbl.Rows
                    valueExists = False
                    For c As Integer = 0 To fldKy.Count - 1
                        If row(0).ToLower = fldKy(c).ToLower Then

                            valueExists = True

                            Exit For
                        End If
                    Next

                    If valueExists Then
                        Continue For
                    End If
                    allflds &= row(0) & ", "
                    fldSqlUpdate &= "t1." & row(0) & " = " & "t2." & row(0) & ", "

                Next
                ' TrimEnd drops the trailing ", " left by the loops.
                allflds = allflds.TrimEnd(","c, " "c)
                fldSqlUpdate = fldSqlUpdate.TrimEnd(","c, " "c)
                ' The same column list is used on both sides, so the source and target columns
                ' match by position.
                strsqlcmd = "insert into " & l_dbs & "." & drow("fldtblname") & " (" & allflds & ") " & "select " & allflds & " from " & t_fields & "." & drow("fldtblname") & " WHERE cud_status = 'INSERT'"
                cmd.CommandText = strsqlcmd
                l_rows = cmd.ExecuteNonQuery()

                ' Non-key columns of the target are overwritten from the lsync row that matches on
                ' every key field, restricted by the cud_status = 'UPDATE' condition. Key columns
                ' and the three excluded columns are not changed.
                strsqlcmd = "UPDATE " & l_dbs & "." & drow("fldtblname") & " t1 " _
                                      & "LEFT JOIN " & t_fields & "." & drow("fldtblname") & " t2 ON " & fldSql & " " _
                                      & "SET " & fldSqlUpdate & " WHERE cud_status = 'UPDATE'"
                cmd.CommandText = strsqlcmd
                l_rows = cmd.ExecuteNonQuery()
                pb1.Value += 1
            Next
            cmd = Nothing
            cn.Close()
            cn.Dispose()
            Return True
        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
            If cn IsNot Nothing Then cn.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' The log is read from the local def database. The lookup result for each entry decides
    ''' whether that entry is removed, and no records in the data tables are touched.
    ''' </summary>
    Public Function verifyDeletedRecords() As Boolean
        Dim cn As MySqlConnection = Nothing
        Try
            Dim cmd As New MySqlCommand
            Dim l_dbs As String
            Dim l_dataTable As DataTable
            Dim l_createTables As Boolean

            cn = talderexGV.talderexDbsConnection(False)

            cn.Open()
            cmd.CommandText = ""
            cmd.Connection = cn
            cmd.CommandType = CommandType.Text
            Dim strsqlcmd As String = ""
            l_dbs = ""
            l_dataTable = New DataTable()
            l_dbs = talderexGV.talderexDatabaseName("def", False, "")
            strsqlcmd = "SELECT * from `" & l_dbs & "`.`def_0003_sync_delete`"
            l_dataTable = talderexDbsTool.GetListTable(strsqlcmd, 1, False)
            pb1.Maximum = l_dataTable.Rows.Count
            pb1.Value = 0

            l_createTables = False
            For Each drow As DataRow In l_dataTable.Rows
                If syncCancel() Then Return False
                Dim mywhere As String = ""
                ' fldwhere "a=1,b=x" becomes "`a` = '1' AND `b` = 'x'". Only the text between the
                ' first and second "=" is kept as the value. An empty fldwhere, or an item without
                ' "=", makes Split("=")(1) throw, so the method returns False.
                Dim fldSql() As String = drow("fldwhere").ToString.Split(",")

                For Each item As String In fldSql
                    mywhere &= quoteIdentifier(item.Split("=")(0).Trim) & " = '" & MySqlHelper.EscapeString(item.Split("=")(1).Trim) & "' AND "
                Next
                If mywhere.Length > 0 Then
                    mywhere = mywhere.Remove(mywhere.Length - 5, 5) 'remove last " AND "
                End If

                ' The lookup selects "1" from fldtblname under the built condition, and its result
                ' is converted to Boolean. The table name is passed without a database prefix.
                l_createTables = talderexDbsTool.talderexScalarDataValue("1", drow("fldtblname"), mywhere, False)
                If l_createTables Then
                    ' The delete matches on the fldwhere text alone, so every log row with the
                    ' same fldwhere is removed, whatever its fldtblname.
                    strsqlcmd = "delete from `" & l_dbs & "`.`def_0003_sync_delete` where fldwhere = @fldwhere"
                    cmd.CommandText = strsqlcmd
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@fldwhere", drow("fldwhere"))
                    ra = cmd.ExecuteNonQuery()
                End If
                pb1.Value += 1
            Next
            cmd = Nothing
            cn.Close()
            cn.Dispose()
            Return True
        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
            If cn IsNot Nothing Then cn.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' remoteServerOf selects one server for the connection, the log database, the target database
    ''' and the lookups, so every delete runs on the same server the log was read from.
    ''' </summary>
    Public Function syncDeletedRecords(update_flagOf As String, Optional remoteServerOf As Boolean = False) As Boolean
        Dim cn As MySqlConnection = Nothing
        Try
            Dim cmd As New MySqlCommand
            Dim l_dbs As String
            Dim l_dataTable As DataTable

            cn = talderexGV.talderexDbsConnection(remoteServerOf)

            cn.Open()
            cmd.CommandText = ""
            cmd.Connection = cn
            cmd.CommandType = CommandType.Text
            Dim strsqlcmd As String = ""

            l_dbs = ""
            l_dataTable = New DataTable()
            l_dbs = talderexGV.talderexDatabaseName("def", remoteServerOf, "")
            ' Only entries logged after update_flagOf are read. The flag is escaped and inserted
            ' as a quoted literal.
            strsqlcmd = "SELECT * from `" & l_dbs & "`.`def_0003_sync_delete` WHERE updated_at > '" & MySqlHelper.EscapeString(update_flagOf) & "'"
            l_dataTable = talderexDbsTool.GetListTable(strsqlcmd, 1, remoteServerOf)
            pb1.Maximum = l_dataTable.Rows.Count
            pb1.Value = 0


            For Each drow As DataRow In l_dataTable.Rows
                If syncCancel() Then Return False
                logString = drow("fldtblname").ToString().Split("_")(1) & "-" & drow("fldwhere") & ", "
                rtbWrite(logString, False, False, "actlog")
                Dim mywhere As String = ""
                Dim fldSql() As String = drow("fldwhere").ToString.Split(",")

                For Each item As String In fldSql
                    mywhere &= quoteIdentifier(item.Split("=")(0).Trim) & " = '" & MySqlHelper.EscapeString(item.Split("=")(1).Trim) & "' AND "
                Next
                If mywhere.Length > 0 Then
                    mywhere = mywhere.Remove(mywhere.Length - 5, 5) 'remove last " AND "
                End If

                ' The target database comes from the table prefix, on the server that the log was read from.
                l_dbs = talderexGV.talderexDatabaseName(drow("fldtblname").ToString().Split("_")(0), remoteServerOf, "")
                Dim delupdatedt As String = talderexDbsTool.talderexScalarDataValue("updated_at", l_dbs & "." & drow("fldtblname"), mywhere, remoteServerOf)
                ' When the lookup returns Nothing, the entry is skipped without advancing pb1.
                If delupdatedt Is Nothing Then
                    Continue For
                End If


                ' A record is deleted only if its updated_at is earlier than the log entry's. A
                ' record updated at 10:00 with a delete logged at 10:05 is removed, while one
                ' updated again at 10:10 is kept.
                If delupdatedt < drow("updated_at") Then
                    strsqlcmd = "delete from " & quoteIdentifier(l_dbs) & "." & quoteIdentifier(drow("fldtblname").ToString()) & " where " & mywhere
                    cmd.CommandText = strsqlcmd
                    ra = cmd.ExecuteNonQuery()

                End If
                pb1.Value += 1

            Next
            cmd = Nothing
            cn.Close()
            cn.Dispose()
            Return True
        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
            If cn IsNot Nothing Then cn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Runs the same age-checked delete as syncDeletedRecords, but over the lsync and rsync
    ''' databases on the local server. Each database's own def_0003_sync_delete drives deletes in
    ''' that same database.
    ''' </summary>
    Public Function mergeDeletedRecords() As Boolean
        Dim cn As MySqlConnection = Nothing
        Try
            Dim cmd As New MySqlCommand
            Dim l_dbs As String
            Dim l_dataTable As DataTable

            cn = talderexGV.talderexDbsConnection(False)

            cn.Open()
            cmd.CommandText = ""
            cmd.Connection = cn
            cmd.CommandType = CommandType.Text
            Dim strsqlcmd As String = ""

            l_dbs = ""
            l_dataTable = New DataTable()
            ' Pass 0 handles lsync and pass 1 handles rsync. pb1 is reset for each pass, so the
            ' bar shows only the current database's progress.
            For i = 0 To 1

                Select Case i
                    Case 0
                        l_dbs = talderexGV.talderexDatabaseName("lsync", False, "")
                    Case 1
                        l_dbs = talderexGV.talderexDatabaseName("rsync", False, "")
                End Select
                strsqlcmd = "SELECT * from `" & l_dbs & "`.`def_0003_sync_delete`"
                l_dataTable = talderexDbsTool.GetListTable(strsqlcmd, 1, False)
                pb1.Maximum = l_dataTable.Rows.Count
                pb1.Value = 0


                For Each drow As DataRow In l_dataTable.Rows
                    If syncCancel() Then Return False
                    logString = drow("fldtblname").ToString().Split("_")(1) & "-" & drow("fldwhere") & ", "
                    rtbWrite(logString, False, False, "actlog")
                    Dim mywhere As String = ""
                    Dim fldSql() As String = drow("fldwhere").ToString.Split(",")

                    For Each item As String In fldSql
                        mywhere &= quoteIdentifier(item.Split("=")(0).Trim) & " = '" & MySqlHelper.EscapeString(item.Split("=")(1).Trim) & "' AND "
                    Next
                    If mywhere.Length > 0 Then
                        mywhere = mywhere.Remove(mywhere.Length - 5, 5) 'remove last " AND "
                    End If

                    ' The table is qualified with the lsync or rsync name of the current pass, not
                    ' with the table's prefix database.
                    Dim delupdatedt As String = talderexDbsTool.talderexScalarDataValue("updated_at", l_dbs & "." & drow("fldtblname"), mywhere, False)
                    If delupdatedt Is Nothing Then
                        Continue For
                    End If
                    If delupdatedt < drow("updated_at") Then
                        strsqlcmd = "delete from " & quoteIdentifier(l_dbs) & "." & quoteIdentifier(drow("fldtblname").ToString()) & " where " & mywhere
                        cmd.CommandText = strsqlcmd
                        ra = cmd.ExecuteNonQuery()
                    End If
                    pb1.Value += 1

                Next
            Next
            cmd = Nothing

            cn.Close()
            cn.Dispose()
            Return True
        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
            If cn IsNot Nothing Then cn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Wraps a name in backticks and doubles any backtick inside it, so a`b becomes `a``b`. Callers
    ''' quote each part of db.table separately.
    ''' </summary>
    Private Shared Function quoteIdentifier(ByVal name As String) As String
        Return "`" & name.Replace("`", "``") & "`"
    End Function

    ''' <summary>
    ''' A date or time column's value as the sync scripts write it: NULL for a null value, a
    ''' date-time as 'yyyy-MM-dd HH:mm:ss', a time span by its ToString, e.g. '01:30:00'.
    ''' </summary>
    Private Shared Function scriptDateTimeValue(ByVal value As Object) As String
        If value Is DBNull.Value Then Return "NULL"
        ' TimeSpan.ToString writes days before the time when present, so one day and two hours
        ' becomes '1.02:00:00'.
        If TypeOf value Is TimeSpan Then Return "'" & value.ToString & "'"
        ' Fractional seconds are dropped, so 10:15:30.750 is written as 10:15:30. A value that
        ' CDate cannot convert throws an InvalidCastException.
        Return "'" & CDate(value).ToString("yyyy-MM-dd HH:mm:ss") & "'"
    End Function

#End Region

End Class
