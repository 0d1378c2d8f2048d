Imports System.IO
Imports System.Data.SqlClient
Imports renriZa.renriZaVariables
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

    Public Function local_prepareData(ByVal update_flagOf As String, ByVal trackTblOf As DataTable) As Boolean
        Dim dtTable As New DataTable
        Dim query As String = ""
        Dim database As String = ""
        Dim database2 As String = ""

        Try
            Dim sqlText As String = String.Empty
            ' The import folder path is serverpath (lowercased), then "ipdatasync/", then the
            ' clientDownloadFolder value, then "importremotedump/". Each file in it is named after
            ' its table, so a later run for the same table replaces that file.
            sqlText &= (talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/")
            sqlText &= "ipdatasync/"
            sqlText &= (talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientDownloadFolder", "", "") & "/")
            sqlText &= "importremotedump/"

            logString = "Prepare Files to Import" : rtbWrite(logString, False, True, "actlog")

            For Each dRow As DataRow In trackTblOf.Rows
                ' Cancellation is checked once per table, so a table whose file is already being
                ' written finishes before the method returns False.
                If syncCancel() = True Then Return False
                Select Case dRow("fldtblname").ToString.ToLower
                    ' These four tables are skipped entirely, and no file is written for them.
                    Case "trd_24h_posinvoicehold_det".ToLower,
                        "trd_24h_posinvoicehold_mst".ToLower : GoTo continueFor0
                    Case "def_0001_sync_tables".ToLower,
                    "def_0002_sync_defaults".ToLower : GoTo continueFor0
                End Select


                ' The source schema comes from the first "_" segment of the table name. The
                ' statements written always target the "remote" schema name instead.
                database = talderexGV.talderexDatabaseName(dRow("fldtblname").Split("_")(0), True, "")
                database2 = talderexGV.talderexDatabaseName("remote", False, "")

                ' Inside the quoted cutoff, backslashes are doubled and single quotes are doubled.
                ' For example, O'x becomes O''x. Only rows with updated_at strictly after the
                ' cutoff are read.
                query = "select * from " & database & "." & dRow("fldtblname") & " WHERE `updated_at` > '" & Replace(Replace(update_flagOf, "\", "\\"), "'", "''") & "'"
                dtTable = talderexDbsTool.GetListTable(query, 1, True)

                ' When a table returns no rows, no file is created for it, and any file left in
                ' the folder from an earlier run for that table stays as it was.
                If dtTable Is Nothing OrElse dtTable.Rows.Count = 0 Then GoTo continueFor0

                Dim extraNQuery As String
                extraNQuery = String.Empty
                Dim Squery As String = ""
                pb1.Maximum = dtTable.Rows.Count
                pb1.Value = 0
                ' The log shows the second "_" segment and the row count, for example "24h-12, ".
                ' A table name with no underscore throws here, and the whole method returns False.
                logString = dRow("fldtblname").ToString.Split("_")(1) & "-" & dtTable.Rows.Count & ", " : rtbWrite(logString, False, Nothing, "actlog")

                Dim strpath As String = ""
                strpath = My.Computer.FileSystem.CombinePath(sqlText, dRow("fldtblname") & ".sql")
                ' FileMode.Create empties an existing file of the same name before writing.
                Dim writer As New StreamWriter(File.Open(strpath, FileMode.Create))
                Using (writer)
                    For Each dtRow As DataRow In dtTable.Rows
                        extraNQuery = String.Empty
                        Dim wString As String = ""
                        ' The column list leaves out the same four names that the value loop below
                        ' skips. Both loops walk the columns in the same order, so each value
                        ' lines up with its column.
                        Squery = "insert into `" & database2 & "`.`" & dRow("fldtblname") & "` ("
                        For Each dtCol As DataColumn In dtTable.Columns
                            Select Case dtCol.ColumnName.ToLower
                                Case "ListSno".ToLower,
                                     "mautono".ToLower,
                                     "dautono".ToLower,
                                     "cud_status".ToLower : GoTo continueFor2
                            End Select
                            Squery &= dtCol.ColumnName & ","
continueFor2:
                        Next
                        Squery = Squery.TrimEnd(",") & ") values ("

                        ' Each dlistDBupdate entry holds a comma-separated fldValue. When field 3
                        ' is "true" (any case), field 0 is a key column. An entry with fewer than
                        ' four fields throws.
                        Dim arrListOld As List(Of renriZa.talderexRAFiles) = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistDBupdate, "=", "List", dRow("fldtblname").ToString.Split("_")(1), dRow("fldtblname"), "", "", "")
                        Dim arrColuToCheck() As String = {}
                        Dim extrasub As String = ""
                        For i As Integer = 0 To arrListOld.Count - 1
                            Dim ary() As String = arrListOld.Item(i).fldValue.Split(",")
                            If ary(3).ToLower = "True".ToLower Then
                                ReDim Preserve arrColuToCheck(UBound(arrColuToCheck) + 1)
                                arrColuToCheck(UBound(arrColuToCheck)) = ary(0)
                                extrasub &= ary(0) & " = '" & dtRow.Item(ary(0)) & "' AND "
                            End If
                        Next
                        ' Removing the last 5 characters drops the trailing " AND ".
                        If extrasub <> String.Empty Then extrasub = extrasub.Remove(extrasub.Length - 5, 5)
                        ' The four fixed names are added to the key list, so they count as keys in
                        ' the check below.
                        ReDim Preserve arrColuToCheck(UBound(arrColuToCheck) + 1)
                        arrColuToCheck(UBound(arrColuToCheck)) = "mautono".ToLower
                        ReDim Preserve arrColuToCheck(UBound(arrColuToCheck) + 1)
                        arrColuToCheck(UBound(arrColuToCheck)) = "dautono".ToLower
                        ReDim Preserve arrColuToCheck(UBound(arrColuToCheck) + 1)
                        arrColuToCheck(UBound(arrColuToCheck)) = "ListSno".ToLower
                        ReDim Preserve arrColuToCheck(UBound(arrColuToCheck) + 1)
                        arrColuToCheck(UBound(arrColuToCheck)) = "cud_status".ToLower

                        Dim extraFlag As Boolean = False
                        For Each dtCol As DataColumn In dtTable.Columns
                            wString = ""
                            extraFlag = False

                            ' extraFlag is set for key columns and the four fixed names. Only the
                            ' other columns are added to extraNQuery as "col = value" pairs.
                            For i As Integer = 0 To arrColuToCheck.Count - 1
                                If dtCol.ColumnName.ToLower = arrColuToCheck(i).ToLower Then
                                    extraFlag = True
                                    Exit For
                                End If
                            Next
                            Select Case dtCol.ColumnName.ToLower
                                Case "ListSno".ToLower,
                                     "mautono".ToLower,
                                     "dautono".ToLower,
                                     "cud_status".ToLower : GoTo continueFor
                            End Select
                            ' Values are formatted by the column's .NET type name. DateTime and
                            ' TimeSpan go through scriptDateTimeValue. Strings get a backslash
                            ' before each of \ , ' " : and are then quoted, so a,b'c becomes
                            ' 'a\,b\'c'. Every other type is quoted as its text.
                            Select Case dtCol.DataType.Name.ToLower
                                Case "datetime".ToLower
                                    wString = scriptDateTimeValue(dtRow(dtCol.ColumnName))
                                Case "timespan".ToLower
                                    wString = scriptDateTimeValue(dtRow(dtCol.ColumnName))
                                Case "String".ToLower
                                    ' A DBNull string is written back into the DataTable row as
                                    ' "", so it comes out as ''.
                                    If dtRow(dtCol.ColumnName) Is DBNull.Value Then dtRow(dtCol.ColumnName) = ""
                                    Dim te As String = dtRow(dtCol.ColumnName).Replace("\", "\\").Replace(",", "\,").Replace("'", "\'").Replace("""", "\""").Replace(":", "\:")
                                    wString = "'" & te & "'"
                                Case Else
                                    ' A DBNull of any other type is written back into the row as
                                    ' 0, so it comes out as '0'.
                                    If dtRow(dtCol.ColumnName) Is DBNull.Value Then dtRow(dtCol.ColumnName) = 0
                                    wString = "'" & dtRow(dtCol.ColumnName) & "'"
                            End Select


                            If extraFlag = False Then extraNQuery &= dtCol.ColumnName & " = " & wString & ", "
                            Squery &= (wString & ",")
continueFor:
                        Next
                        extraNQuery = extraNQuery.TrimEnd(","c, " "c)
                        ' Each row becomes one plain INSERT line ending in ");". Unlike the upload
                        ' file, it has no ON DUPLICATE KEY clause.
                        Squery = Squery.TrimEnd(",") & ")"
                        Squery &= ";"
                        writer.WriteLine(Squery)

                        pb1.Value = pb1.Value + 1
                    Next
                    writer.Close()
                End Using

continueFor0:
            Next
            ' This ends the log line started by "Prepare Files to Import".
            logString = " --> Done" : rtbWrite(logString, True, False, "actlog")
            Return True
        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            talderexErrorHandler(ex)
            Return False
        End Try


    End Function


End Class
