' Runs one sync pass, upload or download as the form's syncType field selects, and reports
' progress through the form's log boxes and two progress bars. UploadDownloadData moves through
' fixed stages in order: mark the talderex status as SYNC, set pushStatus to Running and record
' the counter and run time, list the tables changed since this counter's last push, empty the
' track tables, scan for changes, back up, apply the changes, update the track tables, save the
' push defaults, and set pushStatus to Completed. A syncCancel check comes between most stages,
' and a failed helper returns at once, so no later stage runs. Shared class fields carry state
' between stages and into the helpers: logString, ra, syncType, syncCancelFlag, pb1 and pb2. Any
' exception goes to the Catch block, which sets pushStatus to InComplete. The Finally block then
' disposes the connection and re-enables the menu.
Imports MySql.Data.MySqlClient
Imports System.Data
Imports renriZa

Partial Public Class dbSyncTool
    Inherits Form

    ''' <summary>
    ''' The function has no declared return type, and every path returns Nothing. Callers learn the
    ''' outcome only from the log boxes and the pushStatus row, not from the return value.
    ''' dTableDefaultsOf must hold the sync default rows (fldgroup, fldid, fldtype, fldvalue),
    ''' because the lastCounterPush date is read from it and it is passed on to the pushDefaults
    ''' update.
    ''' </summary>
    Public Function UploadDownloadData(ByVal dTableDefaultsOf As DataTable)
        ' This is declared outside the Try so that the Finally block can dispose it. It stays
        ' Nothing if an exception happens before the connection is obtained, and the IsNot Nothing
        ' test in Finally allows for that.
        Dim mySqlconn As MySqlConnection = Nothing
        Try
            ' syncCancelFlag is a class field and keeps its value between runs. Clearing it here
            ' makes each run start uncancelled.
            syncCancelFlag = False

            Dim dbsName As String = talderexGV.talderexDatabaseName("def", True, "")

            Dim mySqlcmd As MySqlCommand
            Dim r As String
            Dim sQ As String = String.Empty
            ' The value is lowercased here and compared with "disable" or "enable" later. If it is
            ' neither, the second status update, the download import and the upload apply step all
            ' skip their helper calls, yet those stages still log Done.
            Dim tableSyncYN As String = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsActive", "talderexDbsDisconnectRemote", "", "", "").ToLower
            Dim dt_list As DataTable, lastSyncDate As String
            Dim dtTable As DataTable = Nothing
            Dim remTablDB As String, dbrow As DataRow
            Dim tempdate1 As DateTime
            Dim exeDate As String

            logString = "Sync Started.........."
            rtbWrite(logString, True, True, "actlog")
            rtbWrite(logString, True, True, "rtbLog")

            logString = "Set talderex Status - SYNC," & renriZaVariables.galreniaDictionary("counterNo")
            rtbWrite(logString, False, True, "actlog")

            ' This writes "SYNC,<counterNo>" into flddescription of the financial-year row for
            ' this company and database year. The target is the talderex database chosen by the
            ' False flag.
            ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("talderex", False, "") & "." & _
                                         talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", _
                                                             "TableFinancialYear", "", "") & " " & _
                                         "SET `flddescription`= " & "'SYNC," & renriZaVariables.galreniaDictionary("counterNo") & "' " & _
                                         "WHERE " & _
                                         "fldtype = " & "'" & renriZaVariables.galreniaDictionary("companyId") & "' AND " & _
                                         "fldid = " & "'" & renriZaVariables.galreniaDictionary("databaseYear") & "'", 0, False)

            ' When table sync is disabled, the same status is also written to the talderex
            ' database chosen by the True flag, so that both copies show this counter as syncing.
            If tableSyncYN.ToLower = "DISABLE".ToLower Then
                ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("talderex", True, "") & "." & _
                                              talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", _
                                                                  "TableFinancialYear", "", "") & " " & _
                                              "SET `flddescription`= " & "'SYNC," & renriZaVariables.galreniaDictionary("counterNo") & "' " & _
                                              "WHERE " & _
                                              "fldtype = " & "'" & renriZaVariables.galreniaDictionary("companyId") & "' AND " & _
                                              "fldid = " & "'" & renriZaVariables.galreniaDictionary("databaseYear") & "'", 0, True)
            End If

            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            If syncCancel() = True Then
                Return Nothing
            End If

            ' The menu stays disabled for the whole run. Finally turns it back on for every exit
            ' path, including cancels and exceptions.
            pnlMenu.Enabled = False
            pb2.Value = 0
            ' On a full pass the increments of pb2 below add up to exactly 16. Counting the += 1
            ' lines in order gives 1 after the connection setup, 3 after the counter writes, 4
            ' after the table list, 6 after truncation, 8 after the database list, 9 after
            ' scanning, 10 after the backup, 11 after applying, 12 after the track update, and 16
            ' by the final close.
            pb2.Maximum = 16
            pnlSyncSettings.Visible = False

            pb2.Value += 1

            ' This connection serves only the two defaults writes below and is closed right after
            ' them. It is reopened near the end of the run and disposed in Finally.
            mySqlconn = talderexGV.talderexDbsConnection(True)
            mySqlconn.Open()
            mySqlcmd = New MySqlCommand
            mySqlcmd.Connection = mySqlconn
            mySqlcmd.CommandType = CommandType.Text
            logString = "Set Push Status - Running"

            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")

            If syncCancel() = True Then
                Return Nothing
            End If

            ' If Running cannot be set, the run stops before any data is touched. The talderex
            ' status written above still reads SYNC.
            If updatePushStatusServerDefaults("pushStatus", "Running", Nothing) = False Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")
                Return Nothing
            End If

            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            ' Every cancel check returns inside the Try, so Finally still re-enables the menu and
            ' writes the log. From this point on, though, a cancel leaves pushStatus at Running
            ' and the talderex status at SYNC, because only the Catch block writes InComplete.
            If syncCancel() = True Then
                Return Nothing
            End If
            logString = "Set Counter and UpdateFlag"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")

            ' One timestamp is taken for the whole run. The same exeDate goes into the pushStatus
            ' Date row, the track table update and the pushDefaults update, so all three record
            ' the same moment. The yyyy-MM-dd HH:mm:ss form sorts in time order as text.
            tempdate1 = Now()
            exeDate = tempdate1.ToString("yyyy-MM-dd HH:mm:ss")

            sQ = "UPDATE `" & dbsName & "`" & "." & "`def_0002_sync_defaults` SET `fldvalue` = @fldvalue WHERE fldgroup = 'pushStatus' AND fldid = 'Date'"
            mySqlcmd.CommandText = sQ
            ' The one command object is reused for both updates. Clearing the parameters first
            ' means each statement carries only its own @fldvalue.
            mySqlcmd.Parameters.Clear()
            mySqlcmd.Parameters.AddWithValue("@fldvalue", exeDate)
            ra = mySqlcmd.ExecuteNonQuery

            pb2.Value += 1
            sQ = "UPDATE `" & dbsName & "`" & "." & "`def_0002_sync_defaults` SET `fldvalue` = @fldvalue WHERE fldgroup = 'pushStatus' AND fldid = 'Counter'"
            mySqlcmd.CommandText = sQ
            mySqlcmd.Parameters.Clear()
            mySqlcmd.Parameters.AddWithValue("@fldvalue", renriZaVariables.galreniaDictionary("counterNo"))
            ra = mySqlcmd.ExecuteNonQuery
            pb2.Value += 1
            mySqlconn.Close()
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")

            If syncCancel() = True Then
                Return Nothing
            End If
            logString = "Create Track Tables"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")

            ' get last push date of bur local computer
            lastSyncDate = dTableDefaultsOf.Select("fldgroup = 'lastCounterPush' AND fldid = " & "'" & renriZaVariables.galreniaDictionary("counterNo") & _
                                           "' AND fldtype = 'Date'").FirstOrDefault()("fldvalue").ToString.ToLower

            ' lastSyncDate comes from the row in dTableDefaultsOf where fldgroup is
            ' lastCounterPush, fldid is this counter and fldtype is Date. If no row matches,
            ' FirstOrDefault yields Nothing and indexing it throws, which sends control to Catch.
            ' The date limits the list to tables whose updated_at is later than it. Upload reads
            ' the list from the def database of the False variant, and download reads it from
            ' dbsName.
            Select Case syncType.ToLower
                Case "UPLOAD".ToLower
                    r = talderexGV.talderexDatabaseName("def", False, "")
                    sQ = "SELECT flddbname, fldtblname from `" & r & "`" & ".`def_0001_sync_tables` WHERE updated_at > '" & lastSyncDate & "'"

                    dtTable = talderexDbsTool.GetListTable(sQ, 1, False)

                Case "DOWNLOAD".ToLower
                    r = talderexGV.talderexDatabaseName("def", True, "")

                    sQ = "select flddbname, fldtblname  from `" & dbsName & "`" & ".`def_0001_sync_tables` WHERE updated_at > '" & lastSyncDate & "'"

                    dtTable = talderexDbsTool.GetListTable(sQ, 1, True)

            End Select

            pb2.Value += 1

            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")

            If syncCancel() = True Then
                Return Nothing
            End If

            ' dtTable is still Nothing here either when GetListTable returned Nothing or when
            ' syncType matched neither case above.
            If dtTable Is Nothing Then
                ' With nothing to sync, the run skips truncation, scanning, backup and apply. It
                ' still records the push defaults and sets Completed, so the next run measures
                ' from exeDate.
                logString = "No Records to Sync.........."
                rtbWrite(logString, True, True, "rtbLog")
                rtbWrite(logString, True, True, "actlog")
                pb2.Value = pb2.Maximum
                logString = "Update Push Defaults"
                rtbWrite(logString, False, True, "actlog")
                If updatePushStatusServerDefaults("pushDefaults", exeDate, dTableDefaultsOf) = False Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")
                    Return Nothing
                End If
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
                logString = "Update Push Status - Completed"
                rtbWrite(logString, False, True, "actlog")
                If updatePushStatusServerDefaults("pushStatus", "Completed", Nothing) = False Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")
                    Return Nothing
                End If
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
                openSyncFlag(tableSyncYN)
                Return Nothing
            End If

            ' An empty result finishes exactly like the Nothing case above. The two branches are
            ' kept identical.
            If dtTable.Rows.Count = 0 Then
                logString = "No Records to Sync.........."
                rtbWrite(logString, True, True, "rtbLog")
                rtbWrite(logString, True, True, "actlog")
                pb2.Value = pb2.Maximum
                logString = "Update Push Defaults"
                rtbWrite(logString, False, True, "actlog")
                If updatePushStatusServerDefaults("pushDefaults", exeDate, dTableDefaultsOf) = False Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")
                    Return Nothing
                End If
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
                logString = "Update Push Status - Completed"
                rtbWrite(logString, False, True, "actlog")
                If updatePushStatusServerDefaults("pushStatus", "Completed", Nothing) = False Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")
                    Return Nothing
                End If
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
                openSyncFlag(tableSyncYN)
                Return Nothing
            End If

            If syncCancel() = True Then
                Return Nothing
            End If
            Dim dv As DataView = dtTable.DefaultView
            ' ToTable(True, ...) keeps only distinct table and database pairs, so a table listed
            ' more than once is truncated only once. The later stages still receive the full
            ' dtTable.
            dt_list = dv.ToTable(True, "fldtblname", "flddbname")
            remTablDB = String.Empty
            ' Upload empties the tables in the local database and download empties them in the
            ' remote one. The table names come from fldtblname.
            Select Case syncType.ToLower
                Case "UPLOAD".ToLower
                    remTablDB = talderexGV.talderexDatabaseName("local", False, "")
                Case "DOWNLOAD".ToLower
                    remTablDB = talderexGV.talderexDatabaseName("remote", False, "")
            End Select
            pb2.Value += 1
            logString = "Initializing Track Tables"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            pb1.Value = 0
            ' pb1 counts the tables in dt_list. It is forced to its maximum at the end of the run
            ' whatever its value is then.
            pb1.Maximum = dt_list.Rows.Count

            For Each dbrow In dt_list.Rows
                ' This logs the second underscore-separated part of the table name, so
                ' def_0002_sync_defaults would log 0002. A name with no underscore makes index 1
                ' out of range, and the exception goes to Catch.
                logString = dbrow("fldtblname").ToString.Split("_")(1) & ", "
                rtbWrite(logString, False, False, "actlog")
                ' Each listed table is emptied entirely before the scan stage runs.
                sQ = "truncate table `" & remTablDB & "`" & "." & "`" & dbrow("fldtblname") & "`"
                ra = talderexDbsTool.talderexExecuteSQL(sQ, 0, False)
                pb1.Value += 1
            Next
            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")

            If syncCancel() = True Then
                Return Nothing
            End If

            logString = "Initializing Database log"
            rtbWrite(logString, False, True, "rtbLog")
            rtbWrite(logString, False, True, "actlog")

            ' for older version
            Dim dbs() As String = {}

            ' dbs starts empty with UBound -1. Each ReDim Preserve grows it by one while keeping
            ' the earlier entries, so this first step creates index 0 for the def database.
            ReDim Preserve dbs(UBound(dbs) + 1)
            dbs(UBound(dbs)) = talderexGV.talderexDatabaseName("def", False, "")
            logString = "def-"
            rtbWrite(logString, False, False, "actlog")
            ' The database list depends on versionName. Every version gets def. The codes listed
            ' here also get acc and mst, and the next Select adds prd and trd for all of them
            ' except ST, TL and TS. For example, TX gives def, acc, mst, prd, trd and txt, which
            ' is six entries, while ST gives def, acc and mst. An unlisted code gives def alone.
            Select Case renriZaVariables.galreniaDictionary("versionName")
                Case "MF", "OP", "PT", "RT", "SR", "ST", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                    ReDim Preserve dbs(UBound(dbs) + 1)
                    dbs(UBound(dbs)) = talderexGV.talderexDatabaseName("acc", False, "")
                    logString = "acc-"
                    rtbWrite(logString, False, False, "actlog")
                    ReDim Preserve dbs(UBound(dbs) + 1)
                    dbs(UBound(dbs)) = talderexGV.talderexDatabaseName("mst", False, "")
                    logString = "mst-"
                    rtbWrite(logString, False, False, "actlog")
            End Select

            Select Case renriZaVariables.galreniaDictionary("versionName")
                Case "MF", "OP", "PT", "RT", "SR", "TR", "TT", "TX", "ZB", "XX"
                    ReDim Preserve dbs(UBound(dbs) + 1)
                    dbs(UBound(dbs)) = talderexGV.talderexDatabaseName("prd", False, "")
                    logString = "prd-"
                    rtbWrite(logString, False, False, "actlog")
                    ReDim Preserve dbs(UBound(dbs) + 1)
                    dbs(UBound(dbs)) = talderexGV.talderexDatabaseName("trd", False, "")
                    logString = "trd-"
                    rtbWrite(logString, False, False, "actlog")
            End Select

            ' The extra databases are txt for TX, tpt for TT, and both for XX. These are added
            ' last, after prd and trd.
            Select Case renriZaVariables.galreniaDictionary("versionName")
                Case "TX"
                    ReDim Preserve dbs(UBound(dbs) + 1)
                    dbs(UBound(dbs)) = talderexGV.talderexDatabaseName("txt", False, "")
                    logString = "txt-"
                    rtbWrite(logString, False, False, "actlog")

                Case "TT"
                    ReDim Preserve dbs(UBound(dbs) + 1)
                    dbs(UBound(dbs)) = talderexGV.talderexDatabaseName("tpt", False, "")
                    logString = "tpt-"
                    rtbWrite(logString, False, False, "actlog")

                Case "XX"
                    ReDim Preserve dbs(UBound(dbs) + 1)
                    dbs(UBound(dbs)) = talderexGV.talderexDatabaseName("txt", False, "")
                    logString = "txt-"
                    rtbWrite(logString, False, False, "actlog")
                    ReDim Preserve dbs(UBound(dbs) + 1)
                    dbs(UBound(dbs)) = talderexGV.talderexDatabaseName("tpt", False, "")
                    logString = "tpt-"

                    rtbWrite(logString, False, False, "actlog")
            End Select
            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            pb2.Value += 1
            If syncCancel() = True Then
                Return Nothing
            End If

            Select Case syncType.ToLower
                Case "UPLOAD".ToLower
                    logString = "Scanning Local Changes"
                    rtbWrite(logString, False, True, "actlog")
                    rtbWrite(logString, False, True, "rtbLog")
                    ' Only the upload scan takes the dbs list. CDate parses the lowercased
                    ' lastSyncDate text using the current culture, so text it cannot read throws
                    ' and goes to Catch.
                    If CreateLocalTables(dbs, CDate(lastSyncDate), dtTable) = False Then
                        logString = " --> Failed"
                        rtbWrite(logString, True, False, "actlog")
                        rtbWrite(logString, True, False, "rtbLog")

                        Return Nothing
                    End If

                Case "DOWNLOAD".ToLower
                    logString = "Scanning Remote Changes"
                    rtbWrite(logString, False, True, "actlog")
                    rtbWrite(logString, False, True, "rtbLog")

                    ' The download importer is chosen by tableSyncYN: local_importRecords when it
                    ' is disable, dump_importRecords when it is enable.
                    If tableSyncYN.ToLower = "DISABLE".ToLower Then
                        If local_importRecords(lastSyncDate, dtTable) = False Then
                            logString = " --> Failed"
                            rtbWrite(logString, True, False, "actlog")
                            rtbWrite(logString, True, False, "rtbLog")

                            Return Nothing
                        End If
                    End If
                    If tableSyncYN.ToLower = "ENABLE".ToLower Then
                        If dump_importRecords(lastSyncDate, dtTable) = False Then
                            logString = " --> Failed"
                            rtbWrite(logString, True, False, "actlog")
                            rtbWrite(logString, True, False, "rtbLog")

                            Return Nothing
                        End If
                    End If


            End Select

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")

            If syncCancel() = True Then
                Return Nothing
            End If
            logString = "BackUp Sync Database"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            ' The backup runs after scanning and before any change is applied, in both directions.
            ' It receives the direction and the changed-table list.
            If backupSyncDbsNew(syncType, dtTable) = False Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")

                Return Nothing
            End If
            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then
                Return Nothing
            End If
            Select Case syncType.ToLower
                Case "UPLOAD".ToLower

                    logString = "Update Changes ( I, U, D )(Remote)"
                    rtbWrite(logString, False, True, "actlog")
                    rtbWrite(logString, False, True, "rtbLog")
                    ' The upload apply step uses the same tableSyncYN choice as the download
                    ' import: upload_localRecords for disable and upload_dumpRecords for enable.
                    If tableSyncYN.ToLower = "DISABLE".ToLower Then
                        If upload_localRecords(lastSyncDate, dtTable) = False Then
                            logString = " --> Failed"
                            rtbWrite(logString, True, False, "actlog")
                            rtbWrite(logString, True, False, "rtbLog")
                            Return Nothing
                        End If
                    End If
                    If tableSyncYN.ToLower = "ENABLE".ToLower Then
                        If upload_dumpRecords(lastSyncDate, dtTable) = False Then
                            logString = " --> Failed"
                            rtbWrite(logString, True, False, "actlog")
                            rtbWrite(logString, True, False, "rtbLog")
                            Return Nothing
                        End If
                    End If

                Case "DOWNLOAD".ToLower

                    ' Download does not consult tableSyncYN. It always applies inserts and updates
                    ' first and then deletions, and both stages use the same lastSyncDate.
                    logString = "Update Changes ( I, U, D )(Local)"
                    rtbWrite(logString, False, True, "actlog")
                    rtbWrite(logString, False, True, "rtbLog")

                    logString = "Update Changes ( I, U )(Local)"
                    rtbWrite(logString, False, True, "actlog")


                    If downloadRecords(lastSyncDate, dtTable) = False Then
                        logString = " --> Failed"
                        rtbWrite(logString, True, False, "actlog")
                        rtbWrite(logString, True, False, "rtbLog")
                        Return Nothing
                    End If
                    logString = " --> Done"
                    rtbWrite(logString, True, False, "actlog")
                    logString = "Update Changes ( D )(Local)"
                    rtbWrite(logString, False, True, "actlog")
                    ' Deletions run only after downloadRecords has succeeded. The False argument
                    ' is passed as it stands.
                    If syncDeletedRecords(lastSyncDate, False) = False Then
                        logString = " --> Failed"
                        rtbWrite(logString, True, False, "actlog")
                        rtbWrite(logString, True, False, "rtbLog")
                        Return Nothing
                    End If
                    logString = " --> Done"
                    rtbWrite(logString, True, False, "actlog")

            End Select

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")


            If syncCancel() = True Then
                Return Nothing
            End If

            logString = "Update Track Tables"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            ' The track tables are stamped with the same exeDate that was recorded in the
            ' pushStatus Date row.
            If updateServerSyncTrackTable(exeDate, dtTable) = False Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")
                Return Nothing
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")

            ' This reopens the connection that was closed after the counter writes. It is closed
            ' and disposed again below.
            mySqlconn.Open()
            logString = "Update Push Defaults"
            rtbWrite(logString, False, True, "actlog")
            pb2.Value += 1
            ' The push defaults are written before Completed. If this step fails, the run returns
            ' with pushStatus still Running, because that return does not pass through Catch.
            If updatePushStatusServerDefaults("pushDefaults", exeDate, dTableDefaultsOf) = False Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                Return Nothing
            End If
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            pb2.Value += 1
            logString = "Update Push Status - Completed"
            rtbWrite(logString, False, True, "actlog")
            If updatePushStatusServerDefaults("pushStatus", "Completed", Nothing) = False Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                Return Nothing
            End If
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            rtbLog.Refresh()
            pb2.Value += 1

            mySqlcmd = Nothing
            mySqlconn.Close()
            mySqlconn.Dispose()
            pb2.Value += 1
            ' Both bars are forced full here, so the final display does not depend on the exact
            ' count of increments.
            pb1.Value = pb1.Maximum
            pb2.Value = pb2.Maximum

            ' Both years back to OPEN, as the other completion paths of this run do.
            openSyncFlag(tableSyncYN)

            logString = "Sync Completed.........."
            rtbWrite(logString, True, True, "actlog")
            rtbWrite(logString, True, True, "rtbLog")
            ' logWrite is also called in Finally, which runs after this Return as well.
            logWrite(actlog, "rtbName")

            pnlMenu.Enabled = True
            Return Nothing
        Catch ex As Exception
            ' Every exception raised in the Try lands here, including those from the helper stages
            ' and the missing lastCounterPush row. The run then records InComplete instead of
            ' Completed.
            renriZaVariables.talderexErrorHandler(ex)

            rtbWrite(" --> Failed", True, True, "rtbLog")
            rtbWrite(ex.Message, True, True, "actlog")

            logString = "Update Push Status - InComplete"
            rtbWrite(logString, False, True, "actlog")
            ' Only this path writes InComplete. The talderex status is left as SYNC, and
            ' openSyncFlag is not called here.
            If updatePushStatusServerDefaults("pushStatus", "InComplete", Nothing) = False Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
            Else
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
            End If
            Return Nothing
        Finally
            ' Finally runs after every Return in the Try and after the Catch. It disposes the
            ' connection whether or not it is still open, writes the log, restores the cancel
            ' button text and re-enables the menu.
            If mySqlconn IsNot Nothing Then mySqlconn.Dispose()
            logWrite(actlog, "rtbName")
            btnCancel.Text = "Cancel Sync"
            pnlMenu.Enabled = True
        End Try

    End Function
End Class
