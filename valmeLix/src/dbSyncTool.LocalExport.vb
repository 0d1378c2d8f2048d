' Reads every row of each tracked table from the "rsync" database and writes one .sql file per
' table into a backup folder, turning each row into an INSERT or UPDATE aimed at the table's own
' database. It then runs each file in that folder through talderexExecuteSQLScript and finally
' calls syncDeletedRecords with the caller's flag. Progress is reported through rtbWrite and pb1.
' syncCancel is checked before each table and each file and returns False early. Any exception is
' logged, passed to the error handler and gives False.
Imports renriZa

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

#Region "Functions"
    Public Function local_exportRecords(ByVal update_flagOf As String,
                                        ByVal trackTblOf As DataTable) As Boolean
        Dim dtList_of As New DataTable
        Dim livecnn As MySql.Data.MySqlClient.MySqlConnection = Nothing

        Try
            livecnn = talderexGV.talderexDbsConnection(False)
            livecnn.Open()

            Dim livecmd As MySql.Data.MySqlClient.MySqlCommand
            livecmd = New MySql.Data.MySqlClient.MySqlCommand
            livecmd.Connection = livecnn
            livecmd.CommandType = CommandType.Text

            Dim iProc As Integer = 0
            Dim dtQueryString As String = ""
            Dim localdbname As String = ""
            Dim livedbname As String = ""
            Dim insertqry As String
            Dim updateqry As String

            Dim filename1 As String
            Dim bkupfolder As String = String.Empty
            ' The folder path is built from settings as the lowercased server path, then
            ' ipdatasync/<clientUploadFolder>/dumpexportrsync/. The restore step below reads its
            ' files back from this same folder.
            bkupfolder &= talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            bkupfolder &= "ipdatasync" & "/" & talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & "/"
            bkupfolder &= "dumpexportrsync/"

            logString = "Prepare Files to Export"
            rtbWrite(logString, False, True, "actlog")

            For Each fs As DataRow In trackTblOf.Rows
                ' Cancelling here leaves any files already written in the folder, and nothing has
                ' been restored yet.
                If syncCancel() = True Then
                    Return False
                End If
                ' Hold tables and the two sync configuration tables are never exported.
                Select Case fs.Item("fldtblname").ToString.ToLower
                    Case "trd_24h_posinvoicehold_det".ToLower, "trd_24h_posinvoicehold_mst".ToLower
                        Continue For
                    Case "def_0001_sync_tables".ToLower, "def_0002_sync_defaults".ToLower
                        Continue For
                End Select

                livedbname = talderexGV.talderexDatabaseName("rsync", False, "") 'Get Saas_User Database Name
                ' The target database is looked up from the table name's prefix before the first
                ' underscore, so a table "abc_0001_x" uses the prefix "abc".
                localdbname = talderexGV.talderexDatabaseName(fs.Item("fldtblname").Split("_")(0), True, "") 'Get Saas_User Database Name
                dtQueryString = "select * from " & livedbname & "." & fs.Item("fldtblname") & ""

                dtList_of = talderexDbsTool.GetListTable(dtQueryString, 1, False)
                ' A null or empty result writes no file for that table.
                If dtList_of Is Nothing OrElse dtList_of.Rows.Count = 0 Then Continue For

                insertqry = String.Empty
                updateqry = ""
                ' The progress bar is reset for each table and advanced once per row below.
                pb1.Maximum = dtList_of.Rows.Count
                pb1.Value = 0

                ' Only the second underscore-separated part of the table name is logged, followed
                ' by its row count.
                logString = fs.Item("fldtblname").ToString.Split("_")(1) & "-" & dtList_of.Rows.Count & ", "
                rtbWrite(logString, False, False, "actlog")

                filename1 = My.Computer.FileSystem.CombinePath(bkupfolder, fs.Item("fldtblname") & ".sql")
                ' FileMode.Create overwrites a file of the same name left by an earlier run.
                Using writer As New IO.StreamWriter(IO.File.Open(filename1, IO.FileMode.Create))
                    For Each dr_of As DataRow In dtList_of.Rows
                        updateqry = String.Empty
                        Dim colval As String = ""

                        ' The column list skips the four bookkeeping columns. The values loop
                        ' below skips the same four in the same column order, so names and values
                        ' line up.
                        insertqry = "insert into `" & localdbname & "`.`" & fs.Item("fldtblname") & "` ("
                        For Each col As DataColumn In dtList_of.Columns
                            Select Case col.ColumnName.ToLower
                                Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower, "cud_status".ToLower
                                    Continue For
                            End Select
                            insertqry &= "`" & col.ColumnName.Replace("`", "``") & "`,"
                        Next
                        insertqry = insertqry.TrimEnd(",") & ") values ("

                        Dim dlistSts As String = "="
                        Dim [type] As String = "List"
                        ' These entries describe the table's fields. Each fldValue is
                        ' comma-separated: item 0 is the column name and item 3 equal to "true"
                        ' marks a key column. Key columns feed the WHERE clause, with escaped
                        ' values, and keycol, which keeps them out of SET.
                        Dim dListData As List(Of renriZa.talderexRAFiles) =
                            talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, dlistSts,
                                               [type], fs.Item("fldtblname").ToString.Split("_")(1),
                                               fs.Item("fldtblname"), "", "", "")
                        Dim keycol() As String = {}
                        Dim wherecls As String = ""
                        Dim fieldSpec As String()
                        For C As Integer = 0 To dListData.Count - 1
                            fieldSpec = dListData.Item(C).fldValue.Split(",")
                            If fieldSpec(3).ToLower = "True".ToLower Then
                                ReDim Preserve keycol(UBound(keycol) + 1)
                                keycol(UBound(keycol)) = fieldSpec(0)
                                wherecls &= fieldSpec(0) & " = '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString("" & dr_of(fieldSpec(0))) & "' AND "
                            End If
                        Next
                        ' Strips the final " AND " (five characters), so "id = '7' AND " becomes
                        ' "id = '7'".
                        If wherecls <> String.Empty Then wherecls = wherecls.Remove(wherecls.Length - 5, 5)
                        ' The bookkeeping names are added to keycol so they can never reach the
                        ' SET list, even though the loop below already skips them.
                        ReDim Preserve keycol(UBound(keycol) + 1)
                        keycol(UBound(keycol)) = "mautono".ToLower
                        ReDim Preserve keycol(UBound(keycol) + 1)
                        keycol(UBound(keycol)) = "dautono".ToLower
                        ReDim Preserve keycol(UBound(keycol) + 1)
                        keycol(UBound(keycol)) = "ListSno".ToLower
                        ReDim Preserve keycol(UBound(keycol) + 1)
                        keycol(UBound(keycol)) = "cud_status".ToLower

                        ' Key columns still get a value in the INSERT, but dataexistformula keeps
                        ' them out of the UPDATE's SET list.
                        Dim dataexistformula As Boolean = False
                        For Each col As DataColumn In dtList_of.Columns
                            colval = ""
                            dataexistformula = False
                            For d As Integer = 0 To keycol.Count - 1
                                If col.ColumnName.ToLower = keycol(d).ToLower Then
                                    dataexistformula = True
                                    Exit For
                                End If
                            Next
                            Select Case col.ColumnName.ToLower
                                Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower, "cud_status".ToLower
                                    Continue For
                            End Select
                            ' Values are formatted by .NET type. DateTime and TimeSpan go through
                            ' scriptDateTimeValue. A null String becomes '' and any other null
                            ' type becomes '0', so a null Decimal is written as '0'. Both null
                            ' cases also write the replacement back into the DataRow.
                            Select Case col.DataType.Name.ToLower
                                Case "datetime".ToLower
                                    colval = scriptDateTimeValue(dr_of(col.ColumnName))
                                Case "timespan".ToLower
                                    colval = scriptDateTimeValue(dr_of(col.ColumnName))
                                Case "String".ToLower
                                    If dr_of(col.ColumnName) Is DBNull.Value Then dr_of(col.ColumnName) = ""
                                    Dim strcol As String = MySql.Data.MySqlClient.MySqlHelper.EscapeString("" & dr_of(col.ColumnName))
                                    colval = "'" & strcol & "'"
                                Case Else
                                    If dr_of(col.ColumnName) Is DBNull.Value Then dr_of(col.ColumnName) = 0
                                    colval = "'" & MySql.Data.MySqlClient.MySqlHelper.EscapeString("" & dr_of(col.ColumnName)) & "'"
                            End Select
                            If dataexistformula = False Then
                                updateqry &= "`" & col.ColumnName.Replace("`", "``") & "` = " & colval & ", "
                            End If
                            insertqry &= colval & ","
                        Next
                        ' Removes the trailing ", " left after the last SET item.
                        updateqry = updateqry.TrimEnd(",", " ")

                        ' A row whose cud_status is "INSERT" becomes an insert. Any other value
                        ' becomes an UPDATE built from the SET list and the key WHERE clause. The
                        ' row must have a cud_status column, because it is read here directly.
                        If dr_of("cud_status") = "INSERT" Then
                            insertqry = insertqry.TrimEnd(",") & ")"
                        Else
                            insertqry = "UPDATE `" & localdbname & "`.`" & fs.Item("fldtblname") & "` SET " & updateqry & " WHERE " & wherecls
                        End If

                        ' The trailing ";" matches the delimiter passed to talderexExecuteSQLScript
                        ' when these files are run below.
                        insertqry &= ";"
                        ' Each statement is one line ending in ";", written in the table's row
                        ' order.
                        writer.WriteLine(insertqry)

                        pb1.Value += 1
                    Next
                    ' Close is called explicitly, but the Using block would also release the
                    ' writer.
                    writer.Close()

                End Using

            Next

            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            livecmd = Nothing

            ' The connection is closed before the restore, which runs its scripts through
            ' talderexDbsTool.
            livecnn.Close()
            livecnn.Dispose()

            'UPDATE PULL
            logString = "Restore Data - Started"
            rtbWrite(logString, True, True, "actlog")

            ' The loop takes every file in the folder, including ones not written in this run, in
            ' the order GetFiles returns them.
            Dim fn1() As String = IO.Directory.GetFiles(bkupfolder)
            For Each fsqlname As String In fn1
                If syncCancel() = True Then
                    Return False
                End If
                logString = fsqlname
                rtbWrite(logString, False, True, "actlog")

                ' The returned count goes into iProc, and the loop continues to the next file
                ' whatever it returns.
                iProc = talderexDbsTool.talderexExecuteSQLScript(fsqlname, True, ";")

                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
            Next
            logString = "Restore Data --> Done"
            rtbWrite(logString, True, False, "actlog")


            logString = "Update Changes ( D )(Remote)"
            rtbWrite(logString, False, True, "actlog")

            ' Deletions are handled only after all restore files have run. On failure the message
            ' goes to both actlog and rtbLog.
            If syncDeletedRecords(update_flagOf, True) = False Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")
                Return False
            End If
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            Return True

        Catch ex As Exception
            ' Only the exception message is written to the activity log; the full exception goes
            ' to talderexErrorHandler.
            rtbWrite(ex.Message, True, True, "actlog")
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
            ' Finally runs after every early Return as well. On the normal path the connection was
            ' already disposed above, so this disposes it a second time.
            If livecnn IsNot Nothing Then livecnn.Dispose()
        End Try

    End Function

#End Region


End Class
