' Backs a database maintenance form. Choosing an entry in cmbUpdate reshapes the single value
' prompt and its tooltip. The link labels read and write the active log-default row in the "def"
' database, reset client settings after a confirmation, and script trigger drops into a chosen
' folder. productVerify removes orphaned, null and empty rows from the product tables. The
' handlers share the class fields linkClickedStr, cmd, SQLCon and ra. Get Defaults fills the same
' text boxes that Set Defaults later writes back.
Imports renriZa
Imports renriZa.renriZaVariables
Imports MySql.Data.MySqlClient

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shows the value prompt and moves focus to it, then relabels it for the chosen update. The
    ''' label text tells the user the pipe-separated layout to type into the one text box.
    ''' </summary>
    Private Sub cmbUpdate_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbUpdate.SelectedIndexChanged
        Try
            With Me
                .lblValue.Visible = True
                .txtValue.Visible = True
                .txtValue.Select()
                .txtValue.Focus()
                ' The tooltip is cleared first so a hint from an earlier choice does not stay on
                ' the new one; only the two cases below set a new tooltip.
                mdiParentForm.ToolTipMdi.SetToolTip(.txtValue, Nothing)

                ' Both sides are lower-cased, so the match ignores case. For example, "terminal
                ' update" still selects the Terminal Update case.
                Select Case .cmbUpdate.Text.ToLower
                    Case "Resolve Aging Offset".ToLower, _
                         "Update Ledger Detail".ToLower
                        .lblValue.Text = "Transaction No."
                        .txtValue.Text = ""
                    Case "Set Inventory Input VAT".ToLower, _
                         "Set Inventory Output VAT".ToLower
                        .lblValue.Text = "VAT Percentage"
                        ' Prefills 5 so the user can accept it or overwrite it.
                        .txtValue.Text = "5"
                    Case "Terminal Initialize".ToLower
                        .lblValue.Text = "Counter | Branch ID | Product ID | Company ID | Company Name"
                        .txtValue.Text = ""
                    Case "Terminal Update".ToLower
                        .lblValue.Text = "Branch | Counters | Status | Pending"
                        .txtValue.Text = ""
                        mdiParentForm.ToolTipMdi.SetToolTip(.txtValue, String.Concat( _
                                                                  "Branch: ALL Or 0101, 0102", vbCrLf, _
                                                                  "Counters: ALL Or 50, 51, 52", vbCrLf, _
                                                                  "Status: PENDING Or UPDATED", vbCrLf, _
                                                                  "Pending: PARKED Or OPTIONAL_TMLN_1,2 Or FORCE_TMLY_FULL Or UPDATED"))
                    Case "Transaction Post/ Cancel Status Update".ToLower
                        .lblValue.Text = "Transaction Number | Post Status"
                        .txtValue.Text = ""
                        mdiParentForm.ToolTipMdi.SetToolTip(.txtValue, String.Concat( _
                                                                  "Transaction Number: 2050-00000010", vbCrLf, _
                                                                  "Post Status: Post Or Cancel Or Option"))
                    ' Any other text, including an empty selection, hides the prompt entirely.
                    Case Else
                        .lblValue.Visible = False
                        .txtValue.Visible = False
                End Select
            End With
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cleans the product tables in order: master nulls, unit details, features, then the optional
    ''' barcode, part-number and serial tables, then the balance table. It returns True when it
    ''' reaches either early exit or the end. It returns False only when an exception lands in the
    ''' Catch, which also skips every remaining step.
    ''' </summary>
    Public Function productVerify() As Boolean
        Dim chkStatus As Boolean = False

        Try
            Dim dbName As String = talderexGV.talderexDatabaseName("prd", False, "")
            Dim chkBarcode As Boolean = False
            Dim chkPartNo As Boolean = False
            Dim chkSerialno As Boolean = False

            ' The client config file decides which optional tables are cleaned. The match is
            ' exact, so only the value "ENABLE" turns a flag on.
            Dim fList As List(Of talderexRAFiles) = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("client", 2, 2, "", galreniaDictionary("galreniaConfig")))
            If talderexGV.talderexListObject(fList, "=", "Value", "Inventory", "", "", "", "Barcode") = "ENABLE" Then chkBarcode = True
            If talderexGV.talderexListObject(fList, "=", "Value", "Inventory", "", "", "", "PartNumber") = "ENABLE" Then chkPartNo = True
            If talderexGV.talderexListObject(fList, "=", "Value", "Inventory", "", "", "", "SerialNumber") = "ENABLE" Then chkSerialno = True


            ' Every orphan check below treats a row as orphaned when its product id is not among
            ' this master table's fldproductid values.
            Dim tbl As String = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "05", "", "TableMaster", "", "")
            Dim tbl01 As String = Nothing
            Dim tbl02 As String = Nothing
            Dim chkTable As Boolean = False

            ' The column's existence is checked first so that a master table without it is
            ' skipped. Otherwise the failed update would throw, and the Catch would abandon all
            ' later cleanup.
            chkTable = talderexDbsTool.talderexScalarQueryValue("SELECT EXISTS( SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & dbName & "' AND TABLE_NAME = '" & tbl & "' AND COLUMN_NAME = 'fldclbal')", False)
            If chkTable Then ra = talderexDbsTool.talderexExecuteSQL("update `" & dbName & "`.`" & tbl & "` set fldclbal = 0 WHERE fldclbal IS NULL", 0, False)

            chkTable = talderexDbsTool.talderexScalarQueryValue("SELECT EXISTS( SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & dbName & "' AND TABLE_NAME = '" & tbl & "' AND COLUMN_NAME = 'flddtbal')", False)
            If chkTable Then ra = talderexDbsTool.talderexExecuteSQL("update `" & dbName & "`.`" & tbl & "` set flddtbal = 0 WHERE flddtbal IS NULL", 0, False)

            tbl01 = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "05", "", "TableDetail", "", "")
            ' Deletes detail rows whose product no longer exists, then rows with a NULL unit, then
            ' rows with an empty unit. NULL and '' need separate statements because "= ''" never
            ' matches NULL.
            ra = talderexDbsTool.talderexExecuteSQL("delete from `" & dbName & "`.`" & tbl01 & "` where fldunitproductid not in (select fldproductid from `" & dbName & "`.`" & tbl & "`)", 0, False)
            ra = talderexDbsTool.talderexExecuteSQL("delete from `" & dbName & "`.`" & tbl01 & "` where fldunitproductunit IS NULL", 0, False)
            ra = talderexDbsTool.talderexExecuteSQL("delete from `" & dbName & "`.`" & tbl01 & "` where fldunitproductunit = ''", 0, False)

            tbl01 = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "05", "", "TableFeature", "", "")
            ra = talderexDbsTool.talderexExecuteSQL("delete from `" & dbName & "`.`" & tbl01 & "` where fldftrproductid not in (select fldproductid from `" & dbName & "`.`" & tbl & "`)", 0, False)

            ' This step runs after the unit-detail cleanup above on purpose, so barcodes whose
            ' unit row was just deleted are caught by the join below.
            If chkBarcode Then
                tbl01 = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "05", "", "TableDetail", "", "")
                tbl02 = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "05", "", "TableBarcode", "", "")
                ra = talderexDbsTool.talderexExecuteSQL("delete from `" & dbName & "`.`" & tbl02 & "` where fldbcodeproductid not in (select fldproductid from `" & dbName & "`.`" & tbl & "`)", 0, False)
                ' Sets the session's default schema; the next statement still qualifies every
                ' table with dbName.
                ra = talderexDbsTool.talderexExecuteSQL("USE " & dbName, 0, False)
                ' A multi-table delete that removes barcode rows with no detail row matching both
                ' product id and unit. For example, barcode (P1, BOX) with only a detail row (P1,
                ' PCS) gets NULL from the left join and is deleted.
                ra = talderexDbsTool.talderexExecuteSQL("delete det3 from `" & dbName & "`.`" & tbl02 & "` det3 left join `" & dbName & "`.`" & tbl01 & "` det1 on (det1.fldunitproductid = det3.fldbcodeproductid AND det1.fldunitproductunit = det3.fldbcodeunit) where det1.fldunitproductunit IS NULL", 0, False)
            End If

            If chkPartNo Then
                tbl02 = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "05", "", "TablePartno", "", "")
                ra = talderexDbsTool.talderexExecuteSQL("delete from `" & dbName & "`.`" & tbl02 & "` where fldpartnoproductid not in (select fldproductid from `" & dbName & "`.`" & tbl & "`)", 0, False)
            End If

            If chkSerialno Then
                tbl02 = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "05", "", "TableSerialno", "", "")
                ra = talderexDbsTool.talderexExecuteSQL("delete from `" & dbName & "`.`" & tbl02 & "` where fldserialproductid not in (select fldproductid from `" & dbName & "`.`" & tbl & "`)", 0, False)
            End If


            Dim tblBalance As String = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "05", "", "TableBalance", "", "")

            ' No configured balance table counts as success, and the balance step is skipped.
            If tblBalance.Length = 0 Then
                chkStatus = True
                Exit Try
            End If

            ' Here only the table's existence is checked, not its columns. Both updates below then
            ' run unconditionally, so a balance table missing either column raises and the method
            ' returns False.
            Dim chkTableBalance As Boolean = talderexDbsTool.talderexScalarQueryValue("SELECT EXISTS( SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = '" & dbName & "' AND TABLE_NAME = '" & tblBalance & "')", False)

            If Not chkTableBalance Then
                chkStatus = True
                Exit Try
            End If

            ra = talderexDbsTool.talderexExecuteSQL("update `" & dbName & "`.`" & tblBalance & "` set fldclbal = 0 WHERE fldclbal IS NULL", 0, False)
            ra = talderexDbsTool.talderexExecuteSQL("update `" & dbName & "`.`" & tblBalance & "` set flddtbal = 0 WHERE flddtbal IS NULL", 0, False)

            chkStatus = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

        Return chkStatus
    End Function

    ''' <summary>
    ''' In the "SC" version the reset is refused until clientStatus is set. A Yes answer only
    ''' reveals pnlConfirmation and focuses txtConfirm; this handler resets nothing itself. A No
    ''' answer, or closing the box, does nothing.
    ''' </summary>
    Private Sub lnklblClientInitialize_Font_7_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblClientInitialize_Font_7.LinkClicked
        Try
            ' Keeps the control name up to the first underscore. For example,
            ' "lnklblClientInitialize_Font_7" becomes "lnklblClientInitialize", which is then
            ' passed to tcSet.
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_"c)(0)
            tcSet(linkClickedStr)

            Dim cVersion As String = galreniaDictionary("versionName").ToLower

            If cVersion = "SC".ToLower Then
                If Not clientStatus Then
                    lblMessage_SubHead.Text = "Verify Client Status to Proceed"
                    Exit Try
                End If
            End If

            Dim message As String = String.Empty
            Dim BUTTON As MessageBoxButtons = MessageBoxButtons.OK
            message &= "All Client Configurations will be reset to the Default Settings. " & vbCrLf
            message &= vbCrLf
            message &= "You will lose all Configuration data" & vbCrLf
            message &= "once the overwrite is complete." & vbCrLf
            message &= vbCrLf
            message &= "Are you sure, you want to reset to Factory Defaults?" & vbCrLf

            ' Replaces the initial OK, so the warning always asks Yes or No.
            BUTTON = MessageBoxButtons.YesNo
            Dim msgBox As DialogResult = MessageBox.Show(message, galreniaDictionary("messageTitle"), BUTTON, MessageBoxIcon.Warning)

            Select Case msgBox
                Case Windows.Forms.DialogResult.Yes
                    With Me
                        .pnlConfirmation.Visible = True
                        .txtConfirm.Select()
                        .txtConfirm.Focus()
                    End With
                Case Windows.Forms.DialogResult.No
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick a file, starting in the application folder. On OK its full path goes into
    ''' txtToPath and focus moves on to txtSchema.
    ''' </summary>
    Private Sub btnSelectFile_Highlight_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectFile_Highlight.Click
        Try
            Dim OpenFileDialog1 As New OpenFileDialog()
            Dim result As DialogResult

            With OpenFileDialog1
                .Title = "Please Select File to update"
                .InitialDirectory = Application.StartupPath
                result = .ShowDialog()
            End With

            If result = Windows.Forms.DialogResult.OK AndAlso OpenFileDialog1.CheckFileExists Then
                Me.txtToPath.Text = OpenFileDialog1.FileName
                Me.txtSchema.Select()
                Me.txtSchema.Focus()
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the first row flagged logflag = 1 into the log text boxes. The query has no ORDER BY,
    ''' so if several rows are flagged, which one appears is up to the server.
    ''' </summary>
    Private Sub lnklblLogGetDefaults_Font_7_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblLogGetDefaults_Font_7.LinkClicked
        Try
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_"c)(0)

            Dim dTable As DataTable = talderexDbsTool.GetListTable("SELECT * FROM `" & talderexGV.talderexDatabaseName("def", False, "") & "`.`" & talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0044", "", "TableLogDefault", "", "") & "` " & _
                                                              "WHERE logflag = 1", 1, False)
            If dTable IsNot Nothing AndAlso dTable.Rows.Count > 0 Then
                Me.tbLogDBName.Text = dTable.Rows(0).Item("logdb").ToString
                Me.tbLogFlag.Text = dTable.Rows(0).Item("logflag").ToString
                ' The stored values are parsed with CDate and reformatted as "yyyy-MM-dd HH:mm:ss"
                ' and "yyyy-MM-dd". Set Defaults sends these strings back unchanged inside quoted
                ' SQL literals.
                Me.tbLogTimeStamp.Text = Format(CDate(dTable.Rows(0).Item("logtimestamp").ToString), "yyyy-MM-dd HH:mm:ss")
                Me.tbLogCloseDate.Text = Format(CDate(dTable.Rows(0).Item("logclose").ToString), "yyyy-MM-dd")
                Me.tbLogDelete.Text = dTable.Rows(0).Item("logdelete").ToString
            Else
                ' With no flagged row, the boxes keep their previous contents and only a message
                ' is logged.
                rtbWrite("No Active Logs!", True, True, "rtbLog")
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the "def" schema and both log tables exist, then inserts or updates the
    ''' log-default row from the text boxes.
    ''' </summary>
    Private Sub lnklblLogSetDefaults_Font_7_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblLogSetDefaults_Font_7.LinkClicked
        Try
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_"c)(0)

            ' A blank or whitespace-only database name stops here, before any connection is
            ' opened.
            If Trim(tbLogDBName.Text).Length = 0 Then
                rtbWrite("No Database!", True, True, "rtbLog")
                Exit Try
            End If

            Dim dbName As String = talderexGV.talderexDatabaseName("def", False, "")

            ' cmd and SQLCon are class fields; the Catch closes SQLCon if any step fails.
            cmd = New MySqlCommand
            SQLCon = talderexGV.talderexDbsConnection(False)

            SQLCon.Open()
            cmd.Connection = SQLCon

            cmd.CommandType = CommandType.Text
            cmd.CommandText = ""

            ' Changes a server-wide InnoDB setting, which needs sufficient privileges. If it
            ' fails, nothing below is created. The connection is closed and reopened right after.
            cmd.CommandText = "SET GLOBAL innodb_lru_scan_depth=256"
            cmd.ExecuteNonQuery()
            SQLCon.Close()
            SQLCon.Open()

            ' Each statement goes to Me's default member with a label and the SQL text. IF NOT
            ' EXISTS makes repeat clicks harmless.
            ra = Me("CREATE " & dbName & "", "CREATE SCHEMA IF NOT EXISTS " & dbName & "")
            ' logdb is unique, so each database name has at most one row. mautono is also unique
            ' and defaults to 1, so inserting a second, different logdb collides on mautono
            ' instead.
            ra = Me("CREATE `def_0044_log_default`", _
                               "CREATE TABLE IF NOT EXISTS `" & dbName & "`.`def_0044_log_default`" & _
                               " (`mautono` int(11) unsigned NOT NULL DEFAULT '1'," & _
                               " `logdb` varchar(255) NOT NULL DEFAULT ''," & _
                               " `logflag` int(1) unsigned NOT NULL DEFAULT '0'," & _
                               " `logtimestamp` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP," & _
                               " `logclose` date NOT NULL DEFAULT '2000-01-01'," & _
                               " `logdelete` int(1) unsigned NOT NULL DEFAULT '0'," & _
                               " `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP," & _
                               " `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," & _
                               " UNIQUE KEY `mautono_UNIQUE` (`mautono`)," & _
                               " UNIQUE KEY `ind_UNIQUE` (`logdb`) USING BTREE," & _
                               " KEY `ind_flag` (`logflag`) USING BTREE," & _
                               " KEY `ind_timestamp` (`logtimestamp`) USING BTREE," & _
                               " KEY `ind_close` (`logclose`) USING BTREE," & _
                               " KEY `ind_delete` (`logdelete`) USING BTREE" & _
                               " ) ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ra = Me("CREATE `def_0044_log_delete`", _
                                                   "CREATE TABLE IF NOT EXISTS `" & dbName & "`.`def_0044_log_delete`" & _
                                                   " (`mautono` int(11) NOT NULL DEFAULT '1'," & _
                                                   " `flddbname` varchar(100) DEFAULT NULL," & _
                                                   " `fldtblname` varchar(100) DEFAULT NULL," & _
                                                   " `fldid` varchar(25) DEFAULT NULL," & _
                                                   " `fldwhere` varchar(255) DEFAULT NULL," & _
                                                   " `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," & _
                                                   " `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP," & _
                                                   " UNIQUE KEY `mautono_UNIQUE` (`mautono`)," & _
                                                   " UNIQUE KEY `ind_UNIQUE` (`fldwhere`) USING BTREE," & _
                                                   " KEY `ind_dbname` (`flddbname`) USING BTREE," & _
                                                   " KEY `ind_tblname` (`fldtblname`) USING BTREE," & _
                                                   " KEY `ind_id` (`fldid`) USING BTREE" & _
                                                   " ) ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' Val turns the flag and delete boxes into numbers, giving 0 for non-numeric text. The
            ' text fields are escaped. On a key collision only the flag, timestamp, close and
            ' delete columns change; logdb keeps its stored value.
            ra = Me("INSERT `def_0044_log_default`", _
                               "INSERT INTO `" & talderexGV.talderexDatabaseName("def", False, "") & "`.`" & talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0044", "LogDefaults", "TableLogDefault", "", "") & "` " & _
                               "(`logdb`, `logflag`, `logtimestamp`, `logclose`, `logdelete`) " & _
                               "VALUES ('" & MySqlHelper.EscapeString(Trim(tbLogDBName.Text)) & "', '" & Val(Trim(tbLogFlag.Text)) & "', " & _
                                             "'" & MySqlHelper.EscapeString(Trim(tbLogTimeStamp.Text)) & "', '" & MySqlHelper.EscapeString(Trim(tbLogCloseDate.Text)) & "', '" & Val(Trim(tbLogDelete.Text)) & "') " & _
                               "ON DUPLICATE KEY UPDATE logflag = '" & Val(Trim(tbLogFlag.Text)) & "', " & _
                                                       "logtimestamp = '" & MySqlHelper.EscapeString(Trim(tbLogTimeStamp.Text)) & "', " & _
                                                       " logclose = '" & MySqlHelper.EscapeString(Trim(tbLogCloseDate.Text)) & "', logdelete = '" & Val(Trim(tbLogDelete.Text)) & "'")

            cmd = Nothing
            SQLCon.Close()

            rtbWrite("Log Defaults Set!", True, True, "rtbLog")

        Catch ex As Exception
            ' Closes the shared connection before reporting, so a failed run does not leave it
            ' open.
            If SQLCon IsNot Nothing Then SQLCon.Close()
            talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After a folder is chosen, galreniaDatabaseLog writes the trigger-drop scripts into it.
    ''' Refresh repaints rtbLog right away so "Completed!" shows immediately.
    ''' </summary>
    Private Sub lnklblLogDropTrigger_Font_7_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblLogDropTrigger_Font_7.LinkClicked
        Try
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_"c)(0)

            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

                Dim galrenia As New galreniaDatabaseLog
                galrenia.scriptDropLogTriggers(FolderBrowserDialog1.SelectedPath)
                rtbWrite("Completed!", True, True, "rtbLog")
                rtbLog.Refresh()
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

End Class
