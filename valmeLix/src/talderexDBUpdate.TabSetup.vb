' Resets a tool window to a per-mode layout when a link label is clicked, and produces a balance
' report. The balance handler first calls tcSet so that the panels and tab pages match the clicked
' link. It then, only for certain version names, sums columns from tables looked up in a shared
' list, writes the totals into rtbLog, and saves the log text to a timestamped file. tcSet always
' clears errors, progress, the log and both tab controls before adding the pages a mode needs, so
' every link starts from the same baseline. The exit handler writes the version label's Tag back
' into the shared dictionary before closing the form.
Imports System.IO
Imports renriZa
Partial Public Class talderexDBUpdate
    Inherits Form

    ''' <summary>
    ''' Bound only to lnklblBalance_Font_7, though the name handling below works for any control
    ''' named with a "_" suffix.
    ''' </summary>
    Private Sub lnklblBalance_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblBalance_Font_7.LinkClicked
        Try
            ' Splitting "lnklblBalance_Font_7" on "_" keeps "lnklblBalance", the key tcSet matches
            ' against its case list.
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
            ' tcSet already clears rtbLog, so the clear further down only repeats it.
            tcSet(linkClickedStr)
            ' When defVariables returns False, Exit Try jumps past the whole block (Finally is
            ' empty), so nothing is queried or saved.
            If Not defVariables() Then Exit Try
            Dim sqlString, columnValue As String
            Dim dtList As DataTable
            Dim i As Integer
            sqlString = String.Empty
            columnValue = String.Empty
            rtbLog.Text = ""
            ' Only the listed version names produce totals. Any other name falls through to the
            ' save step, and with rtbLog just cleared, the saved file is empty.
            Select Case renriZaVariables.galreniaDictionary("versionName")
                Case "AM", "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                    ' The same aggregate is reused for the five balance tables found under codes
                    ' 01 to 05 in the TableBalance entries.
                    sqlString = "SUM(fldclbal)"

                    columnValue = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "01", "", "TableBalance", "", "")
                    ' Val parses the scalar's text as a number, so an empty or non-numeric result
                    ' prints as 0. Each total ends with ", " so the five totals share one row.
                    rtbWrite("CST -> " & CStr(Val(talderexDbsTool.talderexScalarDataValue(sqlString, columnValue, "", False).ToString)) & ", ", False, True, "rtbLog")

                    columnValue = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "02", "", "TableBalance", "", "")
                    rtbWrite("VND -> " & CStr(Val(talderexDbsTool.talderexScalarDataValue(sqlString, columnValue, "", False).ToString)) & ", ", False, True, "rtbLog")

                    columnValue = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "03", "", "TableBalance", "", "")
                    rtbWrite("EMP -> " & CStr(Val(talderexDbsTool.talderexScalarDataValue(sqlString, columnValue, "", False).ToString)) & ", ", False, True, "rtbLog")

                    columnValue = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "04", "", "TableBalance", "", "")
                    rtbWrite("ACC -> " & CStr(Val(talderexDbsTool.talderexScalarDataValue(sqlString, columnValue, "", False).ToString)) & ", ", False, True, "rtbLog")

                    columnValue = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "05", "", "TableBalance", "", "")
                    ' The last total has no trailing separator. The empty write with True after it
                    ' closes the row.
                    rtbWrite("PRD -> " & CStr(Val(talderexDbsTool.talderexScalarDataValue(sqlString, columnValue, "", False).ToString)), False, True, "rtbLog")

                    rtbWrite("", True, True, "rtbLog")

                    ' dtList is cleared so a stale table from earlier is never printed.
                    dtList = Nothing
                    rtbWrite("MST --> mamt, mdisc, mvatamount, mvatitem, mramt, mnamt", True, True, "rtbLog")
                    ' Master table codes 20 to 23 are looked up with the Integer i, while the
                    ' balance lookups above pass string codes such as "01".
                    For i = 20 To 23
                        columnValue = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", i, "", "TableMaster", "", "")
                        ' The looked-up name is lower-cased and cut at the first "_" only to find
                        ' its database. For a value like "Abc_x", "abc" goes to
                        ' talderexDatabaseName, and the result is prefixed to the unchanged
                        ' "Abc_x".
                        columnValue = talderexGV.talderexDatabaseName(columnValue.ToLower.Split("_")(0), False, "") & "." & columnValue
                        ' The MySQL PARTITION clause limits the sums to the partition named
                        ' pcurrent. The aliases make each result column keep the source column's
                        ' name for the reads below.
                        dtList = talderexDbsTool.GetListTable("SELECT SUM(mamt) mamt, SUM(mdisc) mdisc, SUM(mvatamount) mvatamount, SUM(mvatitem) mvatitem, SUM(mramt) mramt, SUM(mnamt) mnamt FROM " & columnValue & " PARTITION (`pcurrent`)", 1, False)
                        ' A Nothing or empty table skips that code's row silently. A SUM over no
                        ' rows still returns one row of NULLs, which print as empty text through
                        ' ToString.
                        If Not dtList Is Nothing AndAlso dtList.Rows.Count > 0 Then
                            rtbWrite(i & " --> ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("mamt").ToString & ", ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("mdisc").ToString & ", ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("mvatamount").ToString & ", ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("mvatitem").ToString & ", ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("mramt").ToString & ", ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("mnamt").ToString, False, True, "rtbLog")
                            rtbWrite("", True, True, "rtbLog")
                        End If
                    Next

                    ' The same pattern repeats for the detail tables of codes 20 to 23, using
                    ' quantity, amount, discount and VAT columns.
                    rtbWrite("DET --> dqty, dqtyamt, ddiscount, dqtyvatamt", True, True, "rtbLog")
                    For i = 20 To 23
                        columnValue = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", i, "", "TableDetail", "", "")
                        columnValue = talderexGV.talderexDatabaseName(columnValue.ToLower.Split("_")(0), False, "") & "." & columnValue
                        dtList = talderexDbsTool.GetListTable("SELECT SUM(dqty) dqty, SUM(dqtyamt) dqtyamt, SUM(ddiscount) ddiscount, SUM(dqtyvatamt) dqtyvatamt FROM " & columnValue & " PARTITION (`pcurrent`)", 1, False)
                        If Not dtList Is Nothing AndAlso dtList.Rows.Count > 0 Then
                            rtbWrite(i & " --> ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("dqty").ToString & ", ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("dqtyamt").ToString & ", ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("ddiscount").ToString & ", ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("dqtyvatamt").ToString, False, True, "rtbLog")
                            rtbWrite("", True, True, "rtbLog")
                        End If
                    Next

                    ' Codes 40 and 41 are summed on mamt alone, in both master and detail form
                    ' below.
                    rtbWrite("MST --> mamt", True, True, "rtbLog")
                    For i = 40 To 41
                        columnValue = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", i, "", "TableMaster", "", "")
                        columnValue = talderexGV.talderexDatabaseName(columnValue.ToLower.Split("_")(0), False, "") & "." & columnValue
                        dtList = talderexDbsTool.GetListTable("SELECT SUM(mamt) mamt FROM " & columnValue & " PARTITION (`pcurrent`)", 1, False)
                        If Not dtList Is Nothing AndAlso dtList.Rows.Count > 0 Then
                            rtbWrite(i & " --> ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("mamt").ToString, False, True, "rtbLog")
                            rtbWrite("", True, True, "rtbLog")
                        End If
                    Next

                    rtbWrite("DET --> damt", True, True, "rtbLog")
                    For i = 40 To 41
                        columnValue = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", i, "", "TableDetail", "", "")
                        columnValue = talderexGV.talderexDatabaseName(columnValue.ToLower.Split("_")(0), False, "") & "." & columnValue
                        dtList = talderexDbsTool.GetListTable("SELECT SUM(damt) damt FROM " & columnValue & " PARTITION (`pcurrent`)", 1, False)
                        If Not dtList Is Nothing AndAlso dtList.Rows.Count > 0 Then
                            rtbWrite(i & " --> ", False, True, "rtbLog")
                            rtbWrite(dtList.Rows(0)("damt").ToString, False, True, "rtbLog")
                            rtbWrite("", True, True, "rtbLog")
                        End If
                    Next

                    ' Code 42 is read only from its detail table and reports debit and credit
                    ' sums. The string "42" is passed where the loops pass an Integer.
                    columnValue = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "42", "", "TableDetail", "", "")
                    columnValue = talderexGV.talderexDatabaseName(columnValue.ToLower.Split("_")(0), False, "") & "." & columnValue
                    dtList = talderexDbsTool.GetListTable("SELECT SUM(deb) deb, SUM(crd) crd FROM " & columnValue & " PARTITION (`pcurrent`)", 1, False)
                    rtbWrite("DET --> deb, crd", True, True, "rtbLog")
                    If Not dtList Is Nothing AndAlso dtList.Rows.Count > 0 Then
                        rtbWrite("42 --> ", False, True, "rtbLog")
                        rtbWrite(dtList.Rows(0)("deb").ToString & ", ", False, True, "rtbLog")
                        rtbWrite(dtList.Rows(0)("crd").ToString, False, True, "rtbLog")
                        rtbWrite("", True, True, "rtbLog")
                    End If
            End Select
            ' Saving happens for every version name, including those that skipped the queries.
            Dim diffpath As String = String.Empty
            ' The ipnpath entry of the initialize list is lower-cased and given a "/" separator.
            ' Windows file APIs accept forward slashes.
            diffpath &= talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            diffpath &= "ref/reffiles/"
            ' CreateDirectory also creates any missing parent folders of the path.
            If Not Directory.Exists(diffpath) Then
                Directory.CreateDirectory(diffpath)
            End If
            ' "yyyyMMddHHmmss" gives a 14-digit stamp, so two runs in the same second produce the
            ' same name and SaveFile overwrites the earlier file.
            Dim strNow As Date = Now : Dim dnt = strNow.ToString("yyyyMMddHHmmss")
            ' The file name is the stamp, then "bal", then the fixed extension, all in the
            ' ref/reffiles folder.
            Dim diffFilePath As String = diffpath & dnt & "bal" & ".@#$"
            ' The file is written before "Completed!" is added, so the saved text never contains
            ' that line.
            rtbLog.SaveFile(diffFilePath, RichTextBoxStreamType.PlainText)
            rtbWrite("Completed!", True, True, "rtbLog")

        Catch ex As Exception
            ' Any failure in a query, the path lookup or the save goes to the shared handler and
            ' skips the remaining steps, so an error before SaveFile leaves no file.
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try


    End Sub
    ''' <summary>
    ''' Both sides of each comparison are lower-cased, so the link key matches case-insensitively. A
    ''' key that matches no case leaves both tab controls empty but still visible.
    ''' </summary>
    Private Sub tcSet(ByVal lnklblOf As String)
        Try
            ' Clears error markers left on the path label and Go button by an earlier mode.
            renriZaVariables.mdiParentForm.ep1.SetError(lblToPath, "")
            renriZaVariables.mdiParentForm.ep1.SetError(btnGo, "")
            pnlConfirmation.Visible = False
            rtbLog.Clear()
            pb1.Value = 0
            pb2.Value = 0
            ' Clearing TabPages only detaches the pages. They stay as form members, so the cases
            ' below can add them again.
            tcTop.TabPages.Clear()
            tcBottom.TabPages.Clear()
            lblMessage_SubHead.Text = String.Empty
            ' The option group and backup button are shown by default. Only the client cases hide
            ' them again.
            grpboxOption.Visible = True
            btnBackUp_Highlight.Visible = True
            Dim tbname As String
            Select Case lnklblOf.ToLower
                Case "lnklblStructure".ToLower, "lnklblStructure1".ToLower
                    tcTop.TabPages.Add(tptErrorLog)
                    tcTop.TabPages.Add(tptOther)
                    tcBottom.TabPages.Add(tpbLog)

                Case "lnklblExecuteScript".ToLower
                    ' Execute-script mode moves the table grid onto the schema grid's spot and
                    ' widens it by 350, then hides the schema grid.
                    dgvTable.Left = dgvSchema.Left
                    dgvTable.Width = dgvSchema.Width + 350
                    dgvTable.DataSource = Nothing
                    dgvSchema.Visible = False
                    tcTop.TabPages.Add(tptschmatbl)
                    tcBottom.TabPages.Add(tpbLog)

                Case "lnklblWB".ToLower
                    pnlWBControls.Visible = False
                    pnlLogDB.Visible = False
                    pnlWBActions.Visible = True
                    For Each ctl As Control In pnlWBActions.Controls
                        ctl.Visible = True
                    Next
                    ' pnlWBActions is split into two text boxes. For a panel width of 900,
                    ' rtbQuery gets 550, and rtbValue starts at x 580 with width 300.
                    rtbQuery.Width = CInt(pnlWBActions.Width * 2 / 3 - 50)
                    rtbValue.Location = New Point(rtbQuery.Width + 30, rtbQuery.Top)
                    rtbValue.Width = CInt(pnlWBActions.Width / 3)
                    tcTop.TabPages.Add(tptschmatbl)
                    tcBottom.TabPages.Add(tpbOperations)
                    tcBottom.TabPages.Add(tpbData)
                    tcBottom.TabPages.Add(tpbLog)

                ' Dump mode puts the grids back at their fixed positions (left 254, width 350).
                ' This undoes the widening done by the script and restore modes.
                Case "lnklblDump".ToLower
                    btnBackUp_Highlight.Text = "Update"
                    lblToPath.Text = "Select Location"
                    dgvSchema.Visible = True
                    dgvTable.Left = 254
                    dgvTable.Width = 350
                    dgvTable.ScrollBars = ScrollBars.Both
                    pnlWBActions.Visible = False
                    pnlWBControls.Visible = True
                    pnlLogDB.Visible = False

                    tcTop.TabPages.Add(tptschmatbl)
                    tcBottom.TabPages.Add(tpbOperations)
                    tcBottom.TabPages.Add(tpbLog)

                ' Restore mode uses the same widened single-grid layout as execute-script mode,
                ' but shows the path controls.
                Case "lnklblRestore".ToLower
                    btnBackUp_Highlight.Text = "Restore Data"
                    lblToPath.Text = "Select Data to Restore"
                    dgvTable.Left = dgvSchema.Left
                    dgvTable.Width = dgvSchema.Width + 350
                    dgvTable.DataSource = Nothing
                    dgvSchema.Visible = False
                    pnlWBActions.Visible = False
                    pnlWBControls.Visible = True
                    pnlLogDB.Visible = False

                    tcTop.TabPages.Add(tptschmatbl)
                    tcBottom.TabPages.Add(tpbOperations)
                    tcBottom.TabPages.Add(tpbLog)

                ' Log settings mode shows only pnlLogDB among the three panels.
                Case "lnklblLogSettings".ToLower
                    dgvSchema.Visible = True
                    dgvTable.Left = 254
                    dgvTable.Width = 350
                    dgvTable.ScrollBars = ScrollBars.Both
                    pnlWBActions.Visible = False
                    pnlWBControls.Visible = False
                    pnlLogDB.Visible = True
                    tcTop.TabPages.Add(tptschmatbl)
                    tcBottom.TabPages.Add(tpbOperations)
                    tcBottom.TabPages.Add(tpbLog)

                ' These maintenance links need only the log page.
                Case "lnklblRemovePartition".ToLower, "lnklblDropTriggers".ToLower, "lnklblAutono".ToLower, "lnklblSno".ToLower, "lnklblAIRemove".ToLower, "lnklblSynckTracking".ToLower, "lnklblSyncDefTbl".ToLower, "lnklblRefresh".ToLower
                    tcBottom.TabPages.Add(tpbLog)

                ' The balance report lands here: tptOther on top and the log below.
                Case "lnklblCreateSingleDb".ToLower, "lnkLblCreateSyncDbs".ToLower, "lnklblExportDatastoSingledb".ToLower, "lnklblBalance".ToLower
                    tcTop.TabPages.Add(tptOther)
                    tcBottom.TabPages.Add(tpbLog)

                Case "lnklblClientHost1".ToLower, "lnklblClientHost2".ToLower, "lnklblClientPath".ToLower, "lnklblClientStatus".ToLower, _
                    "lnklblClientInitialize".ToLower, "lnklblUpdateFilePath".ToLower
                    ' tbname is only used to tell the file-path update link apart from the client
                    ' links.
                    tbname = lnklblOf.ToLower
                    If tbname = "lnklblUpdateFilePath".ToLower Then
                        lblToPath.Text = "Select File and enter Path to update"
                        pnlWBActions.Visible = True
                        btnSelectTo_Highlight.Visible = False
                        btnSelectFile_Highlight.Visible = True
                        ' ctl is untyped here, so Name and ReadOnly are resolved late at run time.
                        ' Only the control named txtSchema stays visible and is made editable.
                        For Each ctl In pnlWBActions.Controls
                            If ctl.name.ToLower = "txtSchema".ToLower Then
                                ctl.Visible = True
                                ctl.readonly = False
                            Else
                                ctl.Visible = False
                            End If
                        Next
                    Else
                        ' Every client link except the file-path update asks for the application
                        ' path through btnSelectTo_Highlight.
                        lblToPath.Text = "Select Infoplus Application Path"
                        pnlWBActions.Visible = False
                        btnSelectTo_Highlight.Visible = True
                        btnSelectFile_Highlight.Visible = False
                    End If
                    grpboxOption.Visible = False
                    btnBackUp_Highlight.Visible = False
                    pnlWBControls.Visible = True
                    pnlLogDB.Visible = False
                    tcBottom.TabPages.Add(tpbOperations)
                    ' The client status link gets only the operations page. Every other client
                    ' link also gets the log.
                    Select Case lnklblOf.ToLower
                        Case "lnklblClientStatus".ToLower
                        Case Else
                            tcBottom.TabPages.Add(tpbLog)
                    End Select

                ' Client update is the only mode that adds tptUpdate to the top tab control.
                Case "lnklblClientUpdate".ToLower
                    lblToPath.Text = "Select Infoplus Application Path"
                    grpboxOption.Visible = False
                    btnBackUp_Highlight.Visible = False
                    pnlWBControls.Visible = True
                    pnlWBActions.Visible = False
                    pnlLogDB.Visible = False
                    tcTop.TabPages.Add(tptUpdate)
                    tcBottom.TabPages.Add(tpbOperations)
                    tcBottom.TabPages.Add(tpbLog)

            End Select
            ' Both tab controls are shown last, even when no case added a page to them.
            tcTop.Visible = True
            tcBottom.Visible = True

        Catch ex As Exception
            ' A failure here leaves the layout partly reset, since earlier steps are not rolled
            ' back.
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub lnklblExit_Font_7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblExit_Font_7.LinkClicked
        Try
            ' Tag is an Object, so the comparison is late-bound. A Tag of Nothing compares equal
            ' to an empty string in VB, so the dictionary is left unchanged.
            If Not lblVersion.Tag = String.Empty Then
                renriZaVariables.galreniaDictionary("versionName") = lblVersion.Tag
            End If
            ' Close runs after the version name is written, so anything reading the dictionary
            ' during closing sees the label's value.
            Me.Close()

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
