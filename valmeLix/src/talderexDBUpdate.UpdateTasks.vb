' Runs one database maintenance action, chosen from the text of cmbUpdate, when btnUpdate is
' clicked, and reports the outcome in lblMessage_SubHead. Each click first clears the label and
' both logs. It then checks that it may proceed: in Develop mode it fills in default slots of
' mdiFrmCall, and otherwise it requires clientStatus. Client Update and Menu Update are handed to
' bw with their arguments, while every other action builds and runs its SQL straight away through
' talderexDbsTool. Several actions read pipe-separated fields from txtValue, and all database and
' table names come from talderexGV and the renriZaVariables lists.
Imports renriZa
Imports vallaDex.talderexForms
Imports vallaDex.talderexUserInterface
Imports MySql.Data.MySqlClient

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region "Update Process"

    ''' <summary>
    ''' A single handler serves every action. The branch is picked by comparing the lowercased combo
    ''' text with lowercased literals, so case does not matter. A text that matches no Case does
    ''' nothing and leaves the label blank.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        ' Every error, including a bad Substring or a Split index on short input, goes to
        ' talderexErrorHandler. Because Finally also runs on each Exit Sub, logWrite is called
        ' after every click, whether it succeeds, stops early or fails.
        Try
            ' The label and both logs are cleared first, so whatever shows afterwards belongs only
            ' to this click. Calling Refresh repaints the boxes at once, before the long
            ' synchronous SQL below starts.
            lblMessage_SubHead.Text = ""

            rtbLog.Text = ""
            rtbLog.Refresh()
            tpbLog.Text = ""
            tpbLog.Refresh()

            ' In Develop mode the client-status check is skipped, and mdiFrmCall is padded so that
            ' the gate and worker arguments below can be read.
            If renriZaVariables.galreniaDictionary.Item("galreniaRun").ToLower = "Develop".ToLower Then

                ' ReDim Preserve grows the array to indices 0 through 8 and keeps any values
                ' already set, so reading slots 1 through 8 cannot go out of range.
                If UBound(mdiFrmCall) < 8 Then
                    ReDim Preserve mdiFrmCall(8)
                End If

                ' Only empty slots get defaults and existing values are kept. Slot 6 defaults to
                ' True, which opens the gate below, and slot 7 defaults to the current time.
                If mdiFrmCall(1) Is Nothing Then mdiFrmCall(1) = ""
                If mdiFrmCall(2) Is Nothing Then mdiFrmCall(2) = ""
                If mdiFrmCall(3) Is Nothing Then mdiFrmCall(3) = ""
                If mdiFrmCall(4) Is Nothing Then mdiFrmCall(4) = ""
                If mdiFrmCall(5) Is Nothing Then mdiFrmCall(5) = ""
                If mdiFrmCall(6) Is Nothing Then mdiFrmCall(6) = True
                If mdiFrmCall(7) Is Nothing Then mdiFrmCall(7) = Now()
                If mdiFrmCall(8) Is Nothing Then mdiFrmCall(8) = ""

            Else
                ' Outside Develop mode, nothing runs until clientStatus is True.
                If Not clientStatus Then
                    lblMessage_SubHead.Text = "Verify Client Status to Proceed"
                    Exit Sub
                End If

            End If

            ' When slot 6 converts to False, the whole Select is skipped with no message.
            If CBool(mdiFrmCall(6)) Then
                Select Case cmbUpdate.Text.ToLower

                    Case "Client Update".ToLower

                        ' In a VB comparison with Nothing, an empty string counts as equal. So the
                        ' blank defaults that Develop mode puts in slots 2 and 3 keep this branch
                        ' from starting the worker.
                        If mdiFrmCall(2) <> Nothing AndAlso mdiFrmCall(3) <> Nothing Then
                            bw.WorkerReportsProgress = True
                            If Not bw.IsBusy Then
                                ' The IsBusy check means a second click while a run is in progress
                                ' is ignored. statusString is written just before the start call
                                ' and names this run's task.
                                renriZaVariables.galreniaDictionary.Item("statusString") = "talderexDefUpdate"
                                ' Three values go to the worker: slots 2, 3 and 7. Slot 7 may hold
                                ' a date, which is converted to its string form as the array is
                                ' built.
                                bw.RunWorkerAsync(New String() {mdiFrmCall(2), mdiFrmCall(3), mdiFrmCall(7)})
                            End If
                        End If

                    Case "Menu Update".ToLower
                        ' Progress reporting is switched on before each start, as it is in the
                        ' Client Update branch.
                        bw.WorkerReportsProgress = True
                        If Not bw.IsBusy Then

                            renriZaVariables.galreniaDictionary.Item("statusString") = "menuRestore"
                            ' Both bars are reset before the run starts: pb2 to the range 0 to 4
                            ' and pb1 to the range 0 to 1, each starting at 0.
                            pb2.Minimum = 0
                            pb2.Maximum = 4
                            pb2.Value = 0
                            pb1.Minimum = 0
                            pb1.Maximum = 1
                            pb1.Value = 0
                            Cursor.Current = Cursors.WaitCursor
                            ' The only argument is the path typed in txtToPath, and a blank path
                            ' is passed as it is. The wait cursor is set just before this call.
                            bw.RunWorkerAsync(New String() {txtToPath.Text})

                        End If

                    Case "Product Verify".ToLower

                        ' Only the Boolean that productVerify returns decides which message is
                        ' shown.
                        If productVerify() Then
                            lblMessage_SubHead.Text = "Products Verified!"
                        Else
                            lblMessage_SubHead.Text = "Product Verification Failed!"
                        End If

                    Case "Resolve Aging Offset".ToLower
                        ' A blank transaction number stops the action and puts focus back on
                        ' txtValue, so that no DELETE runs without a value.
                        If txtValue.TextLength = 0 Then
                            txtValue.Select()
                            txtValue.Focus()
                            lblMessage_SubHead.Text = "Enter Valid Transaction Number!"
                            Exit Sub
                        End If

                        Dim _talderexDatabaseName As String = talderexGV.talderexDatabaseName("mjl", False, "")

                        ' In each aging table, a row is removed when the number matches either
                        ' atno or ajno but the two columns differ. For a value of T1, a row with
                        ' atno T1 and ajno T2 is deleted, while a row with T1 in both columns is
                        ' kept. The three deletes run one after another, and ra keeps only the
                        ' last result.
                        ra = talderexDbsTool.talderexExecuteSQL("DELETE FROM `" & _talderexDatabaseName & "`" & _
                                                         ".`mjl_01_debtoraging` WHERE (atno = '" & MySqlHelper.EscapeString(txtValue.Text) & "' OR ajno = '" & MySqlHelper.EscapeString(txtValue.Text) & "') AND atno <> ajno", 0, False)

                        ra = talderexDbsTool.talderexExecuteSQL("DELETE FROM `" & _talderexDatabaseName & "`" & _
                                                         ".`mjl_02_creditoraging` WHERE (atno = '" & MySqlHelper.EscapeString(txtValue.Text) & "' OR ajno = '" & MySqlHelper.EscapeString(txtValue.Text) & "') AND atno <> ajno", 0, False)

                        ra = talderexDbsTool.talderexExecuteSQL("DELETE FROM `" & _talderexDatabaseName & "`" & _
                                                         ".`mjl_03_employeeaging` WHERE (atno = '" & MySqlHelper.EscapeString(txtValue.Text) & "' OR ajno = '" & MySqlHelper.EscapeString(txtValue.Text) & "') AND atno <> ajno", 0, False)
                        ' The message is shown no matter how many rows were deleted.
                        lblMessage_SubHead.Text = txtValue.Text & " - Aging Offset Resolved!"

                    Case "Verify Ledger Detail".ToLower

                        Dim dsqlBuild As String = String.Empty
                        ' A count above zero means the payment voucher detail table is
                        ' partitioned. The ORDER BY has no effect on the count.
                        Dim iRows As Integer = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS" _
                                                                            & " WHERE TABLE_SCHEMA = '" & talderexGV.talderexDatabaseName("acc", False, "") & "'" _
                                                                            & " AND TABLE_NAME = 'acc_40_paymentvoucher_det'" _
                                                                            & " AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))

                        If iRows > 0 Then
                            ' The partition clause is decided from acc_40 alone but is applied to
                            ' all three detail tables below.
                            dsqlBuild = "PARTITION (`pcurrent`) "
                        End If

                        Dim dtblLedger As DataTable = Nothing
                        Dim _talderexDatabaseName As String = talderexGV.talderexDatabaseName("acc", False, "")

                        ' Lists the detail rows whose dledger is not 01 to 04. UNION, rather than
                        ' UNION ALL, merges identical rows from the three tables into one.
                        dtblLedger = talderexDbsTool.GetListTable(("SELECT dtno, dsno, dlcode, dledger FROM " & _
                                                                   _talderexDatabaseName & ".acc_40_paymentvoucher_det " & dsqlBuild & " WHERE dledger NOT IN ('01', '02', '03', '04')" & _
                                                                 " UNION " & _
                                                                 "SELECT dtno, dsno, dlcode, dledger FROM " & _
                                                                   _talderexDatabaseName & ".acc_41_receiptvoucher_det " & dsqlBuild & " WHERE dledger NOT IN ('01', '02', '03', '04')" & _
                                                                 " UNION SELECT dtno, dsno, dlcode, dledger FROM " & _
                                                                   _talderexDatabaseName & ".acc_42_journalvoucher_det " & dsqlBuild & " WHERE dledger NOT IN ('01', '02', '03', '04')"), 1, False)
                        ' Each row is written to rtbLog as "dtno | dsno | dlcode | dledger". This
                        ' case sets no label message, and an empty result writes nothing.
                        If dtblLedger IsNot Nothing AndAlso dtblLedger.Rows.Count > 0 Then
                            For Each rowLedger As DataRow In dtblLedger.Rows
                                rtbWrite(rowLedger!dtno & " | " & rowLedger!dsno & " | " & rowLedger!dlcode & " | " & rowLedger!dledger, True, False, "rtbLog")
                            Next
                        End If

                    Case "Update Ledger Detail".ToLower
                        ' A blank value stops the action here, before the Substring below could
                        ' fail on it.
                        If txtValue.TextLength = 0 Then
                            txtValue.Select()
                            txtValue.Focus()
                            lblMessage_SubHead.Text = "Enter Valid Transaction Number!"
                            Exit Sub
                        End If

                        Dim _talderexDatabaseName As String = talderexGV.talderexDatabaseName("acc", False, "")
                        Dim tnCode As String = String.Empty
                        ' The partition check is the same as in Verify Ledger Detail, and it again
                        ' looks only at acc_40.
                        Dim iRows As Integer = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS" _
                                                                                & " WHERE TABLE_SCHEMA = '" & _talderexDatabaseName & "'" _
                                                                                & " AND TABLE_NAME = 'acc_40_paymentvoucher_det'" _
                                                                                & " AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))

                        If iRows > 0 Then
                            tnCode = "PARTITION (`pcurrent`) "
                        End If
                        ' The first two characters of the transaction number pick the table. For
                        ' example, 40123 selects the payment voucher detail table. A one-character
                        ' value throws and is caught, and any other prefix updates nothing but
                        ' still reports Completed.
                        Select Case txtValue.Text.Substring(0, 2)
                            Case "40"
                                ' For the given dtno, dledger is set to the first two characters
                                ' of dlcode. For example, dlcode 0512 gives dledger 05. Rows
                                ' already on ledger 01 to 04 are left alone.
                                ra = talderexDbsTool.talderexExecuteSQL("UPDATE `" & _talderexDatabaseName & "`" & _
                                                                 ".`acc_40_paymentvoucher_det` " & tnCode & " SET dledger = SUBSTRING(dlcode, 1, 2) WHERE dtno = '" & MySqlHelper.EscapeString(txtValue.Text) & "' AND dledger NOT IN ('01', '02', '03', '04')", 0, False)
                            Case "41"
                                ra = talderexDbsTool.talderexExecuteSQL("UPDATE `" & _talderexDatabaseName & "`" & _
                                                                 ".`acc_41_receiptvoucher_det` " & tnCode & " SET dledger = SUBSTRING(dlcode, 1, 2) WHERE dtno = '" & MySqlHelper.EscapeString(txtValue.Text) & "' AND dledger NOT IN ('01', '02', '03', '04')", 0, False)
                            Case "42"
                                ra = talderexDbsTool.talderexExecuteSQL("UPDATE `" & _talderexDatabaseName & "`" & _
                                                                 ".`acc_42_journalvoucher_det` " & tnCode & " SET dledger = SUBSTRING(dlcode, 1, 2) WHERE dtno = '" & MySqlHelper.EscapeString(txtValue.Text) & "' AND dledger NOT IN ('01', '02', '03', '04')", 0, False)
                        End Select

                        lblMessage_SubHead.Text = cmbUpdate.Text & " - Completed!"
                    Case "Set Inventory Input VAT".ToLower, "Set Inventory Output VAT".ToLower
                        If txtValue.TextLength = 0 Then
                            txtValue.Select()
                            txtValue.Focus()
                            lblMessage_SubHead.Text = "Enter Valid VAT Percentage!"
                            Exit Sub
                        End If

                        ' The combo text picks the column, either input VAT or output VAT.
                        Dim vatType As String = String.Empty
                        Select Case cmbUpdate.Text.ToLower
                            Case "Set Inventory Input VAT".ToLower
                                vatType = "fldftrinputvat"
                            Case "Set Inventory Output VAT".ToLower
                                vatType = "fldftroutputvat"
                        End Select

                        ' The statement has no WHERE clause, so every product_feature row gets the
                        ' value. Val reads the leading number, so 12.5% becomes 12.5 and abc
                        ' becomes 0. InvariantCulture keeps the decimal point as a dot in the SQL.
                        ra = talderexDbsTool.talderexExecuteSQL("UPDATE `" & talderexGV.talderexDatabaseName("prd", False, "") & "`" _
                                                    & ".`prd_05_product_feature` SET " & vatType & " = " & Val(txtValue.Text).ToString(System.Globalization.CultureInfo.InvariantCulture), 0, False)
                        lblMessage_SubHead.Text = cmbUpdate.Text & " - Completed!"

                    Case "Regenerate Terminals".ToLower

                        ' Whether the srv_talderex_6500 schema exists decides the mode. If it exists,
                        ' tmp_ schemas are dropped and an srv_tmp_<fldgroup> schema is rebuilt for
                        ' each terminal group. If not, each tmp_ schema is dropped and recreated
                        ' empty under the same name.
                        Dim bIsvalid As Boolean = CBool(talderexDbsTool.talderexScalarQueryValue("SELECT EXISTS(" _
                        & " SELECT * FROM INFORMATION_SCHEMA.SCHEMATA WHERE SCHEMA_NAME  = '" & "srv_talderex_6500" & "')",
                        False) _
                        )
                        Dim dtSchema As DataTable = Nothing
                        ' The escaped underscore means only names that start with the literal text
                        ' tmp_ match, so a schema named tmpx is not picked up.
                        dtSchema = talderexDbsTool.GetListTable("SELECT SCHEMA_NAME FROM INFORMATION_SCHEMA.SCHEMATA WHERE SCHEMA_NAME LIKE 'tmp\_%' ESCAPE '\\'", 1, False)

                        If Not dtSchema Is Nothing AndAlso dtSchema.Rows.Count > 0 Then
                            For Each rowItem As DataRow In dtSchema.Rows
                                ' Each matching schema is dropped. It is recreated empty under the
                                ' same name only when srv_talderex_6500 is absent.
                                ra = talderexDbsTool.talderexExecuteSQL(("DROP DATABASE `" & rowItem("SCHEMA_NAME") & "`"), 0, False)

                                If Not bIsvalid Then
                                    ra = talderexDbsTool.talderexExecuteSQL(("CREATE DATABASE `" & rowItem("SCHEMA_NAME") & "`"), 0, False)
                                End If
                            Next
                        End If


                        If bIsvalid Then
                            ' In server mode, the terminal groups are read from the terminal table
                            ' named in dlistInfoplus.
                            Dim _talderexTerminal As String =
                              talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0010",
                              "Company", "TableTerminal", "", "")

                            dtSchema = talderexDbsTool.GetListTable("SELECT fldgroup FROM `" & talderexGV.talderexDatabaseName("talderex", False, "") _
                            & "`.`" & _talderexTerminal & "` ORDER BY NULL", 1, False)

                            If Not dtSchema Is Nothing AndAlso dtSchema.Rows.Count > 0 Then
                                For Each rowItem As DataRow In dtSchema.Rows
                                    ' IF EXISTS stops a missing srv_tmp_ schema from raising an
                                    ' error, so every group still gets rebuilt. A group that
                                    ' appears more than once is simply dropped and created again.
                                    ra = talderexDbsTool.talderexExecuteSQL(("DROP DATABASE IF EXISTS `" & "srv_tmp_" & rowItem("fldgroup") & "`"), 0, False)

                                    ra = talderexDbsTool.talderexExecuteSQL(("CREATE DATABASE `" & "srv_tmp_" & rowItem("fldgroup") & "`"), 0, False)

                                Next
                            End If
                        End If

                        lblMessage_SubHead.Text = cmbUpdate.Text & " - Completed!"

                    Case "Create User".ToLower

                        ' Creates the login named in mlistInitialize, with its password from the
                        ' same list, allowed from any host ('%'). Both values are trimmed. If the
                        ' user already exists, MySQL raises an error, control goes to Catch, and
                        ' the flush and message are skipped.
                        ra = talderexDbsTool.talderexExecuteSQL(("CREATE USER '" & talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsCredential",
                       "talderexTerminalId", "", "", "").Trim & "'@'%' IDENTIFIED BY '" & talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsCredential",
                       "talderexTerminalPw", "", "", "").Trim & "'"), 0, False)

                        ' The flush runs after the CREATE USER and applies only if that statement
                        ' succeeds.
                        ra = talderexDbsTool.talderexExecuteSQL("Flush privileges", 0, False)
                        lblMessage_SubHead.Text = cmbUpdate.Text & " - Completed!"

                    Case "Grant User".ToLower
                        ' The same login gets every privilege on every schema, plus the right to
                        ' grant them to others.
                        ra = talderexDbsTool.talderexExecuteSQL(("GRANT ALL PRIVILEGES ON *.* TO  '" & talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsCredential",
                        "talderexTerminalId", "", "", "").Trim & "'@'%' " & "WITH GRANT OPTION"), 0, False)

                        ra = talderexDbsTool.talderexExecuteSQL("Flush privileges", 0, False)
                        lblMessage_SubHead.Text = cmbUpdate.Text & " - Completed!"

                    Case "Update System Date".ToLower
                        ' CBool turns the column count into a flag: 0 is False and any other count
                        ' is True. The update runs only if the settings table has a sysvalue
                        ' column.
                        Dim bIsvalid As Boolean = CBool(talderexDbsTool.talderexScalarQueryValue(("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS" _
                        & " WHERE TABLE_SCHEMA = " & "'" & talderexGV.talderexDatabaseName("talderex", False, "") & "' AND " _
                        & "TABLE_NAME = " & "'" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0000",
                           "Internal", "TableSettings", "", "") & "'" & "  AND " _
                        & "COLUMN_NAME  = " & "'" & "sysvalue" & "'"), False
                        ))

                        If bIsvalid Then
                            ' With no WHERE clause, every settings row takes the local clock time,
                            ' formatted for example as 2024-01-31 14:05:00. The message below is
                            ' shown even when the column is missing.
                            ra = talderexDbsTool.talderexExecuteSQL(("UPDATE `" & talderexGV.talderexDatabaseName("talderex", False, "") & "`.`" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0000",
                           "Internal", "TableSettings", "", "") & "` " _
                           & "SET `sysvalue` = '" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "'"), 0, False)
                        End If
                        lblMessage_SubHead.Text = cmbUpdate.Text & " - Completed!"
                    Case "Terminal Initialize".ToLower
                        Dim bIsvalid As Boolean

                        Dim _talderexTerminal As String =
                             talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0010",
                             "Company", "TableTerminal", "", "")

                        ' An empty table name from the list stops the action, before any SQL is
                        ' built on it.
                        If _talderexTerminal = String.Empty Then
                            lblMessage_SubHead.Text = "Verify Terminal Table!"
                            Exit Sub
                        End If
                        ' Checks whether the terminal table has an fldstatus column, which decides
                        ' which INSERT form is used.
                        bIsvalid = CBool(talderexDbsTool.talderexScalarQueryValue(("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS" _
                                                                                   & " WHERE TABLE_SCHEMA = " & "'" & talderexGV.talderexDatabaseName("talderex", False, "") & "' AND " _
                                                                                   & "TABLE_NAME = " & "'" & _talderexTerminal _
                                                                                   & "'  AND COLUMN_NAME  = " & "'" & "fldstatus" & "'"), False))

                        If bIsvalid Then
                            ' txtValue must hold at least five pipe-separated fields, for example
                            ' G1|TYPE|ID|Desc|Value, which map to group, type, id, description and
                            ' value. Fewer fields throw and are caught. ON DUPLICATE KEY UPDATE
                            ' mautono = mautono makes a repeated key a no-op and leaves the
                            ' existing row unchanged.
                            ra = talderexDbsTool.talderexExecuteSQL(("INSERT INTO `" & talderexGV.talderexDatabaseName("talderex", False, "") & "`.`" & _talderexTerminal _
                       & "` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`, `fldstatus`) " _
                       & "VALUES (" & "'" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(0).Trim) & "'" _
                       & ", '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(1).Trim) & "'" _
                       & ", '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(2).Trim) & "'" _
                       & ", '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(3).Trim) & "'" _
                       & ", '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(4).Trim) & "'" _
                       & ", '" & "UPDATED" & "'" _
                       & ")" & " ON DUPLICATE KEY UPDATE mautono = mautono"), 0, False)
                        Else
                            ' This is the same insert without fldstatus, for terminal tables that
                            ' lack that column.
                            ra = talderexDbsTool.talderexExecuteSQL(("INSERT INTO `" & talderexGV.talderexDatabaseName("talderex", False, "") & "`.`" & _talderexTerminal _
                       & "` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) " _
                       & "VALUES (" & "'" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(0).Trim) & "'" _
                       & ", '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(1).Trim) & "'" _
                       & ", '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(2).Trim) & "'" _
                       & ", '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(3).Trim) & "'" _
                       & ", '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(4).Trim) & "'" _
                       & ")" & " ON DUPLICATE KEY UPDATE mautono = mautono"), 0, False)

                        End If

                        ' Whichever form was used above, a defaults row is added under group 05,
                        ' typed Boolean, with the terminal group as its id, PurchasePriceUpdate as
                        ' its description and DISABLE as its value. An existing row is again left
                        ' as it is.
                        ra = talderexDbsTool.talderexExecuteSQL(("INSERT INTO " & talderexGV.talderexDatabaseName("def", False, "") _
                                                                       & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) " _
                                                                       & "VALUES (" & "'" & "05" & "'" & ", 'Boolean'" _
                                                                       & ", '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(0).Trim) & "'" _
                                                                       & ", '" & "PurchasePriceUpdate" & "'" _
                                                                       & ", '" & "DISABLE" & "'" _
                                                                       & ")" & " ON DUPLICATE KEY UPDATE mautono = mautono"), 0, False)

                        lblMessage_SubHead.Text = cmbUpdate.Text & " - Completed!"

                    Case "Reset Post Sync Flag".ToLower
                        ' The update below runs only if the financial-year table exists in the
                        ' schema.
                        Dim bIsvalid As Boolean = CBool(talderexDbsTool.talderexScalarQueryValue(("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES" _
                           & " WHERE TABLE_SCHEMA = " & "'" & talderexGV.talderexDatabaseName("talderex", False, "") & "' AND " _
                           & "TABLE_NAME = " & "'" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011",
                            "", "TableFinancialYear", "", "") & "'"), False))

                        If bIsvalid Then
                            ' Every row of that table has flddescription set to OPEN. This case
                            ' shows no completion message.
                            ra = talderexDbsTool.talderexExecuteSQL(("UPDATE `" & talderexGV.talderexDatabaseName("talderex", False, "") & "`." _
                            & "`" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011",
                            "", "TableFinancialYear", "", "") & "` " _
                            & "SET `flddescription` = 'OPEN'"), 0, False)
                        End If

                    Case "Terminal Update".ToLower

                        ' The update below requires an fldpending column in the terminal table;
                        ' without it, a warning is shown.
                        Dim bIsvalid As Boolean = CBool(talderexDbsTool.talderexScalarQueryValue(("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS" _
                        & " WHERE TABLE_SCHEMA = " & "'" & talderexGV.talderexDatabaseName("talderex", False, "") & "' AND " _
                        & "TABLE_NAME = " & "'" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0010",
                           "Company", "TableTerminal", "", "") & "'" & "  AND " _
                        & "COLUMN_NAME  = " & "'" & "fldpending" & "'"), False
                        ))

                        If bIsvalid Then
                            Dim dFields As String = String.Empty
                            Dim dGroup As String = String.Empty
                            ' The first field is a comma list of types, and ALL in any case leaves
                            ' the filter empty. For a,b the loop builds fldtype IN ('a', 'b', '
                            ' and then cuts the last three characters, leaving fldtype IN ('a',
                            ' 'b') once the bracket is closed.
                            Dim sType As String = txtValue.Text.Split("|")(0).Trim.Split(",")(0).ToUpper
                            If sType = "ALL" Then
                            Else
                                Dim sFields As String() = txtValue.Text.Split("|")(0).Trim.Split(",")
                                dFields = " fldtype IN ('"
                                For Each sField As String In sFields
                                    dFields = dFields & MySqlHelper.EscapeString(sField.Trim) & "', '"
                                Next
                                dFields = dFields.Substring(0, dFields.Length - 3)
                                dFields &= ")"
                            End If
                            ' The second field filters groups in the same way, so an input of
                            ' ALL|G1,G2|ACTIVE|NO gives fldgroup IN ('G1', 'G2').
                            Dim sGroup As String = txtValue.Text.Split("|")(1).Trim.Split(",")(0).ToUpper
                            If sGroup = "ALL" Then
                            Else
                                Dim sGroups As String() = txtValue.Text.Split("|")(1).Trim.Split(",")
                                dGroup = " fldgroup IN ('"
                                For Each sGroupItem As String In sGroups
                                    dGroup = dGroup & MySqlHelper.EscapeString(sGroupItem.Trim) & "', '"
                                Next
                                dGroup = dGroup.Substring(0, dGroup.Length - 3)
                                dGroup &= ")"
                            End If

                            ' With no filter, the WHERE clause stays empty. With one filter, that
                            ' filter alone forms the clause, and with both they are joined by AND.
                            ' When both fields are ALL, every terminal row is updated.
                            Dim dsqlBuild As String = String.Empty

                            If dFields.Length > 0 Then
                                dsqlBuild = "WHERE " & dFields
                            End If

                            If dGroup.Length > 0 Then
                                If dsqlBuild.Length > 0 Then
                                    dsqlBuild = dsqlBuild & " AND " & dGroup
                                Else
                                    dsqlBuild = "WHERE " & dGroup
                                End If
                            End If

                            ' The third and fourth fields are written to fldstatus and fldpending,
                            ' so the input needs at least four pipe-separated fields.
                            ra = talderexDbsTool.talderexExecuteSQL(("UPDATE `" & talderexGV.talderexDatabaseName("talderex", False, "") & "`." _
                            & "`" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0010",
                           "Company", "TableTerminal", "", "") & "` " _
                           & "SET fldstatus = '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(2).Trim) & "', fldpending = '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(3).Trim) & "' " & dsqlBuild), 0, False)

                            lblMessage_SubHead.Text = cmbUpdate.Text & " - Completed!"
                        Else
                            lblMessage_SubHead.Text = cmbUpdate.Text & " - Verify PENDING Field Exists!"
                        End If

                    Case "Transaction Post/ Cancel Status Update".ToLower
                        Dim _tableName As String = String.Empty
                        Dim _fieldN As String = String.Empty
                        Dim bxists As Boolean = False
                        Dim sDatabaseName As String

                        ' The first two characters of the first field, which is the transaction
                        ' number, select the master table from dlistInfoplus.
                        _tableName = CStr(talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value",
                                                                            txtValue.Text.Split("|")(0).Trim.Substring(0, 2), "", "TableMaster", "", ""))

                        ' The first comma-separated item in mlistDBupdate for that prefix and
                        ' table gives the key column used in the WHERE clause below.
                        Dim sKeyData As String = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Value",
                                                                           txtValue.Text.Split("|")(0).Trim.Substring(0, 2), _tableName, "", "", "").ToString

                        _fieldN = sKeyData.Split(",")(0)

                        ' The schema is chosen by the part of the table name before its first
                        ' underscore. The detail update below uses this same schema.
                        sDatabaseName = talderexGV.talderexDatabaseName(_tableName.Split("_")(0), False, "")

                        bxists = CBool(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS" _
                                                                                   & " WHERE TABLE_SCHEMA = '" & sDatabaseName & "'" _
                                                                                   & " AND TABLE_NAME = '" & _tableName _
                                                                                   & "'  AND COLUMN_NAME  = 'mpost'", False))

                        ' The post status is set only when the master table has an mpost column.
                        ' The value written is the second field, applied to rows whose key column
                        ' equals the full transaction number.
                        If bxists Then
                            ra = talderexDbsTool.talderexExecuteSQL(("UPDATE `" & sDatabaseName & "`" _
                                                       & ".`" & _tableName & "` SET mpost = '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(1).Trim) _
                                                       & "' WHERE " & _fieldN & " = '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(0).Trim) & "'"), 0, False)
                        End If

                        ' The same steps are repeated for the detail table from TableDetail, this
                        ' time using the dpost column.
                        _tableName = CStr(talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value",
                                                                            txtValue.Text.Split("|")(0).Trim.Substring(0, 2), "", "TableDetail", "", ""))

                        _fieldN = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Value",
                                                                           txtValue.Text.Split("|")(0).Trim.Substring(0, 2), _tableName, "", "", "").ToString.Split(",")(0)

                        bxists = CBool(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS" _
                                                                                   & " WHERE TABLE_SCHEMA = '" & sDatabaseName & "'" _
                                                                                   & " AND TABLE_NAME = '" & _tableName _
                                                                                   & "'  AND COLUMN_NAME  = 'dpost'", False))

                        If bxists Then
                            ra = talderexDbsTool.talderexExecuteSQL(("UPDATE `" & sDatabaseName & "`" _
                                                       & ".`" & _tableName & "` SET dpost = '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(1).Trim) _
                                                       & "' WHERE " & _fieldN & " = '" & MySqlHelper.EscapeString(txtValue.Text.Split("|")(0).Trim) & "'"), 0, False)
                        End If

                        ' Completed is shown even when neither table had a post column.
                        lblMessage_SubHead.Text = cmbUpdate.Text & " - Completed!"
                End Select
            End If
        Catch ex As Exception
            ' Failures are passed to talderexErrorHandler rather than being shown in
            ' lblMessage_SubHead.
            renriZaVariables.talderexErrorHandler(ex)

        Finally
            ' Runs after every click, including those that stopped early or failed.
            logWrite(rtbErrorLog, "rtbName")
        End Try

    End Sub

#End Region


End Class
