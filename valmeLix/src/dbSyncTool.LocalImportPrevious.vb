' Copies rows that exist in the local database but have no key match in the remote database into
' the remote database, using two folders of script files. The first pass queries each tracked
' table with a left outer join on its key columns. For each missing row it writes a SELECT, tagged
' with the table name after a '#', into a per-table file in the selectprevious folder. The second
' pass runs every line of every file in that folder, turns each fetched row into an INSERT for the
' remote database and appends it to a per-table file in importpreviousdump. The third pass
' executes each dump file as a ';'-delimited script, with syncCancel checked between tables and
' files and any exception ending in False.
Imports System.IO
Imports renriZa
Imports renriZa.renriZaVariables
Imports renriZa.talderexWebSyncServices
Imports renriZa.talderexSysComps
Imports MySql.Data.MySqlClient


Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

#Region "Local Methods.."

        ''' <summary>
        ''' Returns True only after all three passes finish; a cancel or any exception returns
        ''' False, leaving whatever files were already written in both folders.
        ''' </summary>
        Function local_importPreviousData(trackTblOf As DataTable) As Boolean
            Try


                Dim impstrFilePath, RD_talderexDb, LD_talderexDb, tblGetName As String
                Dim RD_talderexCud As List(Of talderexRAFiles)
                Dim exeQuery As String
                Dim tempImpstrFilePath As String
                Dim exeTable As DataTable
                Dim sno As Integer
            Dim splitScripts() As String
            Dim impFiles() As String
                Dim condString, insCmd As String
                Dim rowIncludeTbl() As String
            Dim updatedRow As Boolean
            Dim defClmValue As String
            Dim ArrSplit, objectSet As String()
            Dim insTblString, tableName As String
            Dim insstrImpFilePath As String
            Dim listCollID As String()
            Dim dbsname As String
            Dim filePath As String

            sno = 0
            exeQuery = ""
            LD_talderexDb = talderexGV.talderexDatabaseName("local", False, "")
            RD_talderexDb = talderexGV.talderexDatabaseName("remote", False, "")
                dbsname = ""
                tblGetName = ""
                ' dbsname gets the same remote database name as RD_talderexDb and is the target
                ' schema of every generated INSERT.
                dbsname = talderexGV.talderexDatabaseName("remote", False, "")

                'Local Server Ftp Upload Folder Path
                impstrFilePath = String.Empty
                ' Both paths share the lowercased server path and the ipdatasync segment,
                ' differing only in the version-list folder key and the last segment; each ends in
                ' '/', so CombinePath later just appends the file name.
                impstrFilePath = impstrFilePath & talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
                impstrFilePath = impstrFilePath & "ipdatasync" & "/"
                impstrFilePath = impstrFilePath & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & "/"
                impstrFilePath = impstrFilePath & "selectprevious" & "/"

                'Local Server Ftp Download Folder Path
                insstrImpFilePath = String.Empty
                insstrImpFilePath = insstrImpFilePath & talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
                insstrImpFilePath = insstrImpFilePath & "ipdatasync" & "/"
                insstrImpFilePath = insstrImpFilePath & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientDownloadFolder", "", "") & "/"
                insstrImpFilePath = insstrImpFilePath & "importpreviousdump" & "/"

                logString = "Generate Select Scripts - Started"

                rtbWrite(logString, True, True, "actlog")

                ' Each row of trackTblOf names a table (fldtblname) and its database (flddbname);
                ' the four tables listed below are skipped entirely.
                For Each row As DataRow In trackTblOf.Rows

                    If syncCancel() = True Then
                        Return False
                    End If

                    Dim rvartblName As String = row("fldtblname").ToString.ToLower()
                    Select Case rvartblName
                        Case "def_0001_sync_tables".ToLower(), "def_0002_sync_defaults".ToLower(), "trd_24h_posinvoicehold_det".ToLower, "trd_24h_posinvoicehold_mst".ToLower
                        Case Else
                            ' The text before the first underscore of the table name selects the
                            ' schema used in the per-row SELECTs; a name without an underscore
                            ' makes the Split index below throw, which the Catch turns into False.
                            tblGetName = talderexGV.talderexDatabaseName(row("fldtblname").ToString().Split("_")(0), True, "")

                            Dim tblUpdateString As String = String.Empty
                            Dim tblColumns As DataTable = schema_table(row("flddbname"), "columns", row("fldtblname"))

                        ' Columns are taken in schema order up to, but not including, the first
                        ' column named cud_status, so any column after it is also left out of the
                        ' comparison query.
                        For Each dr As DataRow In tblColumns.Rows
                            If dr(0).ToLower() = "cud_status".ToLower() Then
                                Exit For
                            Else
                                tblUpdateString = tblUpdateString & "t1." & dr(0).ToLower() & ","
                            End If
                        Next

                        ' TrimEnd drops the single trailing comma left by the loop.
                        tblUpdateString = tblUpdateString.TrimEnd(",")
                            condString = String.Empty
                            insCmd = String.Empty
                            ' Key-list entries are comma-separated; field 0 is a column name and
                            ' field 3 equal to "true" (any case) marks it as a join key.
                            RD_talderexCud = talderexGV.talderexListObject(dlistDBupdate, "=", "List", row("fldtblname").ToString().Split("_")(1), row("fldtblname"), "", "", "")
                            For listIncr = 0 To RD_talderexCud.Count - 1
                                rowIncludeTbl = RD_talderexCud(listIncr).fldValue.Split(",")
                            If rowIncludeTbl(3).ToLower() = "True".ToLower() Then
                                condString = condString & "t1." & rowIncludeTbl(0) & " = t2." & rowIncludeTbl(0) & " AND "
                                insCmd = insCmd & "t2." & rowIncludeTbl(0) & " IS NULL AND "
                            End If
                        Next
                            ' Remove(Length - 5, 5) strips the trailing " AND " (five characters),
                            ' e.g. "t1.a = t2.a AND " becomes "t1.a = t2.a".
                            If condString <> String.Empty Then condString = condString.Remove(condString.Length - 5, 5)
                            If insCmd <> String.Empty Then insCmd = insCmd.Remove(insCmd.Length - 5, 5)
                        ' With keys a and b this reads ... LEFT OUTER JOIN remote.tbl t2 ON t1.a =
                        ' t2.a AND t1.b = t2.b WHERE t2.a IS NULL AND t2.b IS NULL, returning
                        ' local rows with no remote match.
                        exeQuery = "SELECT " & tblUpdateString & " FROM `" & LD_talderexDb & "`.`" & row("fldtblname") & "` t1 " & "LEFT OUTER JOIN `" & RD_talderexDb & "`.`" & row("fldtblname") & "` t2 ON " & condString & " " & "WHERE " & insCmd
                        exeTable = talderexDbsTool.GetListTable(exeQuery, 1, False)
                        ' Tables with no missing rows produce no file, so the second pass never
                        ' sees them.
                        If exeTable.Rows.Count = 0 Then Continue For
                        logString = row("fldtblname").ToString().Split("_")(1) & "-" & exeTable.Rows.Count & ", "
                    rtbWrite(logString, False, False, "actlog")
                    tempImpstrFilePath = My.Computer.FileSystem.CombinePath(impstrFilePath, row("fldtblname") & ".sql")
                        Dim impWriter As New StreamWriter(File.Open(tempImpstrFilePath, FileMode.OpenOrCreate))
                        Using (impWriter)
                            ' The progress bar is reset per table and counts rows written to that
                            ' table's file.
                            pb1.Maximum = exeTable.Rows.Count
                            pb1.Value = 0
                            For Each exerow As DataRow In exeTable.Rows
                                exeQuery = String.Empty
                                For listIncr = 0 To RD_talderexCud.Count - 1
                                    splitScripts = RD_talderexCud(listIncr).fldValue.Split(",")
                                If splitScripts(3).ToLower() = "True".ToLower() Then
                                    ' Key values go through sqlLiteral, so quotes and line breaks
                                    ' are escaped and each generated statement stays on one line.
                                    exeQuery = exeQuery & splitScripts(0) & " = " & sqlLiteral(exerow(splitScripts(0))) & " AND "
                                End If
                            Next
                                If exeQuery <> String.Empty Then exeQuery = exeQuery.Remove(exeQuery.Length - 5, 5)

                            ' A line looks like SELECT * FROM schema.tbl WHERE a = '1' AND b =
                            ' 'x';#tbl, and the text after the last '#' tells the second pass
                            ' which table it belongs to.
                            exeQuery = "SELECT * FROM " & tblGetName & "." & row("fldtblname") & " WHERE " & exeQuery & ";" & "#"
                            exeQuery = exeQuery & row("fldtblname")
                                impWriter.WriteLine(exeQuery)

                                pb1.Value = pb1.Value + 1
                            Next
                            impWriter.Close()
                        End Using

                    End Select

                Next
                logString = " "
                rtbWrite(logString, True, False, "actlog")
                logString = "Generate Select Scripts - Completed"
                rtbWrite(logString, True, True, "actlog")

                ' Every file present in the selectprevious folder is processed, not only those
                ' written in this call.
                splitScripts = Directory.GetFiles(impstrFilePath)
            For Each executeScripts In splitScripts
                If syncCancel() = True Then
                    Return False
                End If
                Dim exeScript As DataTable = Nothing
                Using insstemReader As New StreamReader(File.Open(executeScripts, FileMode.Open))
                    ' Each line selects one missing row of the table.
                    Do Until insstemReader.EndOfStream
                    Dim scriptLine As String = insstemReader.ReadLine
                    ' Splitting at the last '#' keeps any '#' inside quoted key values in the
                    ' query part; a line with no '#' makes Substring throw.
                    Dim tblSeparator As Integer = scriptLine.LastIndexOf("#")
                    ArrSplit = New String() {scriptLine.Substring(0, tblSeparator), scriptLine.Substring(tblSeparator + 1)}
                    tableName = Trim(ArrSplit(1))
                    ' Each line normally fetches the one source row whose keys it names, with all
                    ' of its columns.
                    exeScript = talderexDbsTool.GetListTable(ArrSplit(0), 1, True)

                    insTblString = ""

                    ' The key list is looked up again from the table name carried on the line,
                    ' using the same underscore field as the first pass.
                    RD_talderexCud = talderexGV.talderexListObject(dlistDBupdate, "=", "List", tableName.Split("_")(1), tableName, "", "", "")
                    For Each row As DataRow In exeScript.Rows
                        insTblString = "insert into " & "`" & dbsname & "`.`" & tableName & "` ("
                        For Each clm As DataColumn In exeScript.Columns
                            Select Case clm.ColumnName.ToLower
                                ' The column list and the value list below skip the same four
                                ' columns and walk exeScript.Columns in the same order, so names
                                ' and values line up.
                                Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower, "cud_status".ToLower
                                Case Else
                                insTblString = insTblString & clm.ColumnName & ","
                            End Select

                        Next
                        insTblString = insTblString.TrimEnd(",") & ") values ("

                        '---------------------------------------------
                        objectSet = New String() {}
                            condString = ""
                        For listIncr = 0 To RD_talderexCud.Count - 1
                            listCollID = RD_talderexCud(listIncr).fldValue.Split(",")
                            If listCollID(3).ToLower() = "True".ToLower() Then
                                ReDim Preserve objectSet(UBound(objectSet) + 1)
                                objectSet(UBound(objectSet)) = listCollID(0)
                                condString = condString & listCollID(0) & " = '" & row(listCollID(0)) & "' AND "
                            End If
                        Next
                        If condString <> String.Empty Then condString = condString.Remove(condString.Length - 5, 5)
                        ReDim Preserve objectSet(UBound(objectSet) + 1)
                        objectSet(UBound(objectSet)) = "mautono".ToLower
                        ReDim Preserve objectSet(UBound(objectSet) + 1)
                        objectSet(UBound(objectSet)) = "dautono".ToLower
                        ReDim Preserve objectSet(UBound(objectSet) + 1)
                        objectSet(UBound(objectSet)) = "ListSno".ToLower
                        ReDim Preserve objectSet(UBound(objectSet) + 1)
                        objectSet(UBound(objectSet)) = "cud_status".ToLower
                        updatedRow = False
                        defClmValue = ""
                        For Each clm As DataColumn In exeScript.Columns
                            defClmValue = ""
                            updatedRow = False

                            For i As Integer = 0 To objectSet.Count - 1
                                If clm.ColumnName.ToLower() = objectSet(i).ToLower Then
                                    updatedRow = True
                                    Exit For
                                End If
                            Next
                            Select Case clm.ColumnName.ToLower
                                Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower, "cud_status".ToLower
                                Case Else
                                    ' Type names come from the .NET column type, so DateTime and
                                    ' TimeSpan columns are formatted by scriptDateTimeValue,
                                    ' String columns and all other types by sqlLiteral.
                                    Select Case clm.DataType.Name.ToLower
                                        Case "datetime".ToLower()
                                            defClmValue = scriptDateTimeValue(row(clm.ColumnName))
                                        Case "timespan".ToLower()
                                            defClmValue = scriptDateTimeValue(row(clm.ColumnName))
                                        Case "String".ToLower()
                                        ' A null string is stored as '' instead of NULL; the
                                        ' assignment changes only the in-memory DataTable row.
                                        If row(clm.ColumnName) Is DBNull.Value Then
                                            row(clm.ColumnName) = ""
                                        End If
                                        defClmValue = sqlLiteral(row(clm.ColumnName))
                                    Case Else
                                        ' A null non-string value, such as a number, is written as
                                        ' '0'.
                                        If row(clm.ColumnName) Is DBNull.Value Then
                                            row(clm.ColumnName) = 0
                                        End If
                                        defClmValue = sqlLiteral(row(clm.ColumnName))
                                    End Select
                                    insTblString = insTblString & defClmValue & ","
                            End Select
                        Next

                        insTblString = insTblString.TrimEnd(",") & ")"

                        insTblString = insTblString & ";"
                        filePath = My.Computer.FileSystem.CombinePath(insstrImpFilePath, tableName & ".sql")
                        ' Append mode means each row adds one INSERT line to the table's dump
                        ' file, which is opened and closed again for every row.
                        Using insstemWriter As New StreamWriter(File.Open(filePath, FileMode.Append))
                            insstemWriter.WriteLine(insTblString)
                        End Using
                    Next
                    Loop

                End Using
            Next
                logString = "Insert Records to DB - Missing - Started"
            rtbWrite(logString, True, True, "actlog")
                sno = 0
            ' Each dump file is executed once as a script split on ';', and the progress bar now
            ' counts files instead of rows.
            impFiles = Directory.GetFiles(insstrImpFilePath)
            pb1.Maximum = impFiles.Count
            pb1.Value = 0
            For Each executeScripts In impFiles
                logString = executeScripts
                ' The file path is logged without a line break so " --> Done" appears on the same
                ' log line after the script runs.
                rtbWrite(logString, False, True, "actlog")
                sno = talderexDbsTool.talderexExecuteSQLScript(executeScripts, False, ";")

                logString = " --> Done"

                ' Writes a message to the user interface.
                rtbWrite(logString, True, False, "actlog")
                pb1.Value = pb1.Value + 1
            Next
                logString = "Insert Records to DB - Missing - Completed"

                rtbWrite(logString, True, True, "actlog")

                Return True

            Catch ex As Exception
                ' The exception message goes to the activity log first, then to the shared error
                ' handler.
                rtbWrite(ex.Message, True, True, "actlog")
                talderexErrorHandler(ex)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Wraps any value in single quotes after MySQL string escaping, then turns CR and LF into
        ''' the two-character sequences \r and \n so the literal never spans lines. Example: O'Neil
        ''' becomes 'O\'Neil' and the number 5 becomes '5'. Convert.ToString gives an empty string
        ''' for Nothing or DBNull, so those become ''.
        ''' </summary>
        Private Function sqlLiteral(value As Object) As String
            Return "'" & MySqlHelper.EscapeString(Convert.ToString(value)).Replace(vbCr, "\r").Replace(vbLf, "\n") & "'"
        End Function

#End Region

    End Class
