' Runs the job a user has confirmed by typing CONFIRM and clicking Proceed. It first clears the
' confirmation panel and both logs, then linkClickedStr picks one of five jobs. The jobs are:
' rewrite the root path inside a settings file, start the background worker, execute the checked
' SQL script files from the grid, build database structures for the current versionName, or run a
' versioned database update. The two structure jobs share the form's SQLCon and cmd fields, and
' each finishes by moving its link's AccessibleDescription back into versionName. After a job the
' selector is reset and Completed! is logged, while an exception goes to the shared error handler
' and closes SQLCon if it is open.
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form


    Private Sub lnklblProceed_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblProceed.LinkClicked
        Try
            ' The typed text is upper-cased first, so confirm or Confirm also pass; any other text
            ' leaves the panel open and does nothing.
            If txtConfirm.Text.ToUpper = "CONFIRM" Then
                txtConfirm.Text = ""
                pnlConfirmation.Hide()
                Me.Refresh()
                rtbLog.Text = ""
                rtbLog.Refresh()
                rtbErrorLog.Text = ""
                rtbErrorLog.Refresh()

                ' Both the selector and each label are lower-cased, so matching ignores case; a
                ' value matching no case still clears the panel and logs Completed! below.
                Select Case linkClickedStr.ToLower
                    Case "lnklblUpdateFilePath".ToLower
                        Dim selectField As String
                        ' The file is read twice into separate lists: listRAFile is only read
                        ' from, while listRAFiles receives the rewritten entries and is written
                        ' back.
                        Dim listRAFile As List(Of renriZa.talderexRAFiles) = renriZa.talderexRAFiles.talderexStreamRead(txtToPath.Text)
                        Dim listRAFiles As List(Of renriZa.talderexRAFiles) = renriZa.talderexRAFiles.talderexStreamRead(txtToPath.Text)
                        ' fromVal is looked up from the first list under the RootPath key, and
                        ' every occurrence of it in each entry's value is replaced with the schema
                        ' text.
                        Dim fromVal As String = talderexGV.talderexListObject(listRAFile, "=", "Value", "", "RootPath", "", "", "")
                        selectField = txtSchema.Text

                        Dim RAFiles As renriZa.talderexRAFiles
                        Dim counter As Integer = 0
                        For i As Integer = 0 To listRAFile.Count - 1
                            RAFiles = New renriZa.talderexRAFiles
                            RAFiles.fldGroup = listRAFile(i).fldGroup
                            RAFiles.fldType = listRAFile(i).fldType
                            RAFiles.fldId = listRAFile(i).fldId
                            RAFiles.fldDescription = listRAFile(i).fldDescription
                            ' For example, with fromVal C:\old and schema text D:\new, a value
                            ' C:\old\data becomes D:\new\data; group, type, id and description are
                            ' copied unchanged.
                            RAFiles.fldValue = listRAFile(i).fldValue.Replace(fromVal, selectField)

                            ' Called with "-" on the output list, using the current entry's group
                            ' and id, before the rewritten copy is appended.
                            counter = talderexGV.talderexListObject(listRAFiles, "-", "List", listRAFile(i).fldGroup, listRAFile(i).fldId, "", "", "")
                            listRAFiles.Add(RAFiles)
                        Next

                        ' The output list goes back to the same path it was read from.
                        renriZa.talderexRAFiles.talderexStreamWrite(txtToPath.Text, listRAFiles)
                    Case "lnklblClientInitialize".ToLower
                        ' Set before RunWorkerAsync, so the status is already in the shared
                        ' dictionary when the worker begins.
                        renriZa.renriZaVariables.galreniaDictionary("statusString") = "clientDetInitialize"
                        bw.WorkerReportsProgress = True
                        ' If the worker is busy nothing starts, yet Completed! is still logged
                        ' below; when it does start, Completed! is written as soon as it is
                        ' launched, not when it finishes.
                        If Not bw.IsBusy Then
                            Cursor.Current = Cursors.WaitCursor
                            bw.RunWorkerAsync(mdiFrmCall(0))
                        End If
                    Case "lnklblExecuteScript".ToLower
                        Dim stat As Integer = 0
                        pb1.Value = 0
                        ' Every row advances the bar, checked or not, so it always ends full; with
                        ' five rows and two ticked, two scripts run and the bar reaches 5.
                        pb1.Maximum = dgvTable.Rows.Count
                        For Each dRow As DataGridViewRow In dgvTable.Rows
                            If CBool(dRow.Cells("chkBoxT").Value) = True Then
                                Dim fName As String = CStr(dRow.Cells("fileName").Value)
                                ' The file name is logged before the call and Completed after it,
                                ' so if the script throws, the log shows which file was running.
                                rtbWrite(fName & "..........", False, True, "rtbLog")
                                stat = talderexDbsTool.talderexExecuteSQLScript(fName, False, "$$")
                                rtbWrite(".......Completed!", True, True, "rtbLog")
                                rtbLog.Refresh()
                            End If
                            pb1.Value += 1
                        Next
                    Case "lnklblStructure".ToLower
                        ' On False the Sub exits at once, so linkClickedStr and
                        ' lnklblProceed.AccessibleDescription are not reset and no Completed! is
                        ' logged.
                        If defVariables() = False Then
                            Exit Sub
                        Else
                            tcTop.SelectedIndex = tcTop.TabPages.IndexOf(tptErrorLog)
                            cmd = New MySql.Data.MySqlClient.MySqlCommand
                            SQLCon = talderexGV.talderexDbsConnection(False)
                            SQLCon.Open()
                            cmd.Connection = SQLCon
                            cmd.CommandType = CommandType.Text
                            cmd.CommandText = ""
                            ' This MySQL setting is global to the server; the connection is then
                            ' closed and reopened so the structure routines start on an open
                            ' SQLCon.
                            cmd.CommandText = "SET GLOBAL innodb_lru_scan_depth=256"
                            cmd.ExecuteNonQuery()
                            SQLCon.Close()
                            SQLCon.Open()

                            ' These four routines run for every versionName; the three Select
                            ' blocks below add more by version code.
                            talderex_structure()
                            cst_structure()
                            def_structure()
                            client_structure()
                            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                                ' For example, SV runs acc, mjl and mst here, prd, pjl and trd in
                                ' the next block and svc in the last, while DC matches neither of
                                ' the first two blocks and adds only doc.
                                Case "AM", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                                    acc_structure()
                                    mjl_structure()
                                    mst_structure()
                                Case "CC", "DN"
                                    mst_structure()
                            End Select

                            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                                Case "AM", "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                                    prd_structure()
                                    pjl_structure()
                                    trd_structure()
                            End Select

                            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                                Case "AM", "SV"
                                    svc_structure()
                                Case "CC"
                                    clc_structure()
                                Case "DC"
                                    doc_structure()
                                Case "DN"
                                    del_structure()
                                Case "MC"
                                    ctv_structure()
                                Case "OP"
                                    opt_structure()
                                Case "RT"
                                    rst_structure()
                                Case "SR"
                                    srl_structure()
                                Case "TL"
                                    cnt_structure()
                                Case "TT"
                                    tpt_structure()
                                Case "TX"
                                    txt_structure()
                                Case "ZB"
                                    _13616_structure()
                                ' XX also appears in both blocks above, so it builds every
                                ' structure this job knows.
                                Case "XX"
                                    clc_structure()
                                    cnt_structure()
                                    ctv_structure()
                                    doc_structure()
                                    del_structure()
                                    opt_structure()
                                    rst_structure()
                                    srl_structure()
                                    svc_structure()
                                    tpt_structure()
                                    txt_structure()
                                    _13616_structure()
                            End Select

                            ' cmd and SQLCon are released here only on success; after an exception
                            ' the Catch closes SQLCon.
                            cmd = Nothing
                            SQLCon.Close()

                            ' The value held in the link's AccessibleDescription becomes
                            ' versionName again and the link's copy is cleared.
                            renriZa.renriZaVariables.galreniaDictionary("versionName") = lnklblStructure_Font_7.AccessibleDescription
                            lnklblStructure_Font_7.AccessibleDescription = Nothing
                        End If
                    Case "lnklblStructure1".ToLower
                        If defVariables() = False Then
                            Exit Sub
                        Else
                            tcTop.SelectedIndex = tcTop.TabPages.IndexOf(tptErrorLog)
                            cmd = New MySql.Data.MySqlClient.MySqlCommand
                            SQLCon = talderexGV.talderexDbsConnection(False)
                            SQLCon.Open()
                            cmd.Connection = SQLCon
                            cmd.CommandType = CommandType.Text
                            cmd.CommandText = ""
                            cmd.CommandText = "SET GLOBAL innodb_lru_scan_depth=256"
                            cmd.ExecuteNonQuery()
                            SQLCon.Close()
                            SQLCon.Open()

                            Dim tableName As String = CStr(talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "TableSettings", "", ""))
                            ' Activator.CreateInstance needs the returned type to have a public
                            ' parameterless constructor; productNo is then called on the instance
                            ' through reflection.
                            Dim productType As Type = talderexGV.galreniaReflection(New String() {"6517", "activateMethods"})
                            Dim productObj As Object = Activator.CreateInstance(productType)
                            Dim productNo As String = CStr(productType.GetMethod("productNo").Invoke(productObj, Nothing))
                            Dim dBName As String = talderexGV.talderexDatabaseName("talderex", False, "")
                            ' The UPDATE moves rows whose ipversion is one of two older values to
                            ' a single newer value; other rows keep theirs.
                            ra = Me("UPDATE `talderex_6500_defaults`- `ipversion`", "UPDATE " & dBName & ".`talderex_6500_defaults` SET `ipversion`= '02_20220201' WHERE `ipversion` IN ('20220110', '01_20220110')")
                            ' Read after the UPDATE above, so updateDB gets the version it has just set.
                            Dim versionNo As String = CStr(talderexDbsTool.talderexScalarDataValue("ipversion", tableName, "", False))

                            Dim dbUpdate As New galreniaDatabaseUpdate
                            ' A new updater is created for each click and given the version just
                            ' read.
                            dbUpdate.updateDB(versionNo)

                            cmd = Nothing
                            SQLCon.Close()

                            ' Same restore as the other structure job, using this link's
                            ' AccessibleDescription.
                            renriZa.renriZaVariables.galreniaDictionary("versionName") = lnklblStructure1_Font_7.AccessibleDescription
                            lnklblStructure1_Font_7.AccessibleDescription = Nothing
                        End If
                End Select

                ' Clearing the selector means a further Proceed click, with no new link chosen,
                ' matches no case.
                lnklblProceed.AccessibleDescription = ""
                linkClickedStr = ""
                rtbWrite("Completed!", True, True, "rtbLog")
                rtbLog.Refresh()

            End If
        Catch Ex As Exception
            ' An exception also skips the reset of linkClickedStr and the Completed! log, so the
            ' same selector stays set.
            renriZa.renriZaVariables.talderexErrorHandler(Ex)
            ' Within this method only the two structure jobs assign SQLCon, so it may be Nothing
            ' or already closed here.
            If SQLCon IsNot Nothing AndAlso SQLCon.State <> ConnectionState.Closed Then
                SQLCon.Close()
            End If
        End Try

    End Sub

End Class
