Imports renriZa

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the rows of each tracked table between two databases using parameterized statements.
    ''' exportFlag chooses the direction, the source query, and whether rows become only inserts or
    ''' inserts and updates driven by cud_status. Returns False on cancel or on any exception, True
    ''' otherwise.
    ''' </summary>
    Public Function ImportExportRecords(update_flagOf As String, trackTblOf As DataTable, Optional exportFlag As Boolean = False) As Boolean
        Dim dt_getData As New DataTable
        Dim talderexDbsConnection As MySql.Data.MySqlClient.MySqlConnection = Nothing
        Dim talderexDbsCommand As New MySql.Data.MySqlClient.MySqlCommand
        Try
            ' The connection follows exportFlag. Every truncate, insert and update below runs on
            ' this one command, while reads go through talderexDbsTool.GetListTable.
            talderexDbsConnection = talderexGV.talderexDbsConnection(exportFlag)
            talderexDbsConnection.Open()
            talderexDbsCommand.Connection = talderexDbsConnection
            talderexDbsCommand.CommandType = CommandType.Text
            Dim rowsAffected As Integer = 0
            Dim sqlStr As String = ""
            Dim loc_Database1 As String = ""
            Dim loc_Database2 As String = ""
            Dim valinsQuery As String = ""

            For Each childRow1 As DataRow In trackTblOf.Rows
                ' Cancellation is checked once per table, so a table already being copied finishes
                ' first. The Return still runs the Finally block that disposes the command and
                ' connection.
                If syncCancel() Then Return False
                Select Case childRow1.Item("fldtblname").ToString.ToLower ' some condition to exclude table from sync
                    Case "trd_24h_posinvoicehold_det".ToLower, "trd_24h_posinvoicehold_mst".ToLower,
                         "def_0001_sync_tables".ToLower, "def_0002_sync_defaults".ToLower ' tables to be excluded from sync **

                    ' Excluded tables fall into the empty first Case and are skipped.
                    Case Else
                        ' On export, the source is the "rsync" database and the target is the
                        ' database resolved from the table prefix. On import, the prefix database
                        ' is the source and "remote" is the target.
                        If exportFlag Then
                            loc_Database1 = talderexGV.talderexDatabaseName("rsync", False, "")
                            loc_Database2 = talderexGV.talderexDatabaseName(childRow1.Item("fldtblname").Split("_")(0), True, "")
                        Else
                            loc_Database1 = talderexGV.talderexDatabaseName(childRow1.Item("fldtblname").Split("_")(0), True, "")
                            loc_Database2 = talderexGV.talderexDatabaseName("remote", False, "")
                        End If

                        If exportFlag Then
                            ' Export copies every row the source table holds, without the
                            ' update_flag filter used on import.
                            sqlStr = "select * from " & loc_Database1 & "." & childRow1.Item("fldtblname") & ""
                            dt_getData = talderexDbsTool.GetListTable(sqlStr, 1, False)
                        Else
                            ' clear dummy table write by others process

                            sqlStr = "truncate `" & loc_Database2 & "`.`" & childRow1.Item("fldtblname") & "`"
                            talderexDbsCommand.CommandText = sqlStr
                            rowsAffected = talderexDbsCommand.ExecuteNonQuery()

                            ' Only rows whose update_flag is strictly greater than update_flagOf
                            ' are copied. The mark goes into the SQL text itself rather than being
                            ' passed as a parameter.
                            sqlStr = "select * from " & loc_Database1 & "." & childRow1.Item("fldtblname") & " where update_flag > '" & update_flagOf & "' "
                            dt_getData = talderexDbsTool.GetListTable(sqlStr, 1, True)

                        End If

                        Dim findStr As String = String.Empty
                        Dim sqlstr_all As String = ""

                        ' The progress bar resets for each table and advances once per executed
                        ' statement.
                        pb1.Maximum = dt_getData.Rows.Count
                        pb1.Value = 0
                        rtbWrite(childRow1.Item("fldtblname").ToString.Split("_")(1) & "-" & dt_getData.Rows.Count & ", ", False, False, "actlog")

                        Dim talderexListData As List(Of talderexRAFiles)
                        For Each childRow As DataRow In dt_getData.Rows
                            findStr = String.Empty
                            ' Parameters are cleared for each row because the one command is
                            ' reused; otherwise the previous row's @w and @v names would still be
                            ' present.
                            talderexDbsCommand.Parameters.Clear()
                            Dim valstr As String = ""
                            ' The column list and the VALUES list both skip the four bookkeeping
                            ' columns in table order, so the nth name pairs with @v(n-1).
                            sqlstr_all = "insert into `" & loc_Database2 & "`.`" & childRow1.Item("fldtblname") & "` ("
                            For Each childColumn As DataColumn In dt_getData.Columns
                                Select Case childColumn.ColumnName.ToLower
                                    Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower, "cud_status".ToLower ' fields_to ignore 
                                    Case Else
                                        sqlstr_all &= childColumn.ColumnName & ","
                                End Select
                            Next
                            sqlstr_all = sqlstr_all.TrimEnd(",") & ") values ("
                            ' Key columns come from the dlistDBupdate entries, looked up by the
                            ' second name segment and the full table name. In fldValue, item 0 is
                            ' the column and item 3 "true" marks a key.
                            talderexListData = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", childRow1.Item("fldtblname").ToString.Split("_")(1), childRow1.Item("fldtblname"), "", "", "")
                            Dim flds_pk() As String = {}
                            Dim whrclause As String = ""

                            For i = 0 To talderexListData.Count - 1
                                Dim fieldSpec As String() = talderexListData(i).fldValue.Split(",")
                                If fieldSpec(3).ToLower = "True".ToLower Then
                                    ReDim Preserve flds_pk(UBound(flds_pk) + 1)
                                    flds_pk(UBound(flds_pk)) = fieldSpec(0)
                                    ' Key parameter names use the list position i, so numbers can
                                    ' be skipped: keys at positions 0 and 2 give @w0 and @w2. The
                                    ' @w names never clash with the @v names.
                                    Dim whrParam As String = "@w" & i
                                    whrclause &= fieldSpec(0) & " = " & whrParam & " AND "
                                    talderexDbsCommand.Parameters.AddWithValue(whrParam, childRow(fieldSpec(0)) & "")
                                End If
                            Next

                            If Not whrclause = String.Empty Then
                                ' Drops the trailing " AND ", which is five characters.
                                whrclause = whrclause.Remove(whrclause.Length - 5, 5)
                            End If

                            ' Keys and bookkeeping columns are gathered so they are kept out of
                            ' the SET list used for updates.
                            ReDim Preserve flds_pk(UBound(flds_pk) + 1)
                            flds_pk(UBound(flds_pk)) = "mautono".ToLower
                            ReDim Preserve flds_pk(UBound(flds_pk) + 1)
                            flds_pk(UBound(flds_pk)) = "dautono".ToLower
                            ReDim Preserve flds_pk(UBound(flds_pk) + 1)
                            flds_pk(UBound(flds_pk)) = "ListSno".ToLower
                            ReDim Preserve flds_pk(UBound(flds_pk) + 1)
                            flds_pk(UBound(flds_pk)) = "cud_status".ToLower

                            Dim cfld As Boolean = False
                            ' colIndex restarts for each row and counts only written columns, so
                            ' for columns id, name, cud_status the values are @v0 and @v1.
                            Dim colIndex As Integer = 0
                            For Each childColumn As DataColumn In dt_getData.Columns
                                valstr = ""
                                cfld = False

                                For i = 0 To flds_pk.Count - 1
                                    If childColumn.ColumnName.ToLower = flds_pk(i).ToLower Then
                                        cfld = True
                                        Exit For
                                    End If
                                Next

                                Select Case childColumn.ColumnName.ToLower
                                    Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower, "cud_status".ToLower ' fields_to ignore 
                                    Case Else
                                        ' convert all data to string with datatype check
                                        Dim prmValue As Object
                                        Select Case childColumn.DataType.Name.ToLower
                                            Case "datetime".ToLower
                                                Dim dtStr As Date
                                                ' Null dates stay NULL. Other dates are sent as
                                                ' "yyyy-MM-dd HH:mm:ss" text, which drops fractions,
                                                ' so a time of 14:05:09.75 is sent as 14:05:09.
                                                If childRow(childColumn.ColumnName) Is DBNull.Value Then
                                                    prmValue = DBNull.Value
                                                Else
                                                    dtStr = CDate(childRow(childColumn.ColumnName))

                                                    prmValue = dtStr.ToString("yyyy-MM-dd HH:mm:ss")
                                                End If

                                            Case "timespan".ToLower
                                                Dim tSpan As TimeSpan
                                                If childRow(childColumn.ColumnName) Is DBNull.Value Then
                                                    prmValue = DBNull.Value
                                                Else
                                                    ' TimeSpan.ToString gives hh:mm:ss, with a day
                                                    ' prefix and fraction only when present, e.g.
                                                    ' 1.02:03:04.
                                                    tSpan = childRow(childColumn.ColumnName)
                                                    prmValue = tSpan.ToString
                                                End If
                                            Case "String".ToLower
                                                ' Null strings are written back into the DataRow as
                                                ' "" and sent as empty text, not NULL.
                                                If childRow(childColumn.ColumnName) Is DBNull.Value Then childRow(childColumn.ColumnName) = ""
                                                prmValue = CStr(childRow(childColumn.ColumnName))

                                            Case Else
                                                ' Nulls in other types become 0 in the row, and
                                                ' every such value is sent in its string form.
                                                If childRow(childColumn.ColumnName) Is DBNull.Value Then childRow(childColumn.ColumnName) = 0
                                                prmValue = CStr(childRow(childColumn.ColumnName))
                                        End Select

                                        valstr = "@v" & colIndex
                                        colIndex += 1
                                        talderexDbsCommand.Parameters.AddWithValue(valstr, prmValue)

                                        ' Only non-key columns enter the SET list, so an update
                                        ' never changes the key columns used in its WHERE clause.
                                        If Not cfld Then
                                            findStr &= childColumn.ColumnName & " = " & valstr & ", "

                                        End If
                                        sqlstr_all &= valstr & ","
                                End Select 'field to ignore
                            Next
                            ' Removes the trailing comma and space from the SET list.
                            findStr = findStr.TrimEnd(",", " ")

                            If exportFlag Then
                                ' Export needs a cud_status column in the source rows. "INSERT"
                                ' gives an insert, and any other status updates the matching row
                                ' by its keys. With key id and column name: "insert into ...
                                ' (id,name) values (@v0,@v1)" or "UPDATE ... SET name = @v1 WHERE
                                ' id = @w0".
                                Select Case childRow("cud_status")
                                    Case "INSERT"
                                        sqlstr_all = sqlstr_all.TrimEnd(",") & ")"
                                    Case Else
                                        ' update records
                                        sqlstr_all = "UPDATE `" & loc_Database2 & "`.`" & childRow1.Item("fldtblname") & "` SET " & findStr & " WHERE " & whrclause

                                End Select

                            Else
                                ' Import always inserts, which fits a target table truncated just
                                ' above.
                                sqlstr_all = sqlstr_all.TrimEnd(",") & ")"
                            End If

                            talderexDbsCommand.CommandText = sqlstr_all
                            ' Each row is executed on its own. An error on one row ends the run
                            ' through the Catch, with the earlier rows already written.
                            rowsAffected = talderexDbsCommand.ExecuteNonQuery()
                            pb1.Value += 1
                        Next

                End Select
            Next

            talderexDbsCommand = Nothing
            talderexDbsConnection.Close()
            talderexDbsConnection.Dispose()
            Return True
        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
            ' Disposal in Finally covers the cancel return and the error path. After success the
            ' command variable is Nothing, so only the connection is disposed again.
            If talderexDbsCommand IsNot Nothing Then talderexDbsCommand.Dispose()
            If talderexDbsConnection IsNot Nothing Then talderexDbsConnection.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Clears the four sync working folders and runs local_prepareData. It then executes one script
    ''' per tracked table from the importremotedump download folder. Returns False on cancel or
    ''' error, True otherwise.
    ''' </summary>
    Public Function local_importRecords(update_flagOf As String, trackTblOf As DataTable) As Boolean
        Try
            Dim xfolder As String
            Dim folderPath As String = String.Empty
            Dim xFileName As String
            Dim xsqlStr As String
            Dim rowsAffected As Integer

            ' The base path is the lower-cased server path plus "ipdatasync/", shared by all four
            ' folders.
            xfolder = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            xfolder &= "ipdatasync/"

            ' Clear Files
            folderPath = xfolder & talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & "/" & "selectprevious" & "/"
            ' The selectprevious upload folder is created if absent, so Directory.GetFiles does
            ' not fail, and then its files are deleted. Subfolders are not removed.
            logString = folderPath
            rtbWrite(logString, True, True, "actlog")
            logString = "Clear Files"
            rtbWrite(logString, False, True, "actlog")

            If Not System.IO.Directory.Exists(folderPath) Then
                System.IO.Directory.CreateDirectory(folderPath)
            End If
            Dim filepaths As String() = System.IO.Directory.GetFiles(folderPath)
            Dim filename As String

            For Each filename In filepaths
                System.IO.File.Delete(filename)
            Next
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            ' Clear Files
            folderPath = xfolder & talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & "/" & "dumpexportrsync" & "/"
            ' dumpexportrsync is the folder dump_simulateRecords writes its table scripts to, so
            ' running this afterwards deletes those scripts.
            logString = folderPath
            rtbWrite(logString, True, True, "actlog")
            logString = "Clear Files"
            rtbWrite(logString, False, True, "actlog")

            If Not System.IO.Directory.Exists(folderPath) Then
                System.IO.Directory.CreateDirectory(folderPath)
            End If
            Dim filepaths1 As String() = System.IO.Directory.GetFiles(folderPath)
            Dim filename1 As String

            For Each filename1 In filepaths1
                System.IO.File.Delete(filename1)
            Next
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            ' Clear Files
            folderPath = xfolder & talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPSYNC", "clientDownloadFolder", "", "") & "/" & "importremotedump" & "/"
            ' importremotedump is cleared before local_prepareData runs and is later read for the
            ' per-table scripts.
            logString = folderPath
            rtbWrite(logString, True, True, "actlog")
            logString = "Clear Files"
            rtbWrite(logString, False, True, "actlog")

            If Not System.IO.Directory.Exists(folderPath) Then
                System.IO.Directory.CreateDirectory(folderPath)
            End If
            Dim filepaths2 As String() = System.IO.Directory.GetFiles(folderPath)
            Dim filename2 As String

            For Each filename2 In filepaths2
                System.IO.File.Delete(filename2)
            Next
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            ' Clear Files
            folderPath = xfolder & talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPSYNC", "clientDownloadFolder", "", "") & "/" & "importpreviousdump" & "/"
            ' importpreviousdump is cleared the same way.
            logString = folderPath
            rtbWrite(logString, True, True, "actlog")
            logString = "Clear Files"
            rtbWrite(logString, False, True, "actlog")

            If Not System.IO.Directory.Exists(folderPath) Then
                System.IO.Directory.CreateDirectory(folderPath)
            End If
            Dim filepaths3 As String() = System.IO.Directory.GetFiles(folderPath)
            Dim filename3 As String

            For Each filename3 In filepaths3
                System.IO.File.Delete(filename3)
            Next
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            ' Cancellation is checked only after the folders are cleared, so a cancel still leaves
            ' them empty.
            If syncCancel() Then Return False

            ' Any result it returns is not used here; the import below always follows.
            local_prepareData(update_flagOf, trackTblOf)

            Dim folderVar1 As String = "importremotedump"
            Dim importFolder As String = String.Empty
            importFolder &= talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            importFolder &= "ipdatasync/"
            ' The path is built the same way as the cleared importremotedump folder, giving the
            ' directory that holds the "<table>.sql" files.
            importFolder &= talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPSYNC", "clientDownloadFolder", "", "") & "/"
            importFolder = importFolder & folderVar1 & "/"

            xFileName = String.Empty
            xsqlStr = String.Empty

            ' import changed records
            logString = "Insert Records to DB - Started"
            rtbWrite(logString, True, True, "actlog")

            rowsAffected = 0

            ' Progress counts every tracked table, including those ImportExportRecords skips,
            ' since this loop has no exclusion list.
            pb1.Maximum = trackTblOf.Rows.Count
            pb1.Value = 0

            For Each xrow As DataRow In trackTblOf.Rows

                logString = xrow("fldtblname")
                rtbWrite(logString, False, True, "actlog")

                xFileName = importFolder
                xFileName &= xrow("fldtblname") & ".sql"
                ' Each tracked table maps to a file named after it, executed with ";" as the
                ' statement delimiter. rowsAffected is overwritten for each table.
                rowsAffected = talderexDbsTool.talderexExecuteSQLScript(xFileName, False, ";")
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")

                pb1.Value += 1

            Next

            logString = "Insert Records to DB - Completed"
            rtbWrite(logString, True, True, "actlog")
            Return True
        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        End Try

    End Function

End Class
