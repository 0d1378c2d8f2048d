Imports vallaDex.cPanelClass
Imports renriZa.renriZaVariables
Imports renriZa.talderexDatabaseTools

Imports MySql.Data.MySqlClient

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

#Region "Dump Commands"

    ''' <summary>
    ''' Writes one SQL statement per row of each tracked table into a .sql file in the local upload
    ''' folder, uploads every file in that folder, then calls a web restore script and returns True
    ''' only if it replies "rsyncRestored". It returns False on cancel, on the first failed upload,
    ''' on any other restore reply, or on an exception.
    ''' </summary>
    Function dump_exportRecords(ByVal update_flagOf As String, ByVal trackTblOf As DataTable) As Boolean

        Dim exportTable As New DataTable
        Dim tempPath As String
        Dim talderexConn As MySqlConnection = Nothing

        Try
            Dim talderexCmd As MySqlCommand
            Dim sqlString As String, sqlWhereCondition As String, mstString As String, detString As String
            Dim rsyncDbName As String, targetDbName As String
            Dim cSno As Integer
            Dim uploadUri As String

            talderexConn = talderexGV.talderexDbsConnection(False)
            talderexConn.Open()

            talderexCmd = New MySqlCommand
            talderexCmd.Connection = talderexConn
            talderexCmd.CommandType = CommandType.Text

            cSno = 0

            sqlString = ""
            mstString = ""
            detString = ""
            sqlWhereCondition = ""
            uploadUri = String.Empty

            ' The local folder is the lowercased serverpath, then "/ipdatasync/", the
            ' clientUploadFolder value and "/dumpexportrsync/". For example, "D:\Srv" and "c1"
            ' give "d:\srv/ipdatasync/c1/dumpexportrsync/", and only the serverpath part is
            ' lowercased.
            uploadUri += talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            uploadUri += "ipdatasync/"
            uploadUri += talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & "/"
            uploadUri += "dumpexportrsync/"

            logString = "Prepare Files to Export"
            rtbWrite(logString, False, True, "actlog")

            For Each exportRow As DataRow In trackTblOf.Rows
                Dim syncFlagString As String

                ' Cancel is checked once per table, so a file that is already being written is
                ' finished before the run stops.
                If syncCancel() = True Then
                    Return False
                End If

                ' The hold-invoice tables and the two sync definition tables are never exported.
                Select Case exportRow("fldtblname").ToString.ToLower
                    Case "trd_24h_posinvoicehold_det".ToLower, "trd_24h_posinvoicehold_mst".ToLower
                        Continue For

                    Case "def_0001_sync_tables".ToLower, "def_0002_sync_defaults".ToLower
                        Continue For
                End Select

                ' Rows are read from the rsync database, but the statements name the database
                ' chosen by the table-name prefix. For example, "trd_24h_items" is written against
                ' the "trd" database.
                rsyncDbName = talderexGV.talderexDatabaseName("rsync", False, "")
                targetDbName = talderexGV.talderexDatabaseName(exportRow("fldtblname").Split("_")(0), True, "")
                sqlString = "select * from " & rsyncDbName & "." & (exportRow("fldtblname")) & ""
                exportTable = talderexDbsTool.GetListTable(sqlString, 1, False)
                ' Tables that return no rows write no file.
                If exportTable Is Nothing = True Or exportTable.Rows.Count = 0 Then
                    Continue For
                End If

                sqlWhereCondition = String.Empty
                syncFlagString = ""

                pb1.Maximum = exportTable.Rows.Count
                pb1.Value = 0

                ' The log shows the second name segment and the row count, for example "24h-12, ".
                logString = exportRow("fldtblname").ToString.Split("_")(1) & "-" & exportTable.Rows.Count & ", "
                rtbWrite(logString, False, False, "actlog")

                tempPath = My.Computer.FileSystem.CombinePath(uploadUri, exportRow("fldtblname") & ".sql")

                Using sw As New IO.StreamWriter(IO.File.Open(tempPath, IO.FileMode.OpenOrCreate))
                    For Each dr1 As DataRow In exportTable.Rows
                        sqlWhereCondition = String.Empty
                        mstString = ""
                        ' The column list leaves out the four bookkeeping columns ListSno,
                        ' mautono, dautono and cud_status. It is rebuilt for every row, but it
                        ' comes out the same each time.
                        syncFlagString = "insert into `" & targetDbName & "`.`" & exportRow("fldtblname") & "` ("

                        For Each dc1 As DataColumn In exportTable.Columns
                            Select Case dc1.ColumnName.ToLower
                                Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower, "cud_status".ToLower
                                Case Else
                                    syncFlagString += dc1.ColumnName & ","
                            End Select
                        Next
                        syncFlagString = syncFlagString.TrimEnd(",") & ") values ("

                        ' Each fldValue entry is comma-separated, with the field name at index 0
                        ' and the key flag at index 3, so it needs at least four parts.
                        Dim checkKeyString As List(Of renriZa.talderexRAFiles) = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistDBupdate, "=", "List", exportRow("fldtblname").ToString.Split("_")(1), exportRow("fldtblname"), "", "", "")

                        Dim arrayKeys() As String = New String() {}

                        Dim kString As String = ""

                        For kI As Integer = 0 To checkKeyString.Count - 1
                            Dim arrayPath() As String

                            arrayPath = checkKeyString(kI).fldValue.Split(",")
                            If arrayPath(3).ToLower = "True".ToLower Then ' True = galreniaKey
                                ReDim Preserve arrayKeys(UBound(arrayKeys) + 1)
                                arrayKeys(UBound(arrayKeys)) = arrayPath(0)

                                kString += arrayPath(0) & " = '" & dr1(arrayPath(0)).ToString.Replace("\", "\\").Replace("'", "\'") & "' AND "
                            End If
                        Next
                        If kString <> String.Empty Then
                            kString = kString.Remove(kString.Length - 5, 5)
                        End If

                        ' arrayKeys holds the key fields plus the four bookkeeping names, and any
                        ' column found in it is kept out of the SET list.
                        ReDim Preserve arrayKeys(UBound(arrayKeys) + 1)
                        arrayKeys(UBound(arrayKeys)) = "mautono".ToLower

                        ReDim Preserve arrayKeys(UBound(arrayKeys) + 1)
                        arrayKeys(UBound(arrayKeys)) = "dautono".ToLower

                        ReDim Preserve arrayKeys(UBound(arrayKeys) + 1)
                        arrayKeys(UBound(arrayKeys)) = "ListSno".ToLower

                        ReDim Preserve arrayKeys(UBound(arrayKeys) + 1)
                        arrayKeys(UBound(arrayKeys)) = "cud_status".ToLower

                        Dim keyChk As Boolean = False

                        ' One pass builds both the VALUES list, which has every non-bookkeeping
                        ' column including keys, and the SET list, which has only the non-key
                        ' columns. Both this loop and the header loop walk the same columns in the
                        ' same order and skip the same four names, so the values line up with the
                        ' column list.
                        For Each dc1 As DataColumn In exportTable.Columns
                            Dim cValue As String

                            cValue = ""
                            keyChk = False
                            For elNo As Integer = 0 To arrayKeys.Count - 1
                                If dc1.ColumnName.ToLower = arrayKeys(elNo).ToLower Then
                                    keyChk = True
                                    Exit For
                                End If
                            Next

                            Select Case dc1.ColumnName.ToLower
                                Case "ListSno".ToLower, "mautono".ToLower, "dautono".ToLower, "cud_status".ToLower
                                Case Else

                                    ' Values are formatted by their .NET type name. DateTime and
                                    ' TimeSpan go through scriptDateTimeValue, strings are escaped
                                    ' and quoted, and everything else is quoted as written.
                                    Select Case dc1.DataType.Name.ToLower
                                        Case "datetime".ToLower
                                            cValue = scriptDateTimeValue(dr1(dc1.ColumnName))
                                        Case "timespan".ToLower
                                            cValue = scriptDateTimeValue(dr1(dc1.ColumnName))
                                        Case "String".ToLower
                                            ' The DBNull is replaced in the row itself, so a null
                                            ' string is written as '' and, further down, a null of
                                            ' any other type is written as '0'.
                                            If dr1(dc1.ColumnName) Is DBNull.Value Then
                                                dr1(dc1.ColumnName) = ""
                                            End If
                                            Dim valueString As String
                                            ' Escapes backslash, comma, single quote, double quote
                                            ' and colon with a backslash. For example, a:b,c
                                            ' becomes 'a\:b\,c'.
                                            valueString = dr1(dc1.ColumnName).Replace("\", "\\").Replace(",", "\,").Replace("'", "\'").Replace("""", "\""").Replace(":", "\:")
                                            cValue = "'" & valueString & "'"
                                        Case Else
                                            If dr1(dc1.ColumnName) Is DBNull.Value Then
                                                dr1(dc1.ColumnName) = 0
                                            End If
                                            cValue = "'" & dr1(dc1.ColumnName) & "'"
                                    End Select

                                    If keyChk = False Then
                                        mstString += dc1.ColumnName & " = " & cValue & ", "
                                    End If

                                    syncFlagString += cValue & ","
                            End Select
                        Next

                        ' Strips the trailing ", " from the SET list.
                        mstString = mstString.TrimEnd(","c, " "c)

                        ' Only a cud_status of exactly "INSERT" produces an INSERT. Every other
                        ' value produces an UPDATE of the non-key columns, matched on the key
                        ' fields, so at least one key field is needed for the WHERE clause.
                        Select Case dr1("cud_status")
                            Case "INSERT"
                                syncFlagString = syncFlagString.TrimEnd(",") & ")"
                            Case Else
                                syncFlagString = "UPDATE `" & targetDbName & "`.`" & exportRow("fldtblname") & "` SET " & mstString & " WHERE " & kString
                        End Select
                        ' Each statement ends with ";" and sits on its own line in the file.
                        syncFlagString += ";"
                        sw.WriteLine(syncFlagString)
                        pb1.Value += 1
                    Next
                    sw.Close()
                End Using
            Next

            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            talderexCmd = Nothing

            ' The connection is closed before the uploads start, and the Finally block disposes it
            ' again on every exit, including the early cancel return.
            talderexConn.Close()
            talderexConn.Dispose()

            'upload data - _001
            Dim uploadUri2 As String = String.Empty
            ' This is the folder name on the remote side. The local folder is still uploadUri.
            uploadUri2 += "dumpexportrsync/"

            ' Lists every file in the folder, not only those written in this run.
            Dim fileEntries As String() = IO.Directory.GetFiles(uploadUri)

            ' Nothing converts to 0 here, so an empty folder returns True with no upload and no
            ' restore.
            If fileEntries.Length = Nothing Then
                Return True
            End If

            logString = "Upload Prepared Files - Started"
            rtbWrite(logString, True, True, "actlog")
            ' The bar starts at 1 with a maximum of count + 1, so it is full after the last file.
            pb1.Maximum = fileEntries.Count + 1
            pb1.Value = 1
            For Each fn As String In fileEntries
                logString = fn
                rtbWrite(logString, False, True, "actlog")

                ' The first failed upload stops the run; the remaining files are not sent and the
                ' restore is skipped.
                If cPnl.isaisuploadWebFile(fn, uploadUri2, uploadUri, "IPSYNC") = False Then
                    logString = " --> Failed - " & fn & " - " & uploadUri2
                    rtbWrite(logString, True, False, "actlog")
                    Return False
                End If
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
                pb1.Value += 1
            Next
            logString = "Upload Prepared Files - Completed"
            rtbWrite(logString, True, True, "actlog")

            logString = "Restore Data - Started"
            rtbWrite(logString, True, True, "actlog")
            mstString = String.Empty
            sqlString = String.Empty

            mstString += talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "webPath", "", "")
            mstString += talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "webSyncFilesFolder", "", "") & "/"
            mstString += talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "fileRestorersyncDump", "", "")
            mstString += "?"
            mstString += "todbname=" & talderexGV.talderexDatabaseName("def", True, "") & "&"
            ' update_flagOf is passed as the sync date as it is, without encoding.
            mstString += "syncdate=" & update_flagOf & "&"
            mstString += "clientid=" & talderexGV.galreniaDictionary.Item("clientName") & "&"
            mstString = mstString.Remove(mstString.Length - 1)

            logString = mstString
            rtbWrite(logString, False, True, "actlog")

            ' The reply is trimmed and compared with "rsyncRestored" ignoring case, and any other
            ' text counts as failure.
            sqlString = cPnl.isaisrunWebFile(mstString, "IPSYNC")

            If sqlString.Trim.ToLower <> "rsyncRestored".ToLower Then
                logString = " --> Failed -- " & sqlString
                rtbWrite(logString, True, False, "actlog")
                Return False
            End If
            logString = " --> Done" & " -- " & sqlString
            rtbWrite(logString, True, False, "actlog")

            Return True

        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            talderexGV.talderexErrorHandler(ex)
            Return False
        Finally
            ' Runs on every exit path, so the connection opened at the start is released after a
            ' cancel or an exception too.
            If talderexConn IsNot Nothing Then
                talderexConn.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Carries out the same upload and restore steps as dump_exportRecords, but the files come from
    ''' upload_prepareData rather than from an export loop, and cancel is checked only once, before
    ''' the preparation.
    ''' </summary>
    Function upload_dumpRecords(ByVal update_flagOf As String, ByVal trackTblOf As DataTable) As Boolean

        Dim exportTable As New DataTable

        Try
            logString = "Prepare Upload Data SQL"
            rtbWrite(logString, False, True, "actlog")

            If syncCancel() = True Then
                Return False
            End If
            ' When preparation fails, nothing is uploaded and the failure is logged to both actlog
            ' and rtbLog.
            If Not upload_prepareData(update_flagOf, trackTblOf) Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")
                Return False
            End If
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            Dim uploadUri As String = String.Empty
            ' Must match the folder that dump_exportRecords writes to and that upload_prepareData
            ' is expected to fill, or the upload finds nothing.
            uploadUri += talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            uploadUri += "ipdatasync/"
            uploadUri += talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & "/"
            uploadUri += "dumpexportrsync/"

            Dim uploadUri2 As String = String.Empty
            uploadUri2 += "dumpexportrsync/"

            ' Files left from an earlier run are uploaded as well.
            Dim fileEntries As String() = IO.Directory.GetFiles(uploadUri)
            ' An empty folder returns True without calling the restore script.
            If fileEntries.Length = Nothing Then
                Return True
            End If

            logString = "Upload Prepared Files - Started"
            rtbWrite(logString, True, True, "actlog")
            ' The bar runs from 1 to count + 1, as in dump_exportRecords.
            pb1.Maximum = fileEntries.Count + 1
            pb1.Value = 1
            For Each fn As String In fileEntries
                logString = fn
                rtbWrite(logString, False, True, "actlog")

                ' A failed upload returns False at once, and the restore does not run.
                If cPnl.isaisuploadWebFile(fn, uploadUri2, uploadUri, "IPSYNC") = False Then
                    logString = " --> Failed - " & fn & " - " & uploadUri2
                    rtbWrite(logString, True, False, "actlog")
                    Return False
                End If
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
                pb1.Value += 1
            Next
            logString = "Upload Prepared Files - Completed"
            rtbWrite(logString, True, True, "actlog")

            logString = "Restore Data - Started"
            rtbWrite(logString, True, True, "actlog")
            Dim mstString As String = String.Empty
            Dim sqlString As String = String.Empty

            mstString += talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "webPath", "", "")
            mstString += talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "webSyncFilesFolder", "", "") & "/"
            mstString += talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "fileRestorersyncDump", "", "")
            mstString += "?"
            mstString += "todbname=" & talderexGV.talderexDatabaseName("def", True, "") & "&"
            mstString += "syncdate=" & update_flagOf & "&"
            mstString += "clientid=" & talderexGV.galreniaDictionary.Item("clientName") & "&"
            mstString = mstString.Remove(mstString.Length - 1)

            logString = mstString
            rtbWrite(logString, False, True, "actlog")

            sqlString = cPnl.isaisrunWebFile(mstString, "IPSYNC")

            ' Success needs the trimmed reply to equal "rsyncRestored" ignoring case.
            If sqlString.Trim.ToLower <> "rsyncRestored".ToLower Then
                logString = " --> Failed -- " & sqlString
                rtbWrite(logString, True, False, "actlog")
                Return False
            End If
            logString = " --> Done" & " -- " & sqlString
            rtbWrite(logString, True, False, "actlog")

            Return True

        Catch ex As Exception
            ' Any exception is logged, passed to the shared error handler and reported as False.
            ' This method opens no connection, so no Finally block is needed.
            rtbWrite(ex.Message, True, True, "actlog")
            talderexGV.talderexErrorHandler(ex)
            Return False
        End Try

    End Function

#End Region

End Class
