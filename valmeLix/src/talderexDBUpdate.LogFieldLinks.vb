' Link-click handlers on this form for log and trigger maintenance. Two handlers take a folder
' from FolderBrowserDialog1 and write trigger scripts into it: a block-trigger script for the
' database typed in tbLogDBName, and branch-number trigger scripts for each database that the
' current version name calls for. The other three handlers work on a working table, schemaTables
' in the tmp database, and on the log table in the default database. Refresh marks tables,
' rebuilds the log table and loads partition details, Update saves grid edits back to the working
' table, and Reset empties the log table. All handlers share linkClickedStr and ra and pass any
' exception to talderexErrorHandler.
Imports renriZa
Imports renriZa.renriZaVariables
Imports MySql.Data.MySqlClient

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    Private Sub lnklblLogBlockTrigger_Font_7_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblLogBlockTrigger_Font_7.LinkClicked
        Try
            ' linkClickedStr keeps the part of the control name before the first underscore, so
            ' "lnklblLogBlockTrigger_Font_7" gives "lnklblLogBlockTrigger". This handler sets it
            ' before the dialog opens, so it changes even when the user cancels.
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)

            ' If the dialog is cancelled, no script is written and no completion message appears.
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                '   ======================================================== BLOCK TRIGGER
                Dim galreniaDbLog As New galreniaDatabaseLog
                ' The database name is passed exactly as it is typed in tbLogDBName, with no check
                ' that the text is present or valid.
                galreniaDbLog.blockDBTrigger(tbLogDBName.Text, FolderBrowserDialog1.SelectedPath)

                rtbWrite("Completed!", True, True, "rtbLog")
                ' Refresh repaints the log box right away instead of waiting for the message loop.
                rtbLog.Refresh()
            End If
        Catch ex As Exception
            '   ============================================================= ERROR HANDLER
            talderexErrorHandler(ex)
        End Try
    End Sub
    Private Sub lnklblBrTno_Font_7_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblBrTno_Font_7.LinkClicked
        Try
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Unlike the block-trigger handler, this one sets linkClickedStr and calls tcSet
                ' only after the user confirms a folder.
                linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
                ' The talderex and default databases below are scripted for every version; the
                ' three Select blocks that follow add databases by versionName.
                tcSet(linkClickedStr)

                '   ======================================================== GENERATE SCRIPT

                '   ------------------------------------------------------ DB: RALVIRIA
                scriptBranchnoTrigger(talderexGV.talderexDatabaseName("talderex"), FolderBrowserDialog1.SelectedPath)
                '   ------------------------------------------------------ DB: DEFAULT
                scriptBranchnoTrigger(talderexGV.talderexDatabaseName("def"), FolderBrowserDialog1.SelectedPath)

                ' First group: the accounting, member and message databases. "DN" is not in this
                ' list and gets the message database from its own case further down, so no version
                ' scripts it twice.
                Select Case galreniaDictionary("versionName")
                    Case "AM", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                        '   ------------------------------------------------------ DB: ACCOUNTING
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("acc"), FolderBrowserDialog1.SelectedPath)
                        '   ------------------------------------------------------ DB: MEMBER
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("mjl"), FolderBrowserDialog1.SelectedPath)
                        '   ------------------------------------------------------ DB: MESSAGE
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("mst"), FolderBrowserDialog1.SelectedPath)
                End Select

                ' Second group: the product, project and thread databases. MC, ST, TL and TS are
                ' in the first list but not this one, so they skip these three.
                Select Case galreniaDictionary("versionName")
                    Case "AM", "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                        '   ------------------------------------------------------ DB: PRODUCT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("prd"), FolderBrowserDialog1.SelectedPath)
                        '   ------------------------------------------------------ DB: PROJECT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("pjl"), FolderBrowserDialog1.SelectedPath)
                        '   ------------------------------------------------------ DB: THREAD
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("trd"), FolderBrowserDialog1.SelectedPath)
                End Select

                ' Select Case runs only the first matching case, so each version adds at most one
                ' entry here, and "XX" collects every single-version database. For example, "SV"
                ' gives talderex, def, acc, mjl, mst, prd, pjl, trd and svc, while "CC" gives only
                ' talderex, def and clc, plus web if it exists.
                Select Case galreniaDictionary("versionName")
                    Case "AM", "SV"
                        '   DB: SERVICE
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("svc"), FolderBrowserDialog1.SelectedPath)
                    Case "CC"
                        '   DB: CALENDAR
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("clc"), FolderBrowserDialog1.SelectedPath)
                    Case "DC"
                        '   DB: DOCUMENT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("doc"), FolderBrowserDialog1.SelectedPath)
                    Case "DN"
                        '   DB: MESSAGE
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("mst"), FolderBrowserDialog1.SelectedPath)
                        '   DB: DONATE
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("del"), FolderBrowserDialog1.SelectedPath)
                    Case "MC"
                        '   DB: COUNT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("ctv"), FolderBrowserDialog1.SelectedPath)
                    Case "OP"
                        '   DB: OPTION
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("opt"), FolderBrowserDialog1.SelectedPath)
                    Case "RT"
                        '   DB: RETAIL
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("rst"), FolderBrowserDialog1.SelectedPath)
                    Case "SR"
                        '   DB: SMS
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("srl"), FolderBrowserDialog1.SelectedPath)
                    Case "TL"
                        '   DB: CONTENT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("cnt"), FolderBrowserDialog1.SelectedPath)
                    Case "TT"
                        '   DB: TEMPLATE
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("tpt"), FolderBrowserDialog1.SelectedPath)
                    Case "TX"
                        '   DB: TEXT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("txt"), FolderBrowserDialog1.SelectedPath)
                    Case "ZB"
                        '   DB: CLIENT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("13616"), FolderBrowserDialog1.SelectedPath)
                    Case "XX"
                        '   DB: CALENDAR
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("clc"), FolderBrowserDialog1.SelectedPath)
                        '   DB: CONTENT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("cnt"), FolderBrowserDialog1.SelectedPath)
                        '   DB: COUNT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("ctv"), FolderBrowserDialog1.SelectedPath)
                        '   DB: DOCUMENT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("doc"), FolderBrowserDialog1.SelectedPath)
                        '   DB: DONATE
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("del"), FolderBrowserDialog1.SelectedPath)
                        '   DB: OPTION
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("opt"), FolderBrowserDialog1.SelectedPath)
                        '   DB: RETAIL
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("rst"), FolderBrowserDialog1.SelectedPath)
                        '   DB: SMS
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("srl"), FolderBrowserDialog1.SelectedPath)
                        '   DB: SERVICE
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("svc"), FolderBrowserDialog1.SelectedPath)
                        '   DB: TEMPLATE
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("tpt"), FolderBrowserDialog1.SelectedPath)
                        '   DB: TEXT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("txt"), FolderBrowserDialog1.SelectedPath)
                        '   DB: CLIENT
                        scriptBranchnoTrigger(talderexGV.talderexDatabaseName("13616"), FolderBrowserDialog1.SelectedPath)
                End Select

                '   DB: WEB
                Dim SQLStr As String = "SELECT SCHEMA_NAME FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = '" & talderexGV.talderexDatabaseName("web") & "'"
                ' The web database is scripted only if information_schema.SCHEMATA has a row with
                ' that name. A Nothing result or an empty table skips it without an error.
                Dim dtCheck As DataTable = talderexDbsTool.GetListTable(SQLStr, , )
                If Not dtCheck Is Nothing AndAlso dtCheck.Rows.Count > 0 Then scriptBranchnoTrigger(talderexGV.talderexDatabaseName("web"), FolderBrowserDialog1.SelectedPath)

                ' The completion message is written only after every script call returns. An
                ' exception from any call goes to the handler and skips the message.
                rtbWrite("Completed!", True, True, "rtbLog")
                rtbLog.Refresh()
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub
    Private Sub lnklblLogRefreshFields_Font_7_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblLogRefreshFields_Font_7.LinkClicked
        Try
            Dim dtList As DataTable
            Dim chk As Integer = 0
            ' dbs and tbl name the working table, which holds tblschema, tblname, the tblyn mark
            ' and the tblfielddet detail column.
            Dim dbs As String = talderexGV.talderexDatabaseName("tmp")
            Dim tbl As String = "schemaTables"
            ' logTbl is the fully backtick-quoted name of the log table in the default database,
            ' with the table name looked up through talderexListObject.
            Dim logTbl As String = "`" & talderexGV.talderexDatabaseName("def") & "`.`" & talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0044", "", "TableLogTables") & "`"

            ' A count of zero means tblfielddet is missing, so the column is added once as a
            ' non-null VARCHAR(255) with an empty default. The UPDATE statements that set
            ' tblfielddet depend on it being there.
            chk = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & dbs & "' AND TABLE_NAME = '" & tbl & "' AND COLUMN_NAME IN ('tblfielddet')")
            If chk = 0 Then ra = talderexDbsTool.talderexExecuteSQL("ALTER TABLE `" & dbs & "`.`" & tbl & "` ADD COLUMN `tblfielddet` VARCHAR(255) NOT NULL DEFAULT ''")

            ' A row gets tblyn = 1 when its schema is among the log table's flddbname values and
            ' its table name is among the fldtblname values. These two tests are separate, so they
            ' need not match the same log row. Rows that are already marked are never cleared
            ' here.
            ra = talderexDbsTool.talderexExecuteSQL("UPDATE `" & dbs & "`.`" & tbl & "` SET tblyn = 1 WHERE tblschema IN (SELECT flddbname FROM " & _
                                       logTbl & _
                                       ") AND tblname IN (SELECT fldtblname FROM " & _
                                       logTbl & _
                                       ")")
            Dim ck As String = String.Empty
            dtList = New DataTable
            ' If no rows are marked, the handler exits here, before the log table is truncated, so
            ' its contents stay as they were.
            dtList = talderexDbsTool.GetListTable("SELECT * FROM `" & dbs & "`.`" & tbl & "` WHERE tblyn = 1 ORDER BY tblschema, tblname", , )
            If dtList Is Nothing OrElse dtList.Rows.Count = 0 Then
                MsgBox("No Selected Tables!")
                Exit Sub
            End If

            linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)

            '   ------------------------------------------------------ UPDATE TABLE CAPTION =====
            ra = talderexDbsTool.talderexExecuteSQL("TRUNCATE " & logTbl)
            ' After the TRUNCATE above, this insert rebuilds the log table so it holds exactly the
            ' marked schema and table pairs, in sorted order.
            ra = talderexDbsTool.talderexExecuteSQL("INSERT INTO " & logTbl & " (`flddbname`, `fldtblname`) " & _
                                       "SELECT tblschema, tblname FROM `" & dbs & "`.`" & tbl & "` WHERE tblyn = 1 ORDER BY tblschema, tblname")
            ' dtList was read before the log table was rebuilt, but the marks did not change in
            ' between, so it covers the same rows.
            For Each dr As DataRow In dtList.Rows
                '   ================================================================================================================================= GET PARTITION EXPRESION =====
                ck = talderexDbsTool.talderexScalarQueryValue("SELECT PARTITION_EXPRESSION FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & dr("tblschema") & "' AND " & _
                                                    "TABLE_NAME = '" & dr("tblname") & "' AND " & _
                                                    "PARTITION_NAME = 'pcurrent'")
                ' ck is the partition expression of the partition named pcurrent. A table without
                ' one gives Nothing and is skipped, and so is an expression of 8 characters or
                ' fewer.
                If Not ck Is Nothing AndAlso ck.Length > 8 Then
                    ' The first 8 characters and the last character are removed. For example, a
                    ' 20-character expression keeps the 11 characters at indexes 8 to 18, and a
                    ' 9-character expression becomes an empty string.
                    ck = ck.Substring(8, ck.Length - 8 - 1)
                    ra = talderexDbsTool.talderexExecuteSQL("UPDATE `" & _
                                               dbs & "`.`" & tbl & _
                                               "` SET `tblfielddet` = '" & ck & _
                                               "' WHERE " & _
                                               "tblschema = '" & dr("tblschema") & _
                                               "' AND tblname = '" & dr("tblname") & "'")
                End If
                '   -------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
            Next

            ' The table is read again so the grid gets the tblfielddet values just written.
            dtList = talderexDbsTool.GetListTable("SELECT * FROM `" & dbs & "`.`" & tbl & "` WHERE tblyn = 1 ORDER BY tblschema, tblname", , )
            With dgvSchema
                ' DataSource is cleared first so the bound columns are rebuilt from the new table.
                .DataSource = Nothing
                If Not dtList Is Nothing AndAlso dtList.Rows.Count > 0 Then
                    Dim dv As DataView = dtList.DefaultView
                    ' ToTable(True, "tblschema") gives one row for each distinct schema, so the
                    ' grid lists schemas, not tables.
                    .DataSource = dv.ToTable(True, "tblschema")
                    .Columns("tblschema").Width = 200
                    .Columns("tblschema").ReadOnly = True

                    ' The checkbox column is unbound, and the Contains check stops it from being
                    ' added again on later refreshes.
                    If Not .Columns.Contains("chkBoxS") Then
                        Dim chkBox As New DataGridViewCheckBoxColumn
                        chkBox.HeaderText = "+"
                        chkBox.Name = "chkBoxS"
                        chkBox.FlatStyle = FlatStyle.Flat
                        .Columns.Add(chkBox)
                        .Columns("chkBoxS").SortMode = DataGridViewColumnSortMode.NotSortable
                        ' DisplayIndex 0 shows the checkbox column to the left of tblschema.
                        .Columns("chkBoxS").DisplayIndex = 0
                        .Columns("chkBoxS").HeaderText = "+"
                    End If

                    .Columns("chkBoxS").Width = 30

                    ' Every listed schema starts out checked.
                    For Each dr As DataGridViewRow In dgvSchema.Rows
                        dr.Cells("chkBoxS").Value = True
                    Next
                End If
            End With
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub
    Private Sub lnklblLogResetFields_Font_7_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblLogResetFields_Font_7.LinkClicked
        Try
            ' Calls the settings handler directly with a new event argument whose link covers the
            ' whole text of the clicked label. sender.Text is resolved through late binding on
            ' Object. If that handler throws, the TRUNCATE below does not run.
            lnklblLogSettings_LinkClicked(lnklblLogSettings_Font_7, New System.Windows.Forms.LinkLabelLinkClickedEventArgs(New System.Windows.Forms.LinkLabel.Link(0, sender.Text.Length)))
            ' Only the log table is emptied here; the tblyn marks in the working table stay as
            ' they are.
            ra = talderexDbsTool.talderexExecuteSQL("TRUNCATE `" & talderexGV.talderexDatabaseName("def") & "`.`" & talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0044", "", "TableLogTables") & "`")
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub
    Private Sub lnklblLogUpdateFields_Font_7_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblLogUpdateFields_Font_7.LinkClicked
        Try
            Dim dbs As String = talderexGV.talderexDatabaseName("tmp")
            Dim tbl As String = "schemaTables"

            ' Each grid row becomes its own UPDATE, matched on tblschema and tblname, so rows with
            ' no matching pair change nothing. An exception stops the loop and leaves the rows
            ' already written in place.
            For Each dr As DataGridViewRow In dgvTable.Rows
                ' Appending "" turns a Nothing cell value into an empty string before EscapeString
                ' escapes it for the quoted SQL literal.
                ra = talderexDbsTool.talderexExecuteSQL("UPDATE `" & _
                                           dbs & "`.`" & tbl & _
                                           "` SET `tblfielddet` = '" & MySqlHelper.EscapeString(dr.Cells("tblfielddet").Value & "") & _
                                           "' WHERE " & _
                                           "tblschema = '" & MySqlHelper.EscapeString(dr.Cells("tblschema").Value & "") & _
                                           "' AND tblname = '" & MySqlHelper.EscapeString(dr.Cells("tblname").Value & "") & "'")
            Next
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub
End Class
