' Runs one full synchronisation pass between local and remote MySQL databases from a WinForms
' form, steered by a DataTable of sync defaults and by the shared dictionary galreniaDictionary.
' The pass first marks the company's financial-year row and the local pushStatus rows, then builds
' the set of changed tables from the remote and local def_0001_sync_tables registries since the
' last transaction date. If nothing changed, it only writes push defaults and a Completed status.
' Otherwise it empties the working tables and builds the list of databases to log. It then calls
' the scan, import, merge, backup, delete and export helpers in a fixed order, and any helper can
' end the run by returning False. Progress goes to pb1/pb2 and to the "actlog" and "rtbLog"
' targets, an exception sets pushStatus to "InComplete", and the Finally block restores the UI on
' every exit.
Imports MySql.Data.MySqlClient
Imports renriZa.renriZaVariables

Imports renriZa


Partial Public Class dbSyncTool
    Inherits Form

    ''' <summary>
    ''' dTableDefaultsOf supplies the syncdate and lastCounterPush rows that choose the start date,
    ''' and it is handed to updatePushStatusServerDefaults whenever push defaults are written.
    ''' Completion is reported through the logs and the pushStatus value, not through a value
    ''' returned to the caller.
    ''' </summary>
    Function syncData(ByVal dTableDefaultsOf As DataTable)

        ' Declared outside the Try so that the Finally block can dispose it whichever step fails;
        ' it stays Nothing if the run stops before the connection is created.
        Dim mySqlConn As MySqlConnection = Nothing

        Try
            ' Cleared before any of the syncCancel() checkpoints below are reached.
            syncCancelFlag = False


            ' lcldevice resolves the "def" name with the True flag. It is the schema for the local
            ' def_0002_sync_defaults updates and for the local def_0001_sync_tables read, while
            ' rdatabase below resolves the same key without the flag.
            Dim lcldevice As String = talderexGV.talderexDatabaseName("def", True)

            Dim rsql As String
            Dim txtInsertRec As String = String.Empty
            ' Both dates are kept as strings because they are spliced into SQL text or passed as a
            ' parameter in the "yyyy-MM-dd HH:mm:ss" form.
            Dim dteThisSyncDate As String 'latest timestamp
            Dim dteLastTransactionDate As String 'For getting records incremental

            Dim dteThisSyncDates As Date 'most recent sync

            Dim syncTracktables As DataTable
            Dim dTableLastest As DataTable
            Dim dTablePrevious As DataTable
            Dim dTableLocal As DataTable
            Dim srow As DataRow

            Dim syncAction As String

            Dim mySqlCmd As MySqlCommand



            ' The lowercased value is compared with "disable" and "enable" later on. It decides
            ' whether the financial-year mark is written a second time and whether the local_* or
            ' the dump_* import and export helpers run. Any other value runs neither branch, but
            ' the remaining steps still run.
            syncAction = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexDbsActive", "talderexDbsDisconnectRemote", "", "", "").ToLower
            logString = "Sync Started.........."
            ' Each step follows one pattern: its label is written with the flags (False, True),
            ' and its " --> Done" or " --> Failed" suffix with (True, False). Keep the two calls
            ' paired when adding a step.
            rtbWrite(logString, True, True, "actlog")
            rtbWrite(logString, True, True, "rtbLog")

            'dTableDefaultsOf must enable first before going to run the procedure out of the module
            logString = "Set talderex Status - SYNC," & galreniaDictionary("counterNo")
            ' The statement that follows marks the financial-year row for this company and
            ' database year with "SYNC," plus the counter number.
            rtbWrite(logString, False, True, "actlog")
            '============================:: NOTE :: ===============================
            'Update flag to 'SYNC,<<Company Id>>' start sync indicate
            '=======================================================================
            ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("talderex") & "." & talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0011", "", "TableFinancialYear", "", "") & " " &
                             "SET `flddescription`= '" & "SYNC," & galreniaDictionary("counterNo") & "' WHERE " &
                             "fldtype = '" & galreniaDictionary("companyId") & "' AND " &
                             "fldid = '" & galreniaDictionary("databaseYear") & "'")

            ' On "disable", the same mark is written again through the True form of the database
            ' name and the extra arguments 0 and True, so that both sides carry it.
            If syncAction.ToLower = "DISABLE".ToLower Then
                ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("talderex", True) & "." & talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0011", "", "TableFinancialYear", "", "") & " " &
                            "SET `flddescription`= '" & "SYNC," & galreniaDictionary("counterNo") & "' WHERE " &
                            "fldtype = '" & galreniaDictionary("companyId") & "' AND " &
                             "fldid = '" & galreniaDictionary("databaseYear") & "'", 0, True)
            End If

            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            ' This first checkpoint returns before the menu is locked; the Finally block
            ' re-enables the menu anyway.
            If syncCancel() = True Then Exit Function

            pnlMenu.Enabled = False
            pb2.Value = 0
            ' 24 is exactly the number of pb2.Value += 1 steps on the full path. Adding a step
            ' with another increment needs a larger Maximum, because a ProgressBar value above
            ' Maximum throws ArgumentOutOfRangeException, and that exception would end the run in
            ' the Catch block.
            pb2.Maximum = 24

            pnlSyncSettings.Visible = False
            pb2.Value += 1


            'Open Connection
            mySqlConn = talderexGV.talderexDbsConnection(True)
            ' The connection is opened only for the two parameterised pushStatus updates and is
            ' closed again before the registry reads.
            mySqlConn.Open()
            mySqlCmd = New MySqlCommand
            mySqlCmd.Connection = mySqlConn
            mySqlCmd.CommandType = Data.CommandType.Text

            'Update pushStatus into server ( Running )
            '==========================================
            logString = "Set Push Status - Running"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            '=========================================================
            'note: update push status connection with consideration
            '         for disable remote computer
            '=========================================================
            If syncCancel() = True Then Exit Function

            ' pushStatus is set to Running before anything local is written. On failure, Exit
            ' Function still runs Finally, but it skips the Catch block, so the status is not set
            ' to InComplete.
            If Not updatePushStatusServerDefaults("pushStatus", "Running") Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")


                Exit Function
            End If
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function

            'First update CounterId and dteCurrent into Remote (Server) pushStatus
            '===========================================================================================
            logString = "Set Counter and UpdateFlag"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")

            ' The timestamp is taken once from local time. The same string goes to pushStatus
            ' Date, to pushDefaults and to updateServerSyncTrackTable, so all three record one
            ' instant. For example, 2:05:09 PM is written as 14:05:09 because HH is the 24-hour
            ' field.
            dteThisSyncDates = Now()
            dteThisSyncDate = dteThisSyncDates.ToString("yyyy-MM-dd HH:mm:ss")

            'set timestamp
            rsql = "UPDATE `" & lcldevice & "`.`def_0002_sync_defaults` SET `fldvalue` = @fldvalue WHERE fldgroup = 'pushStatus' AND fldid = 'Date'"
            txtInsertRec = rsql
            mySqlCmd.CommandText = txtInsertRec
            mySqlCmd.Parameters.Clear()
            ' Parameters are cleared before each update because mySqlCmd is reused for both
            ' statements.
            mySqlCmd.Parameters.AddWithValue("@fldvalue", dteThisSyncDate)
            ra = mySqlCmd.ExecuteNonQuery()


            pb2.Value += 1

            'sync_flag
            rsql = "UPDATE `" & lcldevice & "`.`def_0002_sync_defaults` SET `fldvalue` = @fldvalue WHERE fldgroup = 'pushStatus' AND fldid = 'Counter'"
            txtInsertRec = rsql
            mySqlCmd.CommandText = txtInsertRec
            mySqlCmd.Parameters.Clear()
            ' The two-operand If returns String.Empty when the dictionary value is Nothing, so the
            ' Counter row is never set to a null parameter.
            mySqlCmd.Parameters.AddWithValue("@fldvalue", If(galreniaDictionary("counterNo"), String.Empty))
            ra = mySqlCmd.ExecuteNonQuery()


            pb2.Value += 1

            'Close connection
            mySqlConn.Close()
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function

            '=======================================
            '1. CREATE LOCAL TRACK TABLE (BEGIN )
            '=======================================
            logString = "Create Track Tables"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")

            ' rdatabase goes with GetListTable(rsql, 1), and lcldevice below goes with the True
            ' form GetListTable(rsql, 1, True); keep each pair together.
            Dim rdatabase As String = talderexGV.talderexDatabaseName("def")

            Dim sqlName As String

            'Create sync_table from local db
            '================================
            dTableLastest = Nothing

            'get record date from local db (only for sqlLite)
            '------------------------------------------------
            sqlName = dTableDefaultsOf.Select("fldgroup = 'syncdate' AND fldtype = 'counterFlag' AND fldid = '" & galreniaDictionary("counterNo") & "'").FirstOrDefault.Item("flddescription").ToString.ToUpper
            ' "ENABLE" takes the start date from the syncdate/startdate row, and "DISABLE" takes
            ' this counter's lastCounterPush Date row. Any other value leaves the date as an empty
            ' string. The same missing-row rule applies to both lookups.
            dteLastTransactionDate = String.Empty
            Select Case sqlName.ToUpper
                Case "ENABLE"
                    dteLastTransactionDate = dTableDefaultsOf.Select("fldgroup = 'syncdate' AND fldid = 'startdate'").FirstOrDefault.Item("fldvalue").ToString.ToLower
                Case "DISABLE"
                    dteLastTransactionDate = dTableDefaultsOf.Select("fldgroup = 'lastCounterPush' AND fldid = '" & galreniaDictionary("counterNo") & "' AND fldtype = 'Date'").FirstOrDefault.Item("fldvalue").ToString.ToLower
            End Select


            'sync_transaction from online db (query records from online)
            '----------------------------------------------
            rsql = "SELECT flddbname,fldtblname from `" & rdatabase & "`.`def_0001_sync_tables` WHERE updated_at > '" & dteLastTransactionDate & "'"

            ' dTablePrevious holds only the remote registry rows. It is passed on to
            ' CreateLocalTables, to the previous-data import, to the export and to
            ' updateServerSyncTrackTable. Copy gives dTableLastest its own table, so merging the
            ' local rows into it leaves dTablePrevious unchanged.
            dTablePrevious = talderexDbsTool.GetListTable(rsql, 1)
            If dTablePrevious.Rows.Count > 0 Then
                dTableLastest = dTablePrevious.Copy
            End If
            pb2.Value += 1

            'merge local changes
            '------------------------
            rsql = "select flddbname,fldtblname  from `" & lcldevice & "`.`def_0001_sync_tables` WHERE updated_at > '" & dteLastTransactionDate & "'"
            ' dTableLocal lists the local tables changed since the same date, and it feeds the
            ' import, syncPreviousData and updateLocalRecords steps.
            dTableLocal = talderexDbsTool.GetListTable(rsql, 1, True)

            If dTableLocal.Rows.Count > 0 Then
                If dTableLastest Is Nothing Then
                    ' When there were no remote rows, dTableLastest and dTableLocal become the
                    ' same object, so a change later made to one is seen through the other.
                    dTableLastest = dTableLocal
                Else
                    ' Merge without a primary key appends the local rows, so a table changed on
                    ' both sides appears twice. The distinct step below collapses such pairs.
                    dTableLastest.Merge(dTableLocal)
                End If
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")

            If syncCancel() = True Then Exit Function

            '----------------------------------
            'Terminating Sync Process 
            'If there is no change from previous
            '-------------------------------------------
            If dTableLastest Is Nothing Then
                ' Nothing here means neither registry returned a changed table. The run then
                ' writes push defaults with this run's timestamp, sets status Completed and calls
                ' openSyncFlag, without touching any data table.
                logString = "No Records to Sync.........."
                rtbWrite(logString, True, True, "rtbLog")
                rtbWrite(logString, True, True, "actlog")
                pb2.Value = pb2.Maximum

                logString = "Update Push Defaults"
                rtbWrite(logString, False, True, "actlog")
                ' A failure on this path returns with pushStatus still set to Running.
                If Not updatePushStatusServerDefaults("pushDefaults", dteThisSyncDate, dTableDefaultsOf) Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")

                    Exit Function
                End If
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")


                logString = "Update Push Status - Completed"
                rtbWrite(logString, False, True, "actlog")
                If Not updatePushStatusServerDefaults("pushStatus", "Completed") Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")

                    Exit Function
                End If
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")

                ' openSyncFlag receives syncAction after the Completed status, in the same order
                ' as at the end of the full path.
                openSyncFlag(syncAction)
                Exit Function
            End If

            If dTableLastest.Rows.Count = 0 Then
                ' A table that exists but has no rows is treated exactly like the Nothing case
                ' above.
                logString = "No Records to Sync.........."
                rtbWrite(logString, True, True, "rtbLog")
                rtbWrite(logString, True, True, "actlog")
                pb2.Value = pb2.Maximum

                logString = "Update Push Defaults"
                rtbWrite(logString, False, True, "actlog")
                If Not updatePushStatusServerDefaults("pushDefaults", dteThisSyncDate, dTableDefaultsOf) Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")

                    Exit Function
                End If
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")

                logString = "Update Push Status - Completed"
                rtbWrite(logString, False, True, "actlog")
                If Not updatePushStatusServerDefaults("pushStatus", "Completed") Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")

                    Exit Function
                End If
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")

                openSyncFlag(syncAction)
                Exit Function
            End If

            If syncCancel() = True Then Exit Function

            'create database sync table
            '-------------------------------------
            syncTracktables = dTableLastest.DefaultView.ToTable(True, "fldtblname", "flddbname")



            ' Each track table is emptied in all four of these schemas: local, local sync, remote
            ' and remote sync.
            Dim ldb As String = talderexGV.talderexDatabaseName("local")
            Dim lsyncdb As String = talderexGV.talderexDatabaseName("lsync")
            Dim rdb As String = talderexGV.talderexDatabaseName("remote")
            Dim rsyncdb As String = talderexGV.talderexDatabaseName("rsync")

            pb2.Value += 1

            '--------------------------------------------------------
            'Initializing all sync process table
            'step_1: based on records from local db and setup sync
            'step_2: then delete all records from remote
            '---------------------------------------------------------

            logString = "Initializing Track Tables"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")

            pb1.Value = 0
            ' pb1 counts tables: with 3 distinct tables its Maximum is 3, and it reaches 3 after
            ' the loop.
            pb1.Maximum = syncTracktables.Rows.Count

            For Each srow In syncTracktables.Rows
                If syncCancel() = True Then Exit Function

                ' The label is the second underscore-separated part of the table name, so
                ' "x_sales_2" logs as "sales". A name without "_" makes index 1 throw, which ends
                ' the run in the Catch block.
                logString = srow.Item("fldtblname").ToString.Split("_"c)(1) & ", "
                rtbWrite(logString, False, False, "actlog")

                'delete all data from sync_table
                '----------------------------------------------
                rsql = "truncate table `" & ldb & "`.`" & srow.Item("fldtblname") & "`"
                ' All four copies of every listed table are emptied before any scan, import or
                ' merge step runs. The value returned in ra is not checked.
                ra = talderexDbsTool.talderexExecuteSQL(rsql, 0)

                'delete all data from local and remote sync_table
                '------------------------------------------------
                rsql = "truncate table `" & lsyncdb & "`.`" & srow.Item("fldtblname") & "`"
                ra = talderexDbsTool.talderexExecuteSQL(rsql, 0)

                'delete all data from remote and remote sync_table
                '-------------------------------------------------
                rsql = "truncate table `" & rdb & "`.`" & srow.Item("fldtblname") & "`"
                ra = talderexDbsTool.talderexExecuteSQL(rsql, 0)

                'delete all data from remote and remote sync_table
                '-------------------------------------------------
                rsql = "truncate table `" & rsyncdb & "`.`" & srow.Item("fldtblname") & "`"
                ra = talderexDbsTool.talderexExecuteSQL(rsql, 0)

                pb1.Value += 1
            Next

            pb2.Value += 1

            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function

            'Check and Create previous database
            'if not avaiable, create the temporary database
            '----------------------------------------------
            logString = "Initializing Database log"
            rtbWrite(logString, False, True, "rtbLog")
            rtbWrite(logString, False, True, "actlog")

            Dim dbLog() As String
            ' ReDim to -1 creates an empty array whose UBound is -1, so the first ReDim Preserve
            ' makes room at index 0.
            ReDim dbLog(-1)

            ReDim Preserve dbLog(UBound(dbLog) + 1)
            ' "def" is always the first entry. The three Select blocks then append in a fixed
            ' order, so the order of dbLog follows the order of these blocks.
            dbLog(UBound(dbLog)) = talderexGV.talderexDatabaseName("def")
            logString = "def-"
            rtbWrite(logString, False, False, "actlog")

            ' For example, "TX" gives def, acc, mst, prd, trd and txt (6 entries); "ST" stops at
            ' def, acc and mst (3 entries); "XX" adds both txt and tpt (7 entries). An unlisted
            ' version keeps only def.
            Select Case galreniaDictionary("versionName")
                Case "MF", "OP", "PT", "RT", "SR", "ST", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                    ReDim Preserve dbLog(UBound(dbLog) + 1)
                    dbLog(UBound(dbLog)) = talderexGV.talderexDatabaseName("acc")
                    logString = "acc-"
                    rtbWrite(logString, False, False, "actlog")

                    ReDim Preserve dbLog(UBound(dbLog) + 1)
                    dbLog(UBound(dbLog)) = talderexGV.talderexDatabaseName("mst")
                    logString = "mst-"
                    rtbWrite(logString, False, False, "actlog")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "MF", "OP", "PT", "RT", "SR", "TR", "TT", "TX", "ZB", "XX"
                    ReDim Preserve dbLog(UBound(dbLog) + 1)
                    dbLog(UBound(dbLog)) = talderexGV.talderexDatabaseName("prd")
                    logString = "prd-"
                    rtbWrite(logString, False, False, "actlog")

                    ReDim Preserve dbLog(UBound(dbLog) + 1)
                    dbLog(UBound(dbLog)) = talderexGV.talderexDatabaseName("trd")
                    logString = "trd-"
                    rtbWrite(logString, False, False, "actlog")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "TX"
                    ReDim Preserve dbLog(UBound(dbLog) + 1)
                    dbLog(UBound(dbLog)) = talderexGV.talderexDatabaseName("txt")
                    logString = "txt-"
                    rtbWrite(logString, False, False, "actlog")

                Case "TT"
                    ReDim Preserve dbLog(UBound(dbLog) + 1)
                    dbLog(UBound(dbLog)) = talderexGV.talderexDatabaseName("tpt")
                    logString = "tpt-"
                    rtbWrite(logString, False, False, "actlog")

                Case "XX"
                    ReDim Preserve dbLog(UBound(dbLog) + 1)
                    dbLog(UBound(dbLog)) = talderexGV.talderexDatabaseName("txt")
                    logString = "txt-"
                    rtbWrite(logString, False, False, "actlog")

                    ReDim Preserve dbLog(UBound(dbLog) + 1)
                    dbLog(UBound(dbLog)) = talderexGV.talderexDatabaseName("tpt")
                    logString = "tpt-"
                    rtbWrite(logString, False, False, "actlog")
            End Select

            ' Two increments in a row both count toward the 24 steps.
            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")

            pb2.Value += 1
            If syncCancel() = True Then Exit Function


            '----------------------------------------------------
            'STEP_1: 
            'SCAN LOCAL TABLE (PER RECORD CHANGES): with insert record type and transaction type
            'SCAN REMOTE TABLE (PER RECORD CHANGES): with insert and update record type but no transaction 
            '-----------------------------------------------------
            'Track local database per record changes
            logString = "Scanning Local Changes"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            ' CreateLocalTables receives the database list, the start date, and the remote-only
            ' registry rows in dTablePrevious, not the merged list.
            If Not CreateLocalTables(dbLog, dteLastTransactionDate, dTablePrevious) Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")

                Exit Function
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function

            'Track remote database per record changes with insert and update record type
            logString = "Scanning Remote Changes"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            ' "disable" uses local_importRecords and "enable" uses dump_importRecords. Both
            ' receive the local registry rows.
            If syncAction.ToLower = "DISABLE".ToLower Then
                If Not local_importRecords(dteLastTransactionDate, dTableLocal) Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")
                    rtbWrite(logString, True, False, "rtbLog")

                    Exit Function
                End If
            End If
            If syncAction.ToLower = "ENABLE".ToLower Then
                If Not dump_importRecords(dteLastTransactionDate, dTableLocal) Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")
                    rtbWrite(logString, True, False, "rtbLog")

                    Exit Function
                End If
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function

            '----------------------------------------------------
            'STEP_2: 
            'Scanning previous log changes
            '-----------------------------------------------------
            logString = "Scanning Previous Log (Local)"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")

            ' The local previous-log scan runs before the remote one, and both run before
            ' MergeRecords.
            If Not syncPreviousData(dTableLocal, True) Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")

                Exit Function
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function

            '----------------------------------------------------
            'STEP_3: 
            'Scanning previous log changes with insert
            'delete records where replaced with insert changes
            '-----------------------------------------------------
            logString = "Scanning Previous Log (Remote)"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            ' The remote previous-log step uses the same disable/enable split, but works on
            ' dTablePrevious.
            If syncAction.ToLower = "DISABLE".ToLower Then
                If Not local_importPreviousData(dTablePrevious) Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")
                    rtbWrite(logString, True, False, "rtbLog")
                    Exit Function

                End If
            End If
            If syncAction.ToLower = "ENABLE".ToLower Then
                If Not dump_importPreviousData(dTablePrevious) Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")
                    rtbWrite(logString, True, False, "rtbLog")
                    Exit Function

                End If
            End If


            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function


            '-----------------------------------------------------------------------------------
            'Sorting process: local database to rectify duplicate them merge into sync table
            '-----------------------------------------------------------------------------------
            logString = "Merge Changes"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            ' MergeRecords works on the distinct table list built above, so each table is merged
            ' once.
            If Not MergeRecords(dteLastTransactionDate, syncTracktables) Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")

                Exit Function
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function

            'Backup Sync Database Table into previous database
            logString = "BackUp Sync Database"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            ' syncType is not set in this method. The backup receives the merged list
            ' dTableLastest, which includes rows from both registries.
            If Not backupSyncDbsNew(syncType, dTableLastest) Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")

                Exit Function
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function

            '-----------------------------------------------------------------------------------------
            'Merge changes if there is deleted records between server and local db
            '(update delete indicator)
            '-----------------------------------------------------------------------------------
            logString = "Merge Deleted Records"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            ' Deleted-record reconciliation runs after the backup and before either side is
            ' updated.
            If Not mergeDeletedRecords() Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")

                Exit Function
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function


            '-------------------------------------------------------------------
            'Update server database according ( I, U, D ) to local database
            '-------------------------------------------------------------------
            logString = "Update Changes ( U,I,D )(Remote)"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            If syncAction.ToLower = "DISABLE".ToLower Then
                ' The export to the remote side takes the remote registry rows, mirroring the
                ' import split by syncAction.
                If Not local_exportRecords(dteLastTransactionDate, dTablePrevious) Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")
                    rtbWrite(logString, True, False, "rtbLog")

                    Exit Function
                End If
            End If
            If syncAction.ToLower = "ENABLE".ToLower Then
                If Not dump_exportRecords(dteLastTransactionDate, dTablePrevious) Then
                    logString = " --> Failed"
                    rtbWrite(logString, True, False, "actlog")
                    rtbWrite(logString, True, False, "rtbLog")

                    Exit Function
                End If
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function

            '-------------------------------------------------------------------
            'Update local database ( insert ) to local database
            '-------------------------------------------------------------------
            logString = "Update Changes ( U, I ) (Local)"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            ' Local inserts and updates are driven by the local registry rows.
            If Not updateLocalRecords(dTableLocal) Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")

                Exit Function
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function


            '-------------------------------------------------------------------
            'Update local database ( delete ) to local database
            '-------------------------------------------------------------------
            logString = "Update Changes ( D ) (Local)"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            ' Local deletes are applied last among the data steps, with the same start date and
            ' the False flag.
            If Not syncDeletedRecords(dteLastTransactionDate, False) Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")

                Exit Function
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")
            If syncCancel() = True Then Exit Function

            '-------------------------------------
            'Syncronization updating
            'Last local sync_transaction updating
            '-------------------------------------
            logString = "Update Track Tables"
            rtbWrite(logString, False, True, "actlog")
            rtbWrite(logString, False, True, "rtbLog")
            ' The track table receives the timestamp captured at the start of the run, not the
            ' time this step runs.
            If Not updateServerSyncTrackTable(dteThisSyncDate, dTablePrevious) Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")

                Exit Function
            End If

            pb2.Value += 1
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            rtbWrite(logString, True, False, "rtbLog")

            'Opening local database connection
            '------------------------------------
            mySqlConn.Open()


            'Update pushDefaults
            logString = "Update Push Defaults"
            rtbWrite(logString, False, True, "actlog")
            pb2.Value += 1
            ' Push defaults are written before the Completed status, the same order as on the
            ' no-change path.
            If Not updatePushStatusServerDefaults("pushDefaults", dteThisSyncDate, dTableDefaultsOf) Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")

                Exit Function
            End If
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            'Update pushStatus
            pb2.Value += 1
            logString = "Update Push Status - Completed"
            rtbWrite(logString, False, True, "actlog")
            If Not updatePushStatusServerDefaults("pushStatus", "Completed") Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")

                Exit Function
            End If
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")


            'Refresh to stored log information earlier
            '-----------------------------------------------------

            rtbLog.Refresh()
            pb2.Value += 1
            mySqlCmd = Nothing

            mySqlConn.Close()
            ' The Finally block disposes the connection again, because it cannot tell whether this
            ' line was reached.
            mySqlConn.Dispose()

            pb2.Value += 1
            ' Both bars are forced to full, whatever the counts reached.
            pb1.Value = pb1.Maximum
            pb2.Value = pb2.Maximum


            ' openSyncFlag runs only after the Completed status has been written.
            openSyncFlag(syncAction)

            logString = "Sync Completed.........."
            rtbWrite(logString, True, True, "actlog")
            rtbWrite(logString, True, True, "rtbLog")

            ' The Finally block calls logWrite again, so the log is also written on early Exit
            ' Function returns that skip this line.
            logWrite(Me.actlog, "rtbName")

            pnlMenu.Enabled = True

        Catch ex As Exception
            ' Only an exception reaches this block, so a step that returned False leaves the
            ' status unchanged, while an exception sets it to InComplete.
            talderexErrorHandler(ex)

            rtbWrite(" --> Failed", True, True, "rtbLog")
            rtbWrite(ex.Message, True, True, "actlog")

            logString = "Update Push Status - InComplete"
            rtbWrite(logString, False, True, "actlog")
            If Not updatePushStatusServerDefaults("pushStatus", "InComplete") Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")

            Else
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
            End If

        Finally

            ' Finally also runs for every Exit Function inside the Try, so each early return
            ' restores the cancel button text and re-enables the menu.
            If mySqlConn IsNot Nothing Then mySqlConn.Dispose()

            logWrite(Me.actlog, "rtbName")

            btnCancel.Text = "Cancel Sync"
            pnlMenu.Enabled = True

        End Try

    End Function

End Class
