' Implements a query workbench on the form. It keeps the table and schema grids' check boxes in
' step with the `tblyn` flag of a working `schemaTables` table, gates actions behind a
' confirmation panel opened from link labels, and runs either a generated INFORMATION_SCHEMA query
' or free SQL text. The shared `linkClickedStr` holds the prefix of the last clicked link label's
' name. The grid handlers read it to decide whether a check change is written to the database, so
' a link click must set it before those handlers act. Results of executed statements land in `ra`.
Imports renriZa.renriZaVariables

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Escapes backslashes, then doubles single quotes, so a value can sit inside a quoted SQL
    ''' literal; for example O'Brien\x becomes O''Brien\\x.
    ''' </summary>
    Private Function sqlEsc(value As Object) As String
        Return Convert.ToString(value).Replace("\", "\\").Replace("'", "''")
    End Function

    Private Sub dgvTable_ColumnHeaderMouseDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvTable.ColumnHeaderMouseDoubleClick
        Try
            ' With no rows there is nothing to toggle.
            If dgvTable.RowCount = 0 Then Exit Sub

            ' Only a double click on the header of the `chkBoxT` check-box column toggles all
            ' rows; other headers are ignored.
            If Not dgvTable.Columns.Item("chkBoxT").Index = e.ColumnIndex Then Exit Sub

            If Not dgvTable.CurrentCell Is Nothing Then
                dgvTable.CurrentCell.Selected = False
            End If
            ' In the dump, workbench and log modes each row change is also persisted to
            ' `schemaTables`; in restore and execute-script modes only the grid values change.
            Select Case linkClickedStr.ToLower
                Case "lnklblDump".ToLower,
                    "lnklblWB".ToLower,
                    "lnklblLogSettings".ToLower,
                    "lnklblLogCreateDb".ToLower,
                    "lnklblLogGetDefaults".ToLower,
                    "lnklblLogSetDefaults".ToLower,
                    "lnklblLogTrigger".ToLower,
                    "lnklblLogDropTrigger".ToLower,
                    "lnklblLogBlockTrigger".ToLower
                    dgvSchema.Focus()
                    ' A left double click ticks every row and a right double click unticks every
                    ' row; other buttons do nothing.
                    Select Case e.Button
                        Case MouseButtons.Left
                            For Each gRow As DataGridViewRow In dgvTable.Rows
                                gRow.Cells.Item("chkBoxT").Value = True
                                ' One UPDATE per row, matched on both table name and schema,
                                ' because the same table name can exist in several schemas.
                                ra = talderexDbsTool.talderexExecuteSQL(String.Concat("UPDATE ", talderexGV.talderexDatabaseName("tmp", False, ""), ".schemaTables SET `tblyn` = 1 ",
                                                                            "WHERE `tblname` = '", sqlEsc(gRow.Cells.Item("tblname").Value), "' AND",
                                                                            "`tblschema` = '", sqlEsc(gRow.Cells.Item("tblschema").Value), "'"), 0, False)
                            Next
                        Case MouseButtons.Right
                            For Each gRow As DataGridViewRow In dgvTable.Rows
                                gRow.Cells.Item("chkBoxT").Value = False
                                ra = talderexDbsTool.talderexExecuteSQL(String.Concat("UPDATE ", talderexGV.talderexDatabaseName("tmp", False, ""), ".schemaTables SET `tblyn` = 0 ",
                                                                            "WHERE `tblname` = '", sqlEsc(gRow.Cells.Item("tblname").Value), "' AND",
                                                                            "`tblschema` = '", sqlEsc(gRow.Cells.Item("tblschema").Value), "'"), 0, False)
                            Next
                    End Select
                ' Restore and execute-script modes touch no database rows here, and focus returns
                ' to the confirmation text box.
                Case "lnklblRestore".ToLower,
                    "lnklblExecuteScript".ToLower
                    txtConfirm.Select()
                    txtConfirm.Focus()
                    Select Case e.Button
                        Case MouseButtons.Left
                            For Each gRow As DataGridViewRow In dgvTable.Rows
                                gRow.Cells.Item("chkBoxT").Value = True
                            Next
                        Case MouseButtons.Right
                            For Each gRow As DataGridViewRow In dgvTable.Rows
                                gRow.Cells.Item("chkBoxT").Value = False
                            Next
                    End Select
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ' Mono: a click on a check box raises no CurrentCellDirtyStateChanged, only CellContentClick.
    Private Sub dgvSchema_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles dgvSchema.CurrentCellDirtyStateChanged, dgvSchema.CellContentClick
        Try
            With dgvSchema
                ' Only check-box cells matter; clicks or edits in other columns fall through with
                ' no database write.
                If TypeOf (.CurrentCell) Is DataGridViewCheckBoxCell Then
                    ' Committing the edit first makes `CurrentCell.Value` hold the new tick state
                    ' rather than the value from before the click.
                    .EndEdit()
                    If CBool(.CurrentCell.Value) = True Then
                        ' Ticking a schema sets tblyn for every table of that schema in the
                        ' working table; the schema's tables are listed again after.
                        ra = talderexDbsTool.talderexExecuteSQL(String.Concat("UPDATE ", talderexGV.talderexDatabaseName("tmp", False, ""), ".schemaTables ",
                                                                    "SET `tblyn` = 1 WHERE `tblschema` = '", sqlEsc(.CurrentRow.Cells.Item("tblschema").Value), "'"), 0, False)
                    Else
                        ra = talderexDbsTool.talderexExecuteSQL(String.Concat("UPDATE ", talderexGV.talderexDatabaseName("tmp", False, ""), ".schemaTables ",
                                                                    "SET `tblyn` = 0 WHERE `tblschema` = '", sqlEsc(.CurrentRow.Cells.Item("tblschema").Value), "'"), 0, False)
                    End If
                    ' Passes row and column 0, 0 regardless of which row was clicked. Where both
                    ' handled events fire for one click, the body runs twice and the second pass
                    ' writes the same `tblyn` value again.
                    dgvSchema_CellContentClick(sender, New DataGridViewCellEventArgs(0, 0))
                End If
            End With
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ' Mono: a click on a check box raises no CurrentCellDirtyStateChanged, only CellContentClick.
    Private Sub dgvTable_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles dgvTable.CurrentCellDirtyStateChanged, dgvTable.CellContentClick
        Try
            ' Ticks in `dgvTable` reach `schemaTables` only in these modes; in other modes the
            ' change stays in the grid.
            Select Case linkClickedStr.ToLower
                Case "lnklblDump".ToLower,
                    "lnklblWB".ToLower,
                    "lnklblLogSettings".ToLower,
                    "lnklblLogCreateDb".ToLower,
                    "lnklblLogGetDefaults".ToLower,
                    "lnklblLogSetDefaults".ToLower,
                    "lnklblLogTrigger".ToLower,
                    "lnklblLogDropTrigger".ToLower,
                    "lnklblLogBlockTrigger".ToLower
                    With dgvTable
                        If TypeOf (.CurrentCell) Is DataGridViewCheckBoxCell Then
                            .EndEdit()
                            ' Writes the committed tick state for the current row's table and
                            ' schema pair only, unlike the schema grid, which updates every table
                            ' of the schema.
                            If CBool(.CurrentCell.Value) Then
                                ra = talderexDbsTool.talderexExecuteSQL(String.Concat("UPDATE ", talderexGV.talderexDatabaseName("tmp", False, ""), ".schemaTables ",
                                                                            "SET `tblyn` = 1 WHERE `tblname` = '", sqlEsc(.CurrentRow.Cells.Item("tblname").Value), "' AND",
                                                                            "`tblschema` = '", sqlEsc(.CurrentRow.Cells.Item("tblschema").Value), "'"), 0, False)
                            Else
                                ra = talderexDbsTool.talderexExecuteSQL(String.Concat("UPDATE ", talderexGV.talderexDatabaseName("tmp", False, ""), ".schemaTables ",
                                                                            "SET `tblyn` = 0 WHERE `tblname` = '", sqlEsc(.CurrentRow.Cells.Item("tblname").Value), "' AND",
                                                                            "`tblschema` = '", sqlEsc(.CurrentRow.Cells.Item("tblschema").Value), "'"), 0, False)
                            End If
                        End If
                    End With
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub linklblStructure_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblStructure_Font_7.LinkClicked,
        lnklblStructure1_Font_7.LinkClicked
        Try
            ' While the confirmation panel is showing, further structure link clicks are ignored
            ' until Escape hides it.
            If pnlConfirmation.Visible Then Exit Sub

            ' Keeps the part of the control name before the first underscore, so
            ' lnklblStructure_Font_7 gives lnklblStructure and lnklblStructure1_Font_7 gives
            ' lnklblStructure1; that key drives `tcSet` and the grid handlers.
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
            Call tcSet(linkClickedStr)

            tcTop.SelectedIndex = tcTop.TabPages.IndexOf(tptOther)

            ' If `defVariables` reports failure, the panel stays hidden and no confirmation is
            ' requested.
            If Not defVariables() Then Exit Sub

            pnlConfirmation.Visible = True
            txtConfirm.Select()
            txtConfirm.Focus()
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub txtConfirm_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtConfirm.KeyUp
        Try
            ' Escape hides the confirmation panel, which lets the structure links be clicked
            ' again; other keys are ignored.
            Select Case e.KeyCode
                Case Keys.Escape
                    pnlConfirmation.Visible = False
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub lnklblWB_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblWB_Font_7.LinkClicked
        Try
            ' Reuses the dump link's handler with a link spanning the whole text of the clicked
            ' label, then overrides the mode. `sender.Text` is resolved at run time because
            ' `sender` is typed as Object.
            Call lnklblDump_LinkClicked(lnklblDump_Font_7, New System.Windows.Forms.LinkLabelLinkClickedEventArgs(New _
                        LinkLabel.Link(0, CInt(sender.Text.Length))))
            ' Setting the key after the dump handler runs leaves `linkClickedStr` as lnklblWB,
            ' which the grid handlers treat like dump mode.
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
            Call tcSet(linkClickedStr)
            ' Switches the query type to free text so `btnGo` runs the contents of `rtbQuery`.
            cmbType.SelectedItem = "QRY"
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        Try
            txtSchema.Text = ""
            txtTable.Text = ""
            rtbQuery.Text = ""
            rtbValue.Text = ""
            lblMessage_SubHead.Text = ""
            ' Shows the data grid again along with emptying the inputs and the message.
            dgvData.Visible = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub btnGo_Click(sender As System.Object, e As System.EventArgs) Handles btnGo.Click
        Try
            Dim tboQuery As DataTable
            Dim sqlQuery As String
            ' NONE marks a generated query; it and SELECT both go through `GetListTable`, while
            ' any other keyword is executed as a statement.
            Dim sqlKword As String = "NONE"

            dgvData.DataSource = Nothing
            lblMessage_SubHead.Text = ""

            ' QRY needs no input, RTN needs only a schema, and every other type needs a table
            ' name; the schema box is not checked for those. For example, STR with an empty table
            ' box returns silently with the grid already cleared.
            Select Case cmbType.Text.ToLower
                Case "QRY".ToLower
                Case "RTN".ToLower
                    If txtSchema.Text = String.Empty Then
                        Exit Sub
                    End If
                Case Else
                    If txtTable.Text = String.Empty Then
                        Exit Sub
                    End If
            End Select

            ' A type matched by no case below leaves the query empty.
            sqlQuery = String.Empty
            Select Case cmbType.Text.ToLower
                Case "IND".ToLower
                    ' ORDER BY NULL asks MySQL not to sort, so index rows come in the server's
                    ' order.
                    sqlQuery = String.Concat("SELECT INDEX_NAME, SEQ_IN_INDEX, COLUMN_NAME, NON_UNIQUE, NULLABLE, INDEX_TYPE, ",
                                            "TABLE_SCHEMA, TABLE_NAME ", _
                                            "FROM INFORMATION_SCHEMA.STATISTICS ", _
                                            "WHERE TABLE_SCHEMA = '", sqlEsc(txtSchema.Text), "' AND TABLE_NAME = '", sqlEsc(txtTable.Text), "' ", _
                                            "ORDER BY NULL")
                Case "PRT".ToLower
                    ' Treats `PARTITION_DESCRIPTION` as a day number and shows it as a day, month
                    ' and year date.
                    sqlQuery = String.Concat("SELECT PARTITION_ORDINAL_POSITION, PARTITION_NAME, PARTITION_EXPRESSION, ",
                                            "DATE_FORMAT(FROM_DAYS(PARTITION_DESCRIPTION), '%d %m %Y') PARTITION_DESCRIPTION, ",
                                            "TABLE_SCHEMA, TABLE_NAME ",
                                            "FROM INFORMATION_SCHEMA.PARTITIONS ",
                                            "WHERE TABLE_SCHEMA = '", sqlEsc(txtSchema.Text), "' AND TABLE_NAME = '", sqlEsc(txtTable.Text), "' ",
                                            "ORDER BY PARTITION_ORDINAL_POSITION")
                Case "QRY".ToLower
                    sqlQuery = rtbQuery.Text
                    ' The keyword is the text before the first space, upper-cased: "select * from
                    ' t" gives SELECT, while "SELECT" followed directly by a line break, or text
                    ' with a leading space, gives no SELECT match and takes the execute path.
                    sqlKword = rtbQuery.Text.Split(" ")(0).ToUpper
                Case "RTN".ToLower
                    sqlQuery = String.Concat("SELECT ROUTINE_NAME, ROUTINE_SCHEMA ",
                                               "FROM INFORMATION_SCHEMA.ROUTINES ",
                                               "WHERE ROUTINE_SCHEMA = '", sqlEsc(txtSchema.Text), "' ",
                                               "ORDER BY NULL")
                Case "STR".ToLower
                    sqlQuery = String.Concat("SELECT COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, ",
                                              "COLUMN_TYPE, COLUMN_DEFAULT, IS_NULLABLE, COLUMN_KEY, ",
                                              "EXTRA,TABLE_SCHEMA, TABLE_NAME ",
                                              "FROM INFORMATION_SCHEMA.COLUMNS ",
                                              "WHERE TABLE_SCHEMA = '", sqlEsc(txtSchema.Text), "' AND TABLE_NAME = '", sqlEsc(txtTable.Text), "' ",
                                              "ORDER BY ORDINAL_POSITION")
                Case "TRG".ToLower
                    sqlQuery = String.Concat("SELECT TRIGGER_NAME, EVENT_MANIPULATION, ACTION_TIMING, ",
                                                "EVENT_OBJECT_SCHEMA, EVENT_OBJECT_TABLE ",
                                                "FROM INFORMATION_SCHEMA.TRIGGERS ",
                                                "WHERE EVENT_OBJECT_SCHEMA = '", sqlEsc(txtSchema.Text), "' AND EVENT_OBJECT_TABLE = '", sqlEsc(txtTable.Text), "' ",
                                                "ORDER BY EVENT_MANIPULATION")
            End Select

            Select Case sqlKword
                Case "NONE",
                    "SELECT"
                    tboQuery = talderexDbsTool.GetListTable(sqlQuery, 1, False)
                    ' A null table or zero rows both show "No Records!" and leave the grid without
                    ' a data source.
                    If Not tboQuery Is Nothing AndAlso tboQuery.Rows.Count > 0 Then
                        dgvData.DataSource = tboQuery
                        ' Brings the data tab forward only when rows were returned.
                        tcBottom.SelectedIndex = tcBottom.TabPages.IndexOf(tpbData)
                    Else
                        lblMessage_SubHead.Text = "No Records!"
                    End If
                Case Else
                    ' An empty query is skipped here, so nothing is executed and no message is
                    ' shown.
                    If Not sqlQuery = String.Empty Then
                        ra = talderexDbsTool.talderexExecuteSQL(sqlQuery, 0, False)
                        ' The message is set after the call returns, whatever count `ra` holds; an
                        ' exception skips it and goes to the error handler.
                        lblMessage_SubHead.Text = "Executed!"
                    End If
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
End Class
