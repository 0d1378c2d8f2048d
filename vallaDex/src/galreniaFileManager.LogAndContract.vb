Imports System.IO
Imports System.Management

Imports renriZa
Imports renriZa.renriZaVariables

Partial Public Class galreniaFileManager
    Inherits System.Windows.Forms.Form

#Region "Form Events and Methods"
    Private Sub btnLogShow_Click(sender As Object, e As EventArgs) Handles btnLogShow.Click
        Try
            Dim listLog As DataTable = New DataTable
            With listLog
                .Columns.Add("autono", GetType(System.String))
                .Columns.Add("prodNo", GetType(System.String))
                .Columns.Add("versionNo", GetType(System.String))
                .Columns.Add("systemPath", GetType(System.String))
                .Columns.Add("systemName", GetType(System.String))
                .Columns.Add("systemType", GetType(System.String))
                .Columns.Add("startDate", GetType(System.String))
                .Columns.Add("endDate", GetType(System.String))
                .Columns.Add("statusFlag", GetType(System.String))
                .Columns.Add("clientId", GetType(System.String))
                .Columns.Add("clientName", GetType(System.String))
            End With
            With dgvLog
                .DataSource = listLog
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White

                ' Mono: a new DataSource drops the generated columns, remade only with this on (.NET keeps them).
                .AutoGenerateColumns = True
                ' The lookups use the DataTable column names, so renaming a column above must be
                ' repeated here. The header texts such as S.No and Product ID are display labels
                ' only.
                .Columns("autono").DisplayIndex = 0
                .Columns("autono").HeaderText = "S.No"
                .Columns("autono").Width = 30
                .Columns("prodNo").DisplayIndex = 1
                .Columns("prodNo").HeaderText = "Product ID"
                .Columns("prodNo").Width = 90
                .Columns("versionNo").DisplayIndex = 2
                .Columns("versionNo").HeaderText = "Version"
                .Columns("versionNo").Width = 70
                .Columns("systemPath").DisplayIndex = 3
                .Columns("systemPath").HeaderText = "System Path"
                .Columns("systemPath").Width = 100
                .Columns("systemName").DisplayIndex = 4
                .Columns("systemName").HeaderText = "System Name"
                .Columns("systemName").Width = 70
                .Columns("systemType").DisplayIndex = 5
                .Columns("systemType").HeaderText = "System Type"
                .Columns("systemType").Width = 80
                .Columns("startDate").DisplayIndex = 6
                .Columns("startDate").HeaderText = "Start Date"
                .Columns("startDate").Width = 80
                .Columns("endDate").DisplayIndex = 7
                .Columns("endDate").HeaderText = "End Date"
                .Columns("endDate").Width = 80
                .Columns("statusFlag").DisplayIndex = 8
                ' The server's statusFlag field is the one shown under the Remark heading.
                .Columns("statusFlag").HeaderText = "Remark"
                .Columns("statusFlag").Width = 150
                .Columns("clientId").DisplayIndex = 9
                .Columns("clientId").HeaderText = "Client Id"
                .Columns("clientId").Width = 100
                .Columns("clientName").DisplayIndex = 10
                .Columns("clientName").HeaderText = "Client Name"
                .Columns("clientName").Width = 100
            End With

            Dim galreniaY20Path As String = ""
            ' The address is the FixTool folder, a "/", then the FixLogFetch page, both read from
            ' the URL settings of dlistVersion. The omitted arguments of talderexListObject take
            ' their declared defaults.
            galreniaY20Path = talderexGV.talderexListObject(renriZaVariables.dlistVersion, , , "URL", "FixTool", "FixFolder")
            galreniaY20Path = galreniaY20Path & "/" & talderexGV.talderexListObject(renriZaVariables.dlistVersion, , , "URL", "FixTool", "FixLogFetch")

            ' Parameters
            galreniaY20Path = galreniaY20Path & "?"

            ' The trimmed box text is appended as typed. An empty box still sends the request,
            ' with an empty prodNo.
            galreniaY20Path &= "prodNo=" & txtLogPId.Text.Trim
            Dim returnContents As String = cPnl.isaisrunWebFile(galreniaY20Path, "ISAISY20")

            ' A trailing "#" leaves an empty last entry, which the length check below skips.
            Dim contentList() As String = returnContents.Split("#")
            For index = 0 To contentList.Length - 1
                If contentList(index).Length > 0 Then
                    ' Each record needs at least eleven comma-separated fields, in the order of
                    ' the columns above. A shorter record throws at the indexing, and the handler
                    ' ends the loop with the earlier rows kept. Fields past the eleventh are
                    ' ignored, and a comma inside a field shifts every later column.
                    listLog.Rows.Add(contentList(index).Split(",")(0),
                                     contentList(index).Split(",")(1),
                                     contentList(index).Split(",")(2),
                                     contentList(index).Split(",")(3),
                                     contentList(index).Split(",")(4),
                                     contentList(index).Split(",")(5),
                                     contentList(index).Split(",")(6),
                                     contentList(index).Split(",")(7),
                                     contentList(index).Split(",")(8),
                                     contentList(index).Split(",")(9),
                                     contentList(index).Split(",")(10))
                End If
            Next

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
#End Region
#Region "InfoPlus Sync Section"
    ''' <summary>
    ''' Lists every row of the InfoPlus master table whose mgrano appears on more than one active,
    ''' posted contract. An empty result sets pushFlag, which btnContractPush_Click checks before it
    ''' pushes.
    ''' </summary>
    Private Sub btnContractFetch_Click(sender As Object, e As EventArgs) Handles btnContractFetch.Click
        Try
            ' pushFlag is cleared first. A fetch that throws or finds rows therefore leaves
            ' pushing blocked.
            pushFlag = False
            Dim listContract As DataTable = New DataTable
            Dim nTalderex As talderexDatabaseTools = New talderexDatabaseTools
            Dim accessTable As String = String.Empty
            ' The table name is read from dlistInfoplus under J7 and TableMaster. The part before
            ' its first "_" goes to talderexDatabaseName, and that result joined by a dot to the
            ' full table name gives the qualified table.
            accessTable = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, , , "J7", , "TableMaster")
            accessTable = talderexGV.talderexDatabaseName(accessTable.Split("_")(0)) & "." & accessTable
            ' The subquery keeps the mgrano values that occur on more than one active, posted row.
            ' The outer query then returns every row with those values, whatever its status,
            ' ordered by mgrano so the duplicates sit together.
            listContract = nTalderex.GetListTableJoin("SELECT mtno, mdate, mgrano, mcode, mname, mcompany, mstdate, meddate, mstat FROM " & accessTable & _
                                                     " WHERE mgrano IN " & _
                                                     "(SELECT mgrano FROM " & accessTable & " WHERE mstat = 'Active' AND mpost = 'Post' GROUP BY mgrano HAVING COUNT(mgrano) > 1 AND mstat = 'Active' AND mpost = 'Post') ORDER BY mgrano", 1)
            ' pushFlag is set only when no product number is duplicated.
            If listContract.Rows.Count = 0 Then pushFlag = True
            With dgvContract
                .DataSource = listContract
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White

                ' These names must match the select list above, since the grid generates its
                ' columns from the bound table by default.
                .Columns("mtno").HeaderText = "Contract"
                .Columns("mtno").Width = 90
                .Columns("mdate").HeaderText = "Date"
                .Columns("mdate").Width = 70
                .Columns("mgrano").HeaderText = "Prod No"
                .Columns("mgrano").Width = 100
                ' Binding before the rows are added lets rows added later show through the
                ' binding. Rows added before a failing record therefore stay visible.
                .Columns("mcode").HeaderText = "Client ID"
                .Columns("mcode").Width = 90
                .Columns("mname").HeaderText = "Client Name"
                .Columns("mname").Width = 150
                .Columns("mcompany").HeaderText = "Company"
                .Columns("mcompany").Width = 250
                .Columns("mstdate").HeaderText = "Start Date"
                .Columns("mstdate").Width = 80
                .Columns("meddate").HeaderText = "End Date"
                .Columns("meddate").Width = 80
                .Columns("mstat").HeaderText = "Status"
                .Columns("mstat").Width = 70

            End With
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    Private Sub dgvContract_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvContract.CellMouseDoubleClick
        Try
            ' Clicks on a header have a row or column index of -1 and are ignored.
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            ' The clicked cell's value, as text, is handed to mdiParentForm.externalCall.
            mdiParentForm.externalCall(dgvContract(e.ColumnIndex, e.RowIndex).Value.ToString)
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Writes every active, posted contract row into a SQL script in the local sync folder: one
    ''' TRUNCATE, then one INSERT per row. It then clears the remote dumpexportrsync folder, uploads
    ''' the local folder's files there, and asks the IPSYNC restore page to load them into the
    ''' target database. Each stage stops with a message when it fails.
    ''' </summary>
    Private Sub btnContractPush_Click(sender As Object, e As EventArgs) Handles btnContractPush.Click
        Try
            ' Pushing waits until a fetch in this form has found no duplicate product numbers.
            If pushFlag = False Then
                MsgBox("Duplicates Probably Exist. Please Verify!")
                Exit Sub
            End If
            Dim nTalderex As talderexDatabaseTools = New talderexDatabaseTools
            Dim accessTable As String = String.Empty
            accessTable = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, , , "J7", , "TableMaster")
            Dim contractTable As String = accessTable
            accessTable = talderexGV.talderexDatabaseName(accessTable.Split("_")(0)) & "." & accessTable
            Dim listContractData As DataTable = New DataTable
            listContractData = nTalderex.GetListTable("SELECT * FROM " & accessTable & " WHERE mstat = 'Active' AND mpost = 'Post' ORDER BY NULL", 1)
            If listContractData Is Nothing OrElse listContractData.Rows.Count = 0 Then
                MsgBox("No Records!")
                Exit Sub
            End If
            Dim localPath As String = String.Empty
            ' The local folder is the lower-cased serverpath from mlistInitialize, then
            ' "ipdatasync/", then the clientUploadFolder setting and "/". The script is named
            ' after the contract table, with ".sql" added.
            localPath &= talderexGV.talderexListObject(renriZaVariables.mlistInitialize, , , "ipnpath", "serverpath").ToLower & "/"
            localPath &= "ipdatasync/"
            localPath &= talderexGV.talderexListObject(renriZaVariables.dlistVersion, , , "URL", "IPSYNC", "clientUploadFolder") & "/"
            Dim localFilePath As String = My.Computer.FileSystem.CombinePath(localPath, contractTable & ".sql")
            Dim contractUpdateSQL As String = String.Empty

            Dim todbSQL As String = ""
            Dim todbname As String = ""

            ' FileMode.Create replaces an earlier script of the same name.
            Dim sw As StreamWriter = New StreamWriter(File.Open(localFilePath, FileMode.Create))
            Using sw
                todbname = talderexGV.talderexListObject(renriZaVariables.dlistVersion, , , "URL", "MySQL", "Database")
                ' The TRUNCATE comes first, so after the restore the target table holds only this
                ' script's rows.
                todbSQL = " TRUNCATE `" & todbname & "`.`" & contractTable & "`;"

                sw.WriteLine(todbSQL)
                For Each row As DataRow In listContractData.Rows
                    contractUpdateSQL = String.Empty
                    todbSQL = "INSERT INTO `" & todbname & "`.`" & contractTable & "` ("

                    ' The column list takes every column except ListSno, in table order. The value
                    ' loop below skips the same column, so names and values line up.
                    For Each column As DataColumn In listContractData.Columns
                        Dim columnName As String = column.ColumnName.ToLower
                        If columnName = "ListSno".ToLower Then
                            Continue For
                        End If
                        todbSQL &= column.ColumnName & ","

                    Next
                    todbSQL = todbSQL.TrimEnd(",") & ") values ("

                    Dim talderexTableFields As List(Of talderexRAFiles) = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, , "List", contractTable.Split("_")(1), contractTable)
                    Dim keyFields() As String = {}
                    Dim keysWhere As String = ""
                    For index = 0 To talderexTableFields.Count - 1
                        Dim detailElements() As String = talderexTableFields(index).fldValue.Split(",")
                        If detailElements(3).ToLower = "True".ToLower Then
                            ReDim Preserve keyFields(UBound(keyFields) + 1)
                            keyFields(UBound(keyFields)) = detailElements(0)
                            keysWhere &= detailElements(0) & " = '" & row(detailElements(0)) & "' AND "
                        End If
                    Next
                    If keysWhere <> String.Empty Then
                        keysWhere = keysWhere.Remove(keysWhere.Length - 5, 5)
                    End If
                    ReDim Preserve keyFields(UBound(keyFields) + 1)
                    keyFields(UBound(keyFields)) = "mautono".ToLower
                    ReDim Preserve keyFields(UBound(keyFields) + 1)
                    keyFields(UBound(keyFields)) = "dautono".ToLower
                    ReDim Preserve keyFields(UBound(keyFields) + 1)
                    keyFields(UBound(keyFields)) = "ListSno".ToLower
                    ReDim Preserve keyFields(UBound(keyFields) + 1)
                    keyFields(UBound(keyFields)) = "cud_status".ToLower
                    Dim fillerBoolean As Boolean = False
                    For Each column As DataColumn In listContractData.Columns
                        Dim fillerValue As String = ""
                        fillerBoolean = False
                        For loopIndex As Integer = 0 To keyFields.Count - 1
                            If column.ColumnName.ToLower = keyFields(loopIndex).ToLower Then
                                fillerBoolean = True
                                Exit For
                            End If
                        Next loopIndex
                        ' ListSno is skipped here as in the column list, keeping the value count
                        ' equal to the column count.
                        Select Case column.ColumnName.ToLower
                            Case "ListSno".ToLower
                                Continue For
                            Case Else
                                Select Case column.DataType.Name.ToLower
                                    ' A date-time is written quoted in the form yyyy-MM-dd
                                    ' HH:mm:ss, and a DBNull as an unquoted NULL.
                                    Case "datetime".ToLower
                                        Dim dateValue As Date
                                        If row(column.ColumnName) Is System.DBNull.Value Then
                                            fillerValue = "NULL"
                                        Else
                                            dateValue = row(column.ColumnName)
                                            fillerValue = "'" & dateValue.ToString("yyyy-MM-dd HH:mm:ss") & "'"
                                        End If
                                    Case "timespan".ToLower
                                        Dim timeValue As TimeSpan
                                        If row(column.ColumnName) Is System.DBNull.Value Then
                                            fillerValue = "NULL"
                                        Else
                                            timeValue = row(column.ColumnName)
                                            ' TimeSpan text is written quoted; one and a half
                                            ' hours gives '01:30:00'.
                                            fillerValue = "'" & timeValue.ToString & "'"
                                        End If
                                    Case "String".ToLower
                                        ' A DBNull string is replaced by "" in the fetched row
                                        ' itself, so the INSERT gets an empty quoted string rather
                                        ' than NULL.
                                        If row(column.ColumnName) Is System.DBNull.Value Then row(column.ColumnName) = ""
                                        ' The backslash is doubled first, so the backslashes added
                                        ' for the comma, single quote, double quote and colon are
                                        ' not doubled again. For example, O'Neil, Inc becomes
                                        ' 'O\'Neil\, Inc'.
                                        Dim sanString As String = row(column.ColumnName).Replace("\", "\\").Replace(",", "\,").Replace("'", "\'").Replace("""", "\""").Replace(":", "\:")
                                        fillerValue = "'" & sanString & "'"
                                    Case Else
                                        ' Any other type turns a DBNull into 0 in the row, then
                                        ' quotes the value's default text; 12 becomes '12'.
                                        If row(column.ColumnName) Is System.DBNull.Value Then row(column.ColumnName) = 0
                                        fillerValue = "'" & row(column.ColumnName) & "'"
                                End Select
                                If Not fillerBoolean Then
                                    contractUpdateSQL &= column.ColumnName & " = " & fillerValue & ", "
                                End If
                                ' Values are appended in column order, each followed by a comma.
                                todbSQL &= fillerValue & ","
                        End Select

                    Next
                    contractUpdateSQL = contractUpdateSQL.TrimEnd(","c, " "c)
                    ' The trailing comma is dropped and the statement closed. Each INSERT goes on
                    ' its own line of the script.
                    todbSQL = todbSQL.TrimEnd(",") & ")"
                    todbSQL &= ";"
                    sw.WriteLine(todbSQL)
                Next
                sw.Close()
            End Using

            ' The remote folder is cleared first, so only this upload's files are there when the
            ' restore runs.
            If Not cPnl.isaisclearWebFiles("dumpexportrsync/", "IPSYNC") Then
                MsgBox("Remote File Clear Failed")
                Exit Sub
            End If

            Dim rFilePath As String = String.Empty

            rFilePath &= "dumpexportrsync/"
            ' Every file in the local folder is uploaded, not only the new script, so any other
            ' file left there is sent too.
            Dim filesList() As String = Directory.GetFiles(localPath)
            For Each fileName In filesList
                If Not cPnl.isaisuploadWebFile(fileName, rFilePath, localPath, "IPSYNC") Then
                    MsgBox("Remote File Upload Failed")
                    Exit Sub
                End If
            Next

            Dim rsyncPath As String = String.Empty
            rsyncPath &= talderexGV.talderexListObject(renriZaVariables.dlistVersion, , , "URL", "IPSYNC", "webPath")
            rsyncPath &= talderexGV.talderexListObject(renriZaVariables.dlistVersion, , , "URL", "IPSYNC", "webSyncFilesFolder") & "/"
            rsyncPath &= talderexGV.talderexListObject(renriZaVariables.dlistVersion, , , "URL", "IPSYNC", "fileRestoreSyncData")

            rsyncPath &= "?"
            rsyncPath &= "todbname=" & todbname & "&"
            rsyncPath &= "clientid=" & renriZaVariables.galreniaDictionary("clientName") & "&"
            ' Removing the final "&" leaves the address ending in clientid=<clientName>.
            rsyncPath = rsyncPath.Remove(rsyncPath.Length - 1)

            Dim rsyncResponse As String = cPnl.isaisrunWebFile(rsyncPath, "IPSYNC")
            ' Only the reply "rsyncRestored" counts as success. Case and surrounding whitespace
            ' are ignored.
            If rsyncResponse.Trim.ToLower <> "rsyncRestored".ToLower Then
                MsgBox("Remote File Data Restore Failed")
                Exit Sub
            Else
                MsgBox("Completed")
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
#End Region
End Class
