' Builds the option panel's two grids and the code-type choices, then loads the detail list for
' the selected row. Everything happens inside the initializeMCL property getter. It binds the
' current-values grid to the list for groupString and idString, and reads the first selected row's
' fldId, or else row 0's. That id filters the second, hidden grid of optional values. Any
' exception goes to the shared error handler, and the getter returns False instead of True.
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Reading this property performs the whole setup, so each read rebinds the grids and appends
    ''' combo items again.
    ''' </summary>
    Public ReadOnly Property initializeMCL() As Boolean
        Get
            Try
                tsbCaption.Text = "Ralviria"
                'Main Option_Panel:

                'Location:
                pnlMasterCode.Location = New Point(0, Me.Height - 170)
                pnlMasterCode.Size = New Point(Me.Width, Me.Height - 460)

                'Middle Current List _DataGridView
                Dim Master_List As List(Of talderexRAFiles) = talderexGV.talderexListObject(mlist, "=", "List", groupString, idString)
                With dgvCurrent
                    .Location = New Point(0, 26)
                    .Size = New Point(Me.Width, Me.Height - 100)
                    .DataSource = Master_List
                    .BackColor = Me.BackColor
                    .ForeColor = Color.Black
                    .Font = New Font("Segoe UI", 8, FontStyle.Regular)
                    .BackgroundColor = Color.White
                    .RowsDefaultCellStyle.BackColor = Color.FromArgb(191, 205, 219)
                    .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                    .RowTemplate.Height = 20
                    ' Columns are looked up by field name, so the bound type must expose
                    ' fldDescription, fldValue, fldGroup, fldType and fldId, or the Catch block
                    ' returns False.
                    .Columns("fldDescription").DisplayIndex = 0
                    .Columns("fldDescription").HeaderText = "Description"
                    .Columns("fldDescription").Width = 150
                    .Columns("fldValue").DisplayIndex = 1
                    .Columns("fldValue").HeaderText = "Current Values"
                    .Columns("fldValue").Width = 350
                    .Columns("fldGroup").Visible = False
                    .Columns("fldType").Visible = False
                    .Columns("fldId").Visible = False
                End With

                Dim selectedId As String = String.Empty
                ' With no selected row the code falls back to row 0, and an empty list makes that
                ' index throw, which also ends in Catch.
                If dgvCurrent.SelectedRows.Count > 0 Then
                    selectedId = dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldId").Value
                Else
                    selectedId = dgvCurrent.Rows(0).Cells("fldId").Value
                End If

                ' Reusing the same groupString with the selected id ties the options grid to the
                ' current row.
                Dim Option_List As List(Of talderexRAFiles) = talderexGV.talderexListObject(dlist, "=", "List", groupString, selectedId)
                With dgvOptions
                    .Location = New Point(40, Me.Height - 170)
                    .Size = New Point(480, Me.Height - 460)
                    .DataSource = Option_List
                    .BackColor = Me.BackColor
                    .ForeColor = Color.Black
                    .Font = New Font("Segoe UI", 8, FontStyle.Regular)
                    .BackgroundColor = Color.White
                    .RowsDefaultCellStyle.BackColor = Color.FromArgb(191, 205, 219)
                    .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                    .RowTemplate.Height = 20
                    .Columns("fldValue").DisplayIndex = 0
                    .Columns("fldValue").HeaderText = "Optional Values"
                    ' Leaves 70 pixels beside the value column, so a 480-wide grid gives a
                    ' 410-wide column.
                    .Columns("fldValue").Width = .Width - 70
                    .Columns("fldGroup").Visible = False
                    .Columns("fldType").Visible = False
                    .Columns("fldId").Visible = False
                    .Columns("fldDescription").Visible = False
                    .Visible = False
                End With

                ' Both sides are lowercased, so the version name matches "SC" in any case. That
                ' edition adds both codes, while the others add each code only when its client
                ' setting equals "ENABLE".
                Select Case renriZaVariables.galreniaDictionary.Item("versionName").ToLower
                    Case "SC".ToLower
                        cmbCodeType.Items.Add("BNO")
                        cmbCodeType.Items.Add("PNO")
                    Case Else
                        If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", , , , "Barcode") = "ENABLE" Then cmbCodeType.Items.Add("BNO")
                        If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", , , , "PartNumber") = "ENABLE" Then cmbCodeType.Items.Add("PNO")
                End Select
                cmbCodeType.SelectedItem = "PID"

                Me.Visible = True
                Me.dgvCurrent.Focus()
                Dim success As Boolean = Me.setDataSource
                ' Detail loading runs only when the grid has more than one row and a visible
                ' selected row, and it passes that row's hidden fldType value.
                If dgvCurrent.Rows.Count > 1 AndAlso dgvCurrent.SelectedRows.Count > 0 AndAlso dgvCurrent.SelectedRows(0).Visible Then populateListd(dgvCurrent(dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows(0).Index).Value)
                Return True

            Catch ex As Exception
                renriZaVariables.talderexErrorHandler(ex)
                Return False
            Finally

            End Try
        End Get
    End Property
End Class
