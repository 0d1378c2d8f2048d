Imports renriZa
Imports MySql.Data.MySqlClient
Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Copies rows that exist on one side and are missing on the other. With notinLocal False,
    ''' local rows with no remote match are inserted into the remote database; with True, remote
    ''' rows with no local match are inserted locally. Returns False on cancel or on any error, and
    ''' True once every tracked table is done.
    ''' </summary>
    Public Function syncPreviousData(trackTblOf As DataTable, Optional notinLocal As Boolean = False) As Boolean

        Dim _conn As MySqlConnection = Nothing
        Try
            ' All inserts run on this single connection, opened with False whichever direction
            ' notinLocal picks, so each statement names its target database explicitly.
            _conn = talderexGV.talderexDbsConnection(False)
            _conn.Open()
            Dim _cmd = New MySqlCommand
            _cmd.Connection = _conn
            _cmd.CommandType = CommandType.Text

            Dim _reply As Integer = 0
            Dim _sqlCmd As String = ""
            Dim _LocalDbs As String = talderexGV.talderexDatabaseName("local")
            Dim _RemoteDbs As String = talderexGV.talderexDatabaseName("remote")
            Dim _sqlInsRepDbs As String = ""
            Dim _sqlInsRepTbl As String = ""
            For Each _tRow As DataRow In trackTblOf.Rows
                ' Cancelling returns at once, and inserts already executed for earlier rows or
                ' tables are not undone here.
                If syncCancel() = True Then
                    Return False
                End If

                ' The table name is compared in lower case, so these four tables are skipped
                ' whatever their casing.
                Select Case (_tRow("fldtblname").ToString.ToLower)
                    Case "def_0001_sync_tables".ToLower, "def_0002_sync_defaults".ToLower,
                         "trd_24h_posinvoicehold_det".ToLower, "trd_24h_posinvoicehold_mst".ToLower
                        Continue For
                    Case Else
                        If notinLocal = False Then
                            ' _sqlInsRepDbs is the database the full source row is read from, and
                            ' _sqlInsRepTbl is the database the insert writes to. The prefix
                            ' before the first underscore of fldtblname picks the source database,
                            ' so a name without an underscore throws and the run ends with False.
                            _sqlInsRepDbs = talderexGV.talderexDatabaseName(_tRow("fldtblname").ToString.Split("_")(0), True)
                            _sqlInsRepTbl = talderexGV.talderexDatabaseName("remote")
                        Else
                            If notinLocal = True Then
                                _sqlInsRepDbs = talderexGV.talderexDatabaseName(_tRow("fldtblname").ToString.Split("_")(0), False)
                                _sqlInsRepTbl = talderexGV.talderexDatabaseName("local")
                            End If
                        End If
                        Dim _sqlIRTbl As String = String.Empty
                        Dim _sColDt As DataTable = schema_table(_tRow("flddbname"), "columns", _tRow("fldtblname"))
                        ' Only columns listed before the first cud_status column are selected, so
                        ' the key columns must come before it; later lookups read them from these
                        ' result rows.
                        For Each _cRow As DataRow In _sColDt.Rows
                            If _cRow(0).ToLower = "cud_status".ToLower Then
                                Exit For
                            End If

                            _sqlIRTbl &= "t1." & _cRow(0).ToLower & ","
                        Next
                        _sqlIRTbl = _sqlIRTbl.TrimEnd(",")
                        Dim _listCrit As String = String.Empty
                        Dim _aListCrit As String = String.Empty

                        Dim _rafListapp As List(Of talderexRAFiles) =
                            (talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", _tRow("fldtblname").ToString.Split("_")(1), _tRow("fldtblname")))
                        For j = 0 To _rafListapp.Count - 1
                            Dim c() As String
                            c = _rafListapp.Item(j).fldValue.Split(",")

                            ' A list entry marks a key column when its fourth comma part reads
                            ' "true", ignoring case, and its first part is the column name.
                            If c(3).ToLower = "True".ToLower Then
                                _listCrit &= "t1." & c(0) & " = " & "t2." & c(0) & " AND "
                                _aListCrit &= "t2." & c(0) & " IS NULL AND "
                            End If
                        Next
                        If _listCrit <> String.Empty Then
                            ' Cutting the trailing " AND " leaves, for keys code and site,
                            ' "t2.code IS NULL AND t2.site IS NULL" as the filter.
                            _listCrit = _listCrit.Remove(_listCrit.Length - 5, 5)
                        End If
                        If _aListCrit <> String.Empty Then
                            _aListCrit = _aListCrit.Remove(_aListCrit.Length - 5, 5)
                        End If
                        If notinLocal = False Then
                            ' A LEFT OUTER JOIN on the key columns, filtered to null keys on t2,
                            ' keeps only source rows with no matching key on the other side. With
                            ' no key columns, ON and WHERE are empty and the query throws.
                            _sqlCmd = "SELECT " & _sqlIRTbl & " FROM `" & _LocalDbs & "`.`" & _tRow("fldtblname") & "` t1 " &
                                          "LEFT OUTER JOIN `" & _RemoteDbs & "`.`" & _tRow("fldtblname") & "` t2 ON " & _listCrit & " " &
                                          "WHERE " & _aListCrit
                        Else
                            If notinLocal = True Then
                                _sqlCmd = "SELECT " & _sqlIRTbl & " FROM `" & _RemoteDbs & "`.`" & _tRow("fldtblname") & "` t1 " &
                                          "LEFT OUTER JOIN `" & _LocalDbs & "`.`" & _tRow("fldtblname") & "` t2 ON " & _listCrit & " " &
                                          "WHERE " & _aListCrit
                            End If
                        End If

                        ' The progress bar counts the missing rows of this table and restarts for
                        ' each table.
                        Dim tlb1 As DataTable = talderexDbsTool.GetListTable(_sqlCmd)
                        pb1.Maximum = tlb1.Rows.Count
                        pb1.Value = 0
                        logString = _tRow("fldtblname").ToString.Split("_")(1) & " - " & tlb1.Rows.Count & ", "
                        rtbWrite(logString)
                        Dim _sqlIR As String = ""
                        For Each _tRows As DataRow In tlb1.Rows
                            Dim _listAndCrit As String = String.Empty

                            For j = 0 To _rafListapp.Count - 1
                                Dim c() As String
                                c = _rafListapp.Item(j).fldValue.Split(",")

                                If c(3).ToLower = "True".ToLower Then
                                    ' Each key value is escaped and quoted, e.g. code A1 gives
                                    ' code = 'A1', to fetch the full row by its key.
                                    _listAndCrit &= c(0) & " = '" & MySqlHelper.EscapeString(_tRows(c(0)) & "") & "' AND "
                                End If
                            Next
                            If _listAndCrit <> String.Empty Then
                                _listAndCrit = _listAndCrit.Remove(_listAndCrit.Length - 5, 5)
                            End If
                            Dim tlb2 As DataTable = Nothing

                            'constructing criteria for retreiving row
                            _sqlCmd = "SELECT * FROM " & _sqlInsRepDbs & "." & _tRow("fldtblname") & " " & "WHERE " & _listAndCrit
                            If notinLocal = False Then
                                ' The third argument is True exactly when the source database was
                                ' resolved with True above.
                                tlb2 = talderexDbsTool.GetListTable(_sqlCmd, 1, True)
                            Else
                                If notinLocal = True Then
                                    tlb2 = talderexDbsTool.GetListTable(_sqlCmd, 1)
                                End If
                            End If

                            'constructing and executing insert command from retrived row
                            If tlb2 Is Nothing Then
                                ' A missing or empty lookup still advances the bar, so pb1 reaches
                                ' its maximum even when rows are skipped.
                                pb1.Value = pb1.Value + 1
                                Continue For
                            End If

                            If tlb2.Rows.Count = 0 Then
                                pb1.Value = pb1.Value + 1
                                Continue For
                            End If
                            _sqlIR = "INSERT INTO `" & _sqlInsRepTbl & "`.`" & _tRow("fldtblname") & "` ("

                            ' The column loop and the value loop below skip the same four names,
                            ' ignoring case, so columns and values line up in the same order.
                            For Each col As DataColumn In tlb2.Columns
                                Select Case (col.ColumnName.ToLower)
                                    Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower,
                                     "cud_status".ToLower
                                        Continue For
                                End Select
                                _sqlIR &= col.ColumnName & ","
                            Next
                            _sqlIR = _sqlIR.TrimEnd(",") & ") values ("


                            Dim colrow As String = "" 'str To Set.
                            For Each col As DataColumn In tlb2.Columns
                                colrow = ""
                                Select Case (col.ColumnName.ToLower)
                                    Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower,
                                        "cud_status".ToLower
                                        Continue For
                                End Select

                                ' Values are formatted by the column's .NET type name. Date and
                                ' time values go through scriptDateTimeValue, which writes NULL
                                ' for a null value.
                                Select Case col.DataType.Name.ToLower
                                    Case "datetime".ToLower
                                        colrow = scriptDateTimeValue(tlb2.Rows(0)(col.ColumnName))
                                    Case "timespan".ToLower
                                        colrow = scriptDateTimeValue(tlb2.Rows(0)(col.ColumnName))
                                    Case "String".ToLower
                                        ' A null string is written into the fetched copy as "", so
                                        ' the insert stores an empty string, not NULL.
                                        If tlb2.Rows(0)(col.ColumnName) Is DBNull.Value Then
                                            tlb2.Rows(0)(col.ColumnName) = ""
                                        End If
                                        ' Backslash, comma, quote, double quote and colon are
                                        ' backslash-escaped. MySQL reads the escaped comma and
                                        ' colon as the plain characters.
                                        Dim _mserv As String =
                                            CStr(tlb2.Rows(0)(col.ColumnName).Replace("\", "\\").Replace(",", "\,").Replace("'", "\'") _
                                            .Replace("""", "\""").Replace(":", "\:"))
                                        colrow = "'" & _mserv & "'"
                                    Case Else
                                        ' A null value of any other type is stored as 0, e.g. a
                                        ' null quantity becomes '0'.
                                        If tlb2.Rows(0)(col.ColumnName) Is DBNull.Value Then
                                            tlb2.Rows(0)(col.ColumnName) = 0
                                        End If
                                        Dim _v As Object = tlb2.Rows(0)(col.ColumnName)
                                        If TypeOf _v Is Boolean Then
                                            _v = If(CBool(_v), 1, 0)
                                        End If
                                        ' Booleans become 1 or 0, and the invariant culture keeps
                                        ' a decimal such as 1234.5 as '1234.5' whatever the
                                        ' machine's locale.
                                        colrow = "'" & Convert.ToString(_v, Globalization.CultureInfo.InvariantCulture) & "'"
                                End Select

                                _sqlIR &= colrow & ","

                            Next
                            ' Every value ends in a quote or in NULL, so trimming removes only the
                            ' separator left after the last value.
                            _sqlIR = _sqlIR.TrimEnd(", ") & ")"

                            If _sqlIR.Length > 0 Then
                                _cmd.CommandText = _sqlIR
                                _reply = _cmd.ExecuteNonQuery
                            End If
                            pb1.Value = pb1.Value + 1
                        Next
                End Select

            Next

            ' The connection is closed here and again in Finally, which runs on every exit,
            ' including a cancel return inside the loop.
            _cmd = Nothing
            _conn.Close()
            _conn.Dispose()

            Return True
        Catch ex As Exception
            ' Any failure, including a malformed list entry or a failed insert, is logged and ends
            ' the whole run with False.
            rtbWrite(ex.Message, True, True)
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
            If _conn IsNot Nothing Then
                _conn.Close()
                _conn.Dispose()
            End If
        End Try
    End Function

End Class
