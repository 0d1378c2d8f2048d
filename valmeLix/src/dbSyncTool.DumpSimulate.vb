Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Security.Permissions
Imports renriZa
Imports renriZa.renriZaVariables
Imports renriZa.talderexTableTools
Imports renriZa.talderexCRUDtags

Imports MySql.Data.MySqlClient

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one .sql script per synced table holding every row changed after update_flagOf. Each
    ''' row becomes an UPDATE keyed on the table's flagged columns, followed by an INSERT ... ON
    ''' DUPLICATE KEY UPDATE carrying the same values. Returns True when all tables are written and
    ''' False after logging any exception.
    ''' </summary>
    Public Function dump_simulateRecords(ByVal update_flagOf As String) As Boolean
        Dim talderexRet_dt As New DataTable
        Dim my_talderexDbsConnection As MySqlConnection = Nothing
        Try
            Dim msqlcmd As MySqlCommand
            Dim ckDbs As String
            Dim frDbs As String
            Dim toDbs As String
            Dim fileName As String

            Dim sqlcmdline As String

            Dim talderexTable_dt As DataTable
            Dim talderexTableInfo As String
            Dim delTableInfo As String
            Dim tableFile As String
            Dim streamWout As IO.StreamWriter
            Dim fieldValue As String

            ' The connection is opened and bound to a command, but rows are read through
            ' talderexDbsTool.GetListTable.
            my_talderexDbsConnection = talderexGV.talderexDbsConnection(False)
            my_talderexDbsConnection.Open()
            msqlcmd = New MySqlCommand

            msqlcmd.Connection = my_talderexDbsConnection
            msqlcmd.CommandType = CommandType.Text

            Dim tableCounter As Integer = 0
            sqlcmdline = ""
            toDbs = ""
            frDbs = ""
            ckDbs = ""
            fileName = String.Empty
            ' The output folder is the lower-cased server path plus "ipdatasync/", the configured
            ' client upload folder and "dumpexportrsync/"; only the server path part is
            ' lower-cased. FileMode.Create below needs this folder to exist.
            fileName = fileName & talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"

            fileName = fileName & "ipdatasync/"
            '== let's make file name

            fileName = fileName & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & "/"
            fileName = fileName & "dumpexportrsync/"

            ' The def_0001_sync_tables catalogue lists, in its fldtblname column, the tables to
            ' dump.
            sqlcmdline = "select * from " & talderexGV.talderexDatabaseName("def", False, "") & ".def_0001_sync_tables"
            talderexTable_dt = talderexDbsTool.GetListTable(sqlcmdline, 1, False)
            logString = "Prepare Files to Export"
            rtbWrite(logString, False, True, "actlog")

            For Each talderexTableInfo_dr As DataRow In talderexTable_dt.Rows
                Select Case talderexTableInfo_dr("fldtblname").ToString.ToLower
                    ' The hold-invoice tables and the two sync bookkeeping tables are never
                    ' dumped.
                    Case "trd_24h_posinvoicehold_det".ToLower, "trd_24h_posinvoicehold_mst".ToLower, "def_0001_sync_tables".ToLower, "def_0002_sync_defaults".ToLower
                        Continue For
                End Select

                ' The database is resolved from the table-name prefix before the first underscore,
                ' so "trd_x" resolves through "trd". Source and target names are resolved the same
                ' way.
                frDbs = talderexGV.talderexDatabaseName(talderexTableInfo_dr("fldtblname").Split("_")(0), False, "")
                toDbs = talderexGV.talderexDatabaseName(talderexTableInfo_dr("fldtblname").Split("_")(0), False, "")

                ' Backslashes are doubled before quotes are doubled, so the added characters are
                ' not escaped again. Only rows with updated_at strictly after the mark are taken.
                sqlcmdline = "select * from " & frDbs & "." & talderexTableInfo_dr("fldtblname") & " WHERE updated_at > '" & Replace(Replace(update_flagOf, "\", "\\"), "'", "''") & "'"
                talderexRet_dt = talderexDbsTool.GetListTable(sqlcmdline, 1, False)
                ' Tables with no changed rows produce no file, so any earlier file for that table
                ' is left as it was.
                If talderexRet_dt Is Nothing Or talderexRet_dt.Rows.Count = 0 Then Continue For

                talderexTableInfo = String.Empty
                delTableInfo = ""

                pb1.Maximum = talderexRet_dt.Rows.Count
                pb1.Value = 0

                ' The log text uses the second underscore-separated segment. A table name with no
                ' underscore throws here, and the Catch ends the whole run with False.
                logString = talderexTableInfo_dr("fldtblname").ToString.Split("_")(1) & "-" & talderexRet_dt.Rows.Count & ", "
                rtbWrite(logString, False, False, "actlog")

                tableFile = My.Computer.FileSystem.CombinePath(fileName, talderexTableInfo_dr("fldtblname") & ".sql")
                ' FileMode.Create truncates an existing file, so each run replaces the table's
                ' script rather than appending to it.
                streamWout = New IO.StreamWriter(IO.File.Open(tableFile, IO.FileMode.Create))
                Using streamWout
                    For Each talderexTableRow_dr As DataRow In talderexRet_dt.Rows
                        talderexTableInfo = String.Empty
                        fieldValue = ""
                        ' The delimiter line is repeated for every row, and that row's UPDATE and
                        ' INSERT are each terminated with "$$".
                        streamWout.WriteLine("DELIMITER $$")
                        delTableInfo = "insert into `" & toDbs & "`.`" & talderexTableInfo_dr("fldtblname") & "` ("
                        For Each dtColumn As DataColumn In talderexRet_dt.Columns
                            Select Case dtColumn.ColumnName.ToLower
                                ' The four bookkeeping columns are left out of the column list.
                                ' The value loop below skips the same names in the same column
                                ' order, which keeps names and values aligned.
                                Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower, "cud_status".ToLower

                                Case Else
                                    delTableInfo = delTableInfo & dtColumn.ColumnName & ","
                            End Select
                        Next
                        delTableInfo = delTableInfo.TrimEnd(",") & ") values ("


                        ' Key columns come from the dlistDBupdate entries for this table. Each
                        ' fldValue is comma separated: item 0 is the column name, and item 3 equal
                        ' to "true" in any case marks it as a key.
                        Dim syncBySpecialKey As List(Of renriZa.talderexRAFiles) = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistDBupdate, "=", "List", talderexTableInfo_dr("fldtblname").ToString.Split("_")(1), talderexTableInfo_dr("fldtblname"), "", "", "")

                        Dim keyChk() As String = {}
                        Dim keyValue As String = ""

                        For counter As Integer = 0 To syncBySpecialKey.Count - 1
                            Dim tmpStr() As String = syncBySpecialKey(counter).fldValue.Split(",")
                            If tmpStr(3).ToLower = "True".ToLower Then
                                ReDim Preserve keyChk(UBound(keyChk) + 1)
                                keyChk(UBound(keyChk)) = tmpStr(0)
                                ' Each key adds "col = 'value' AND ". For keys id = 7 and branch =
                                ' B, the result after trimming is "id = '7' AND branch = 'B'".
                                keyValue = keyValue & tmpStr(0) & " = '" & MySqlHelper.EscapeString("" & talderexTableRow_dr(tmpStr(0))) & "' AND "
                            End If
                        Next

                        If keyValue <> String.Empty Then
                            ' Removes the trailing " AND ", which is exactly five characters.
                            keyValue = keyValue.Remove(keyValue.Length - 5, 5)
                        End If


                        ' Key columns and the four bookkeeping columns are gathered here so they
                        ' stay out of the SET list, leaving keys unchanged on update.
                        ReDim Preserve keyChk(UBound(keyChk) + 1)
                        keyChk(UBound(keyChk)) = "mautono".ToLower
                        ReDim Preserve keyChk(UBound(keyChk) + 1)
                        keyChk(UBound(keyChk)) = "dautono".ToLower
                        ReDim Preserve keyChk(UBound(keyChk) + 1)
                        keyChk(UBound(keyChk)) = "ListSno".ToLower
                        ReDim Preserve keyChk(UBound(keyChk) + 1)
                        keyChk(UBound(keyChk)) = "cud_status".ToLower

                        Dim checkNEWflag As Boolean = False
                        For Each dtColumn As DataColumn In talderexRet_dt.Columns
                            fieldValue = ""
                            checkNEWflag = False
                            For counter As Integer = 0 To keyChk.Count - 1
                                If dtColumn.ColumnName.ToLower = keyChk(counter).ToLower Then
                                    checkNEWflag = True
                                    Exit For
                                End If
                            Next

                            Select Case dtColumn.ColumnName.ToLower
                                Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower, "cud_status".ToLower

                                Case Else
                                    Select Case dtColumn.DataType.Name.ToLower
                                        Case "datetime".ToLower
                                            fieldValue = scriptDateTimeValue(talderexTableRow_dr(dtColumn.ColumnName))
                                        Case "timespan".ToLower
                                            fieldValue = scriptDateTimeValue(talderexTableRow_dr(dtColumn.ColumnName))
                                        Case "String".ToLower
                                            ' A null string is written back into the DataRow as an
                                            ' empty string, so it is emitted as '' rather than
                                            ' NULL.
                                            If talderexTableRow_dr(dtColumn.ColumnName) Is DBNull.Value Then talderexTableRow_dr(dtColumn.ColumnName) = ""
                                            ' The backslash is escaped first so the escapes added
                                            ' for comma, quote, double quote and colon are not
                                            ' doubled; O'Neil becomes 'O\'Neil'.
                                            Dim tmpstr As String = talderexTableRow_dr(dtColumn.ColumnName).Replace("\", "\\").Replace(",", "\,").Replace("'", "\'").Replace("""", "\""").Replace(":", "\:")
                                            fieldValue = "'" & tmpstr & "'"



                                        Case Else
                                            ' Nulls in columns that are not string or date become
                                            ' 0, and every such value is quoted, so 12.5 is
                                            ' written as '12.5'.
                                            If talderexTableRow_dr(dtColumn.ColumnName) Is DBNull.Value Then talderexTableRow_dr(dtColumn.ColumnName) = 0
                                            fieldValue = "'" & MySqlHelper.EscapeString("" & talderexTableRow_dr(dtColumn.ColumnName)) & "'"
                                    End Select

                                    ' Non-key columns go into the SET list shared by the UPDATE
                                    ' and the ON DUPLICATE KEY UPDATE clause. Key columns appear
                                    ' only in the VALUES list.
                                    If checkNEWflag = False Then
                                        talderexTableInfo = talderexTableInfo & dtColumn.ColumnName & " = " & fieldValue & ", "
                                    End If

                                    delTableInfo = delTableInfo & fieldValue & ","
                            End Select
                        Next
                        ' Strips the final ", " left by the SET list builder.
                        talderexTableInfo = talderexTableInfo.TrimEnd(","c, " "c)
                        delTableInfo = delTableInfo.TrimEnd(",") & ") ON DUPLICATE KEY UPDATE " & talderexTableInfo & "$$"


                        ' The UPDATE comes before the INSERT. An existing row is changed in place,
                        ' and the INSERT then either adds a missing row or re-applies the same
                        ' values on a key collision.
                        streamWout.WriteLine("UPDATE `" & toDbs & "`.`" & talderexTableInfo_dr("fldtblname") & "` SET " & talderexTableInfo & " WHERE " & keyValue & "$$")
                        streamWout.WriteLine(delTableInfo)
                        pb1.Value = pb1.Value + 1

                    Next
                    streamWout.Close()
                End Using

            Next
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")


            msqlcmd = Nothing
            my_talderexDbsConnection.Close()
            my_talderexDbsConnection.Dispose()
            Return True
        Catch ex As Exception
            ' Any failure, even in a later table, returns False, while files already written for
            ' earlier tables stay on disk.
            rtbWrite(ex.Message, True, True, "actlog")
            talderexErrorHandler(ex)
            Return False
        Finally
            If my_talderexDbsConnection IsNot Nothing Then my_talderexDbsConnection.Dispose()

        End Try
    End Function
End Class
