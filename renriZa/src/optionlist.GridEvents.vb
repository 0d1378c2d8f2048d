' Keyboard, focus and selection handlers for the option editor's two grids: dgvCurrent holds one
' row per setting, and dgvOptions lists the choices for the selected row. Enter on a setting row
' moves focus to the editor that suits the row's fldType. The chosen value is copied back from
' dgvOptions when that grid loses focus. Enter handlers store the current cell in
' CurrentcelWasEndEdit or OptionscelWasEndEdit, and the matching SelectionChanged handler reads it
' to undo the grid's own move down a row. Closing by Escape or the exit button can save, can
' update galreniaDictionary for group 0011, and then hides the control and gives focus back to
' mActiveControl.
Imports MySql.Data.MySqlClient
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    Private Sub dgvCurrent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvCurrent.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' Stored before any focus change so that dgvCurrent_SelectionChanged can move
                    ' back to this cell after Enter has moved the selection down a row.
                    CurrentcelWasEndEdit = dgvCurrent.CurrentCell
                    ' Mono: Return moves the selection down after the SelectionChanged handler has put
                    ' the cell back, so the cell is kept until the key has been handled.
                    If Not Type.GetType("Mono.Runtime") Is Nothing Then BeginInvoke(Sub() CurrentcelWasEndEdit = Nothing)
                    Dim gType As String
                    ' The type is lowercased here and every Case label below is lowercase, so the
                    ' match ignores case. Only the text before the first comma picks the branch;
                    ' for example "options,abc" is treated as "options".
                    gType = dgvCurrent(dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows(0).Index).Value.ToString.ToLower

                    Select Case gType.Split(",")(0).ToLower
                        ' Focusing dgvOptions lets the user pick a value there; Enter in that grid
                        ' returns focus here, and its LostFocus handler writes the pick into
                        ' fldValue.
                        Case "Options".ToLower
                            dgvOptions.Focus()
                        Case "Boolean".ToLower
                            Dim bOption As String
                            bOption = dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value.ToString

                            ' Only the exact text "ENABLE" becomes "DISABLE". Any other value,
                            ' including a blank one, becomes "ENABLE".
                            If bOption = "ENABLE" Then
                                dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = "DISABLE"
                            Else
                                dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = "ENABLE"
                            End If
                        Case "00", "01", "02", "03", "04", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "19", "37", "38", "65", "a1", "a2", "a3", "a4", "a5", "a6", "a7", "a8",
                              "a9", "b1", "b2", "b3", "b4", "b5", "b6", "b7", "c1", "c2", "j3", "j5", "j7", "w1", "0106", "Bank".ToLower, "Cash".ToLower, "VAT".ToLower, "Ledger01".ToLower, "Ledger02".ToLower, "Ledger03".ToLower, "Ledger04".ToLower, "MasterType".ToLower
                            mcode.Focus()
                        Case "05"
                            bCode.Focus()
                        Case "Text".ToLower
                            mText.Focus()
                        Case "Period".ToLower
                            fromDate.Focus()
                        Case "Date".ToLower
                            dtpDate.Focus()

                    End Select
                ' e.Alt is a Boolean, so the case value is Keys.Right when Alt is held and
                ' Keys.None when it is not. A plain arrow key without Alt does not reach this
                ' branch.
                Case e.Alt And Keys.Right
                    dgvOptions.Focus()
                Case e.Alt And Keys.Left
                    dgvOptions.Focus()
                Case Keys.Escape
                    ' The first Escape only closes an open options list. A later Escape saves if
                    ' needed and closes the whole control.
                    If dgvOptions.Visible = True Then
                        dgvOptions.Visible = False
                    Else
                        If tscbRetain.Text.ToLower = "yes" Then
                            ' Only the text before the first "-" of groupString is tested. For
                            ' example, "0012-Anything" goes to saveData, and a group not listed
                            ' goes to saveCurrent.
                            Select Case groupString.Split("-")(0)
                                Case "0010", "0012", "0013", "0014", "0015", "0016", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600"
                                    saveData()
                                Case Else
                                    saveCurrent()
                            End Select

                            ' Same working-year update as the exit button; keep the two in step.
                            Select Case groupString.Split("-")(0)
                                Case "0011"
                                    ' For group 0011 the year is always read from the first row of
                                    ' dgvCurrent.
                                    galreniaDictionary("financialYear") = dgvCurrent.Rows(0).Cells("fldvalue").Value
                                    Select Case galreniaDictionary("financialYear").ToLower
                                        Case "Current Year".ToLower
                                            galreniaDictionary("databaseYear") = "talderex_curr"
                                        Case Else
                                            ' The value is built from the first three letters,
                                            ' lowercased, then "_", then the second word. For
                                            ' example, "Abc 123" gives "abc_123". A value shorter
                                            ' than three characters or with no space throws here,
                                            ' and the catch below handles it.
                                            galreniaDictionary("databaseYear") = galreniaDictionary("financialYear").Substring(0, 3).ToLower & "_" & galreniaDictionary("financialYear").Split(" ")(1).Trim
                                    End Select
                            End Select
                        End If

                        ' The control is hidden before focus is given back. A grid cell cannot
                        ' take focus by itself, so the next lines focus its grid and then make it
                        ' the current cell.
                        Me.Visible = False

                        If TypeOf mActiveControl Is Control Then
                            mActiveControl.Focus()
                        ElseIf TypeOf mActiveControl Is DataGridViewCell Then
                            mActiveControl.DataGridView.Focus()
                            mActiveControl.DataGridView.CurrentCell = mActiveControl
                        End If
                    End If
                Case Else
            End Select
        Catch ex As Exception
            ' No handler here rethrows, so a failure partway through leaves the grids in whatever
            ' state they had reached.
            talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

    Private Sub dgvCurrent_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvCurrent.SelectionChanged
        Try
            'the following is a workaround to stop the datagridview staying on a value under EDIT after the    END    key has been pressed
            ' Cleared after one use (under Mono once Return has been handled) so later selection
            ' changes are not pulled back to the old cell; setting the cell raises SelectionChanged again.
            Dim wasEndEdit As DataGridViewCell = CurrentcelWasEndEdit
            If Type.GetType("Mono.Runtime") Is Nothing Then CurrentcelWasEndEdit = Nothing
            ' Mono: a new DataSource first clears the current cell and raises SelectionChanged while
            ' the old rows are still there; a cell kept from an Enter on the last row is not put back then.
            ' Putting the cell back selects its row, which Mono's Return leaves selected only last.
            If Not wasEndEdit Is Nothing AndAlso Not dgvCurrent.CurrentCell Is Nothing AndAlso
               (dgvCurrent.SelectedRows.Count = 0 OrElse Not dgvCurrent.SelectedRows(0) Is wasEndEdit.OwningRow) Then Me.dgvCurrent.CurrentCell = wasEndEdit
            If dgvCurrent.SelectedRows.Count > 0 Then
                ' This stays True except in the one case below, where the selected row's list is
                ' not refreshed.
                Dim varFound As Boolean = True

                Select Case groupString.ToLower
                    Case "0417-Consolidated".ToLower, "0417-Statement".ToLower
                        Select Case Me.menuSpecOf.ToLower
                            Case "VAT Accounts".ToLower
                                Select Case dgvCurrent.SelectedRows(0).Cells("fldId").Value.ToString.ToLower
                                    Case "Filter_cod".ToLower
                                        varFound = False
                                End Select
                        End Select
                End Select


                If varFound Then
                    ' The selected row's raw fldType value, not the lowercased one, is passed to
                    ' populateListd on every change of selection.
                    populateListd(dgvCurrent(dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows(0).Index).Value)
                End If
            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub dgvCurrent_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvCurrent.GotFocus
        Try
            ' Together with the LostFocus handlers, the silver background shows which grid has
            ' focus.
            dgvCurrent.BackgroundColor = Color.Silver
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub dgvOptions_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvOptions.GotFocus
        Try
            dgvOptions.BackgroundColor = Color.Silver
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

    Private Sub dgvOptions_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvOptions.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' Stored so dgvOptions_SelectionChanged can move back to this cell after Enter
                    ' has moved the selection down a row.
                    OptionscelWasEndEdit = dgvOptions.CurrentCell
                    ' Moving focus to dgvCurrent raises dgvOptions.LostFocus, and that handler
                    ' copies the chosen value into the setting row.
                    dgvCurrent.Focus()
                Case e.Alt And Keys.Left
                    dgvCurrent.Focus()
                Case e.Alt And Keys.Right
                    dgvCurrent.Focus()
                Case Keys.Escape
                    ' Focus moves before the list is hidden, so LostFocus still runs and copies
                    ' the highlighted option on Escape too.
                    dgvCurrent.Focus()
                    dgvOptions.Visible = False
                Case Else
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

    Private Sub dgvCurrent_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvCurrent.LostFocus
        Try
            dgvCurrent.BackgroundColor = Control.DefaultBackColor
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

    Private Sub dgvOptions_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvOptions.LostFocus
        Try
            ' The value goes into the fldValue column of the row selected in dgvCurrent. If either
            ' grid has no selected row, indexing SelectedRows(0) throws and the catch handles it.
            dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = dgvOptions(dgvOptions.Columns("fldValue").Index, dgvOptions.SelectedRows(0).Index).Value
            dgvOptions.BackgroundColor = Control.DefaultBackColor
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

    Private Sub dgvOptions_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvOptions.SelectionChanged
        Try
            'the following is a workaround to stop the datagridview staying on a value under EDIT after the    END    key has been pressed
            ' Cleared before the cell is set again: Mono raises SelectionChanged for it once more.
            Dim wasEndEdit As DataGridViewCell = OptionscelWasEndEdit
            OptionscelWasEndEdit = Nothing
            ' Mono: a new DataSource first clears the current cell and raises SelectionChanged while
            ' the old rows are still there; a cell kept from an Enter on the last row is not put back then.
            If Not wasEndEdit Is Nothing AndAlso Not dgvOptions.CurrentCell Is Nothing Then Me.dgvOptions.CurrentCell = wasEndEdit
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

    Private Sub tsbExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbExit.Click
        Try
            ' The retain choice is compared as lowercase text, so "Yes" and "YES" also save.
            If tscbRetain.Text.ToLower = "yes" Then
                Select Case groupString.Split("-")(0)
                    Case "0010", "0012", "0013", "0014", "0015", "0016", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600"
                        saveData()
                    Case Else
                        saveCurrent()

                End Select
            End If

            ' This runs even when tscbRetain is not "yes", so group 0011 updates the working year
            ' whether or not the data was saved.
            Select Case groupString.Split("-")(0)
                Case "0011"
                    galreniaDictionary("financialYear") = dgvCurrent.Rows(0).Cells("fldvalue").Value
                    Select Case galreniaDictionary("financialYear").ToLower
                        Case "Current Year".ToLower
                            galreniaDictionary("databaseYear") = "talderex_curr"
                        Case Else
                            galreniaDictionary("databaseYear") = galreniaDictionary("financialYear").Substring(0, 3).ToLower & "_" & galreniaDictionary("financialYear").Split(" ")(1).Trim
                    End Select
            End Select

            Me.Visible = False

            If TypeOf mActiveControl Is Control Then
                mActiveControl.Focus()
            ElseIf TypeOf mActiveControl Is DataGridViewCell Then
                mActiveControl.DataGridView.Focus()
                mActiveControl.DataGridView.CurrentCell = mActiveControl
            End If
            ' Only the exit button sets this flag. Closing with Escape in dgvCurrent_KeyDown
            ' leaves it as it was.
            varChanged = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub mText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mText.GotFocus
        Try
            ' Only the panel around mText changes colour on focus, and no handler here puts it
            ' back.
            pnlText.BackColor = Color.Silver
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

End Class
