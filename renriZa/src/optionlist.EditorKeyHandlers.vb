' Keyboard and focus handlers for the pop-up editors that fill the fldValue cell of the selected
' row in dgvCurrent: a free-text box, master code and barcode boxes, a date picker and a from/to
' period range. Each editor sits on its own panel. Enter or Alt+Left/Right commits the value or
' moves to the next editor, and Escape returns focus to the grid and hides the panel. Code lookups
' run in the Validating handlers, which read the row's fldType to pick a filter for
' talderexDbsTool and put its result in mName. The handlers that touch the grid cells read
' SelectedRows(0), so a grid with no selected row raises an exception, which their Catch blocks
' report.
Imports MySql.Data.MySqlClient
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    Private Sub mText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mText.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' Enter writes the typed text into the fldValue cell of the first selected row
                    ' and returns focus to the grid. The panel is left as it is here.
                    dgvCurrent(dgvCurrent.Columns.Item("fldValue").Index, dgvCurrent.SelectedRows.Item(0).Index).Value = mText.Text
                    dgvCurrent.Focus()
                ' The case value is computed at run time: with Alt held, e.Alt is True (-1 as a
                ' number), so Keys.Left And -1 is Keys.Left. Without Alt it becomes 0, so a plain
                ' Left arrow matches nothing and the text box handles it normally.
                Case Keys.Left And e.Alt
                    dgvCurrent(dgvCurrent.Columns.Item("fldValue").Index, dgvCurrent.SelectedRows.Item(0).Index).Value = mText.Text
                    dgvCurrent.Focus()
                Case Keys.Right And e.Alt
                    dgvCurrent(dgvCurrent.Columns.Item("fldValue").Index, dgvCurrent.SelectedRows.Item(0).Index).Value = mText.Text
                    dgvCurrent.Focus()
                ' Escape leaves the cell unchanged and only hides the text panel.
                Case Keys.Escape
                    dgvCurrent.Focus()
                    pnlText.Visible = False
            End Select

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally


        End Try
    End Sub

    Private Sub mText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mText.LostFocus
        Try
            ' Clears the highlight that marks the text panel as active.
            pnlText.BackColor = DefaultBackColor
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub mcode_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mcode.GotFocus
        Try
            pnlMasterCode.BackColor = Drawing.Color.Silver
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub mcode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mcode.LostFocus
        Try

            ' This also runs when Escape moves focus away, but Escape first restores mcode to the
            ' cell's own value, so that write leaves the cell unchanged.
            dgvCurrent(dgvCurrent.Columns.Item("fldValue").Index, dgvCurrent.SelectedRows.Item(0).Index).Value = mcode.Text
            pnlMasterCode.BackColor = DefaultBackColor
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub mcode_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mcode.Validating
        Try
            ' fldType is a comma-separated descriptor, and only its first part, lowercased, picks
            ' the branch. An example is "MasterType,04_CashBank".
            Dim mMasterType As String = dgvCurrent(dgvCurrent.Columns.Item("fldType").Index, dgvCurrent.SelectedRows.Item(0).Index).Value.ToString
            Dim strWhere As String = String.Empty
            Select Case mMasterType.Split(",")(0).ToLower
                ' The labels are lowercased with ToLower so that the comparison ignores case.
                ' Types not listed in any branch cause no lookup, and mName is left as it was.
                Case "Bank".ToLower
                    strWhere = "fldaccounttype='Bank'"
                    mName.Text = talderexDbsTool(mcode, True, "04", strWhere, False, "CodeList", False, "MID", Nothing)
                Case "Cash".ToLower
                    strWhere = "fldaccounttype='Cash'"
                    mName.Text = talderexDbsTool(mcode, True, "04", strWhere, False, "CodeList", False, "MID", Nothing)
                Case "VAT".ToLower
                    strWhere = "fldaccounttype='VAT'"
                    mName.Text = talderexDbsTool(mcode, True, "04", strWhere, False, "CodeList", False, "MID", Nothing)
                Case "MasterType".ToLower
                    ' For "MasterType,04_CashBank", the second part splits on "_" into type "04"
                    ' and code "CashBank", which gives the Bank-or-Cash filter below.
                    Dim mMasterTypeType As String = mMasterType.Split(",")(1).Split("_")(0).ToString
                    Dim mMasterTypeCode As String = mMasterType.Split(",")(1).Split("_")(1).ToString
                    ' An unrecognised code leaves strWhere empty, so the lookup runs for the type
                    ' with no filter.
                    Select Case mMasterTypeCode.ToLower
                        Case "CashBank".ToLower
                            strWhere = "(fldaccounttype='Bank' OR fldaccounttype='Cash')"
                        Case "Salesman".ToLower
                            strWhere = "fldftrsales = 'ENABLE'"
                        Case "User".ToLower
                            strWhere = "fldftruser = 'ENABLE'"
                    End Select
                    mName.Text = talderexDbsTool(mcode, True, mMasterTypeType, strWhere, False, "CodeList", False, "MID", Nothing)
                ' For these listed types, the whole fldType string is passed through with its
                ' original case and no filter.
                Case "00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "19", "37", "38", "65", "a1", "a2", "a3", "a4", "a5", "a6", "a7", "a8", "a9", "b1", "b2", "b3", "b4", "b5", "b6", "b7", "c1", "c2", "j3", "j5", "j7", "w1", "Ledger01".ToLower, "Ledger02".ToLower, "Ledger03".ToLower, "Ledger04".ToLower
                    mName.Text = talderexDbsTool(mcode, True, mMasterType, "", False, "CodeList", False, "MID", Nothing)
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub bcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bCode.KeyDown
        Try

            ' Resets validation on every key, so an Escape earlier in the session does not keep
            ' the next lookup from running.
            bCode.CausesValidation = True
            Select Case e.KeyCode
                Case Keys.Enter
                    mcode.Focus()
                Case Keys.Left And e.Alt
                    cmbCodeType.Focus()
                Case Keys.Right And e.Alt
                    mcode.Focus()
                Case Keys.Escape
                    ' Escape discards both the barcode and the master code before leaving.
                    bCode.Text = String.Empty
                    mcode.Text = String.Empty
                    bCode.CausesValidation = False
                    dgvCurrent.Focus()
                    pnlMasterCode.Visible = False
            End Select

        Catch ex As Exception
            ' Unlike the other editors, this handler reports errors in a message box instead of
            ' passing them to talderexErrorHandler.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub bcode_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles bCode.Validating
        Try
            Dim mMasterType As String = dgvCurrent(dgvCurrent.Columns.Item("fldType").Index, dgvCurrent.SelectedRows.Item(0).Index).Value.ToString
            ' Looks up the barcode with type "05" and the product view, using the code type chosen
            ' in cmbCodeType.
            Dim MaterialDt As DataTable = talderexDbsTool(bCode, True, "05", "", True, "CodeListProduct", True, cmbCodeType.Text, Nothing)
            ' A table that is Nothing or has no rows leaves all three boxes unchanged. Otherwise
            ' only the first row is used.
            If MaterialDt IsNot Nothing Then
                If MaterialDt.Rows.Count > 0 Then
                    ' The barcode box is overwritten with fldrefid, and the product id and name
                    ' are filled in beside it.
                    bCode.Text = MaterialDt.Rows(0).Item("fldrefid").ToString
                    mcode.Text = MaterialDt.Rows(0).Item("fldproductid").ToString
                    mName.Text = MaterialDt.Rows(0).Item("fldproductname").ToString
                End If
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub mcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mcode.KeyDown
        Try

            ' Same pattern as bCode: Escape disables validation before moving focus, so the
            ' restored code is not looked up.
            mcode.CausesValidation = True
            Select Case e.KeyCode
                Case Keys.Enter
                    dgvCurrent.Focus()
                Case Keys.Left And e.Alt
                    dgvCurrent.Focus()
                Case Keys.Right And e.Alt
                    dgvCurrent.Focus()
                Case Keys.Escape
                    ' Escape puts back the cell's stored value. Convert.ToString turns a DBNull or
                    ' Nothing cell into an empty string instead of throwing.
                    mcode.Text = Convert.ToString(dgvCurrent(dgvCurrent.Columns.Item("fldValue").Index, dgvCurrent.SelectedRows.Item(0).Index).Value)
                    mcode.CausesValidation = False
                    dgvCurrent.Focus()
                    pnlMasterCode.Visible = False
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub fromDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles fromDate.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' From the start date, Enter and Alt+arrows go on to the end date. Nothing is
                    ' written to the grid until Enter is pressed on cmbPeriod.
                    toDate.Focus()
                Case Keys.Left And e.Alt
                    toDate.Focus()
                Case Keys.Right And e.Alt
                    toDate.Focus()
                ' F11 cycles the period list. With four items, index 1 goes to 2 and index 3 wraps
                ' to 0. With no selection, index -1 goes to 0.
                Case Keys.F11
                    If cmbPeriod.SelectedIndex < cmbPeriod.Items.Count - 1 Then
                        cmbPeriod.SelectedIndex = cmbPeriod.SelectedIndex + 1
                    Else
                        cmbPeriod.SelectedIndex = 0
                    End If
                Case Keys.Escape
                    dgvCurrent.Focus()
                    pnlPeriod.Visible = False
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub toDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles toDate.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' The end date is the last field of the period editor, so every commit key
                    ' here returns to the grid.
                    dgvCurrent.Focus()
                Case Keys.Left And e.Alt
                    dgvCurrent.Focus()
                Case Keys.Right And e.Alt
                    dgvCurrent.Focus()
                Case Keys.F11
                    ' This is the same F11 period cycling as in fromDate, so the preset can be
                    ' changed from either date box.
                    If cmbPeriod.SelectedIndex < cmbPeriod.Items.Count - 1 Then
                        cmbPeriod.SelectedIndex = cmbPeriod.SelectedIndex + 1
                    Else
                        cmbPeriod.SelectedIndex = 0
                    End If
                Case Keys.Escape
                    dgvCurrent.Focus()
                    pnlPeriod.Visible = False
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub dtpDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpDate.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' The single date picker writes nothing itself here. Enter and Alt+arrows only
                    ' return focus to the grid.
                    dgvCurrent.Focus()
                Case Keys.Left And e.Alt
                    dgvCurrent.Focus()
                Case Keys.Right And e.Alt
                    dgvCurrent.Focus()
                Case Keys.Escape
                    dgvCurrent.Focus()
                    ' Escape hides the date panel after focus has moved back to the grid.
                    pnlDate.Visible = False
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub cmbPeriod_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbPeriod.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' The period is stored as one string, "<from> TO <to>", made from the two
                    ' pickers' displayed text, so its format follows their display format.
                    dgvCurrent(dgvCurrent.Columns.Item("fldValue").Index, dgvCurrent.SelectedRows.Item(0).Index).Value = fromDate.Text + " TO " + toDate.Text
                    dgvCurrent.Focus()
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
End Class
