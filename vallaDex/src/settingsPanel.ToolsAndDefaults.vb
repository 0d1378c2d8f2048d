' Provides the settings form's tool handlers: merging values between two settings files,
' generating a GUID, loading an image and making a scaled thumbnail, keeping check marks
' consistent in a menu tree, encrypting and decrypting text, and editing default values per group.
' Every handler wraps its work in Try/Catch and passes any exception to
' renriZa.renriZaVariables.talderexErrorHandler, so failures never escape the event. The
' default-setting handlers share state with the rest of the class: choosing a group fills tabled
' from detailList and binds it to dgvDefDetail, the Set, Clear and Select buttons edit the bound
' cells, and Update rebuilds the group's records in detailList and writes them out. txtFileName_1
' and txtFileName_2 are shared by the file merge, the GUID button and the default update.
Imports System.IO

Partial Public Class settingsPanel
    Inherits System.Windows.Forms.Form

#Region "file Manager"
#Region "File System"
#Region "code Editor"
#End Region
#End Region

#End Region
    ''' <summary>
    ''' Changing the selection combo resets the current selection through clearSelection.
    ''' </summary>
    Private Sub cmbSelectXorB_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbSelectXorB.SelectedIndexChanged
        Try
            clearSelection()
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub btnExit_Click(sender As System.Object, e As System.EventArgs) Handles btnExit.Click
        Try
            Me.Close()
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Merges values from the file named in the first box into the file named in the second, after
    ''' the user confirms.
    ''' </summary>
    Private Sub btnFileUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnFileUpdate.Click
        Try
            Dim ans As DialogResult
            Dim src1, src2 As List(Of renriZa.talderexRAFiles)
            Dim content As String

            ' If either name box is empty the click is ignored with no message.
            If txtFileName_1.TextLength > 0 And txtFileName_2.TextLength > 0 Then

                ans = MessageBox.Show("Update from ClientFile?", renriZa.renriZaVariables.galreniaDictionary("messageTitle"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                If ans = Windows.Forms.DialogResult.OK Then
                    ' Both files are read into record lists before anything is written; src2 is
                    ' the list that is later written back to the second file.
                    src1 = renriZa.talderexRAFiles.talderexStreamRead(txtFileName_1.Text)
                    src2 = renriZa.talderexRAFiles.talderexStreamRead(txtFileName_2.Text)
                    content = ""
                    ' For each source record, the inner loop finds records with the same group, id
                    ' and description and passes src2, the "+" operator string and a "Value;"
                    ' string carrying the source value to talderexListObject; its returned strings
                    ' are collected in content.
                    For Each grp In src1
                        For Each fld In src1
                            If fld.fldGroup = grp.fldGroup And fld.fldId = grp.fldId And fld.fldDescription = grp.fldDescription Then
                                content += _talderexGV.talderexListObject(src2, "+", "Value;" & grp.fldValue & "", fld.fldGroup, fld.fldId, fld.fldDescription, "", "")
                            End If
                        Next
                    Next
                    ' Written once after the loops, so the second file is rewritten a single time
                    ' with whatever src2 holds.
                    renriZa.talderexRAFiles.talderexStreamWrite(txtFileName_2.Text, src2)
                    MessageBox.Show("File Updated!", renriZa.renriZaVariables.galreniaDictionary("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the first file name box with a new GUID in its default hyphenated 8-4-4-4-12
    ''' hexadecimal form.
    ''' </summary>
    Private Sub tsbGUID_Click(sender As Object, e As EventArgs) Handles tsbGUID.Click
        Try
            Dim guid As String

            guid = System.Guid.NewGuid.ToString()

            txtFileName_1.Text = guid

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub btnImage_Click(sender As Object, e As EventArgs) Handles btnImage.Click
        Try

            Dim fdlg As New OpenFileDialog

            If fdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If fdlg.FileName <> String.Empty Then
                    ' The old image is kept until the new one has loaded, so if Image.FromFile
                    ' throws the picture box still shows the previous image; it is disposed only
                    ' after it is replaced.
                    Dim oldImage As Image = pbImage.Image
                    pbImage.Image = Image.FromFile(fdlg.FileName)
                    If oldImage IsNot Nothing Then oldImage.Dispose()
                End If
            End If


        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

#Region "img Resize"
    ''' <summary>
    ''' Builds a thumbnail of the loaded picture at the width typed in txtSize, shows it and saves
    ''' it as a JPEG. With no image loaded, source is Nothing and the scaling call throws, which the
    ''' handler catches.
    ''' </summary>
    Private Sub btnThumb_Click(sender As Object, e As EventArgs) Handles btnThumb.Click
        Try
            Dim source As Image
            Dim thumb As Image

            source = pbImage.Image
            Dim x As Integer
            ' Val reads leading digits and returns a Double that is rounded into x, e.g. "120px"
            ' gives 120 and "abc" gives 0.
            x = Val(txtSize.Text)
            thumb = GetThumbnailImage(source, x)
            pbThumb.Image = thumb
            thumb.Save("I:\WORKING\INFOPLUS_6500\6500B_INF_TLS\05\thumb.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Derives a single scale from the requested width; / on two integers yields a Double in VB, so
    ''' a 800x600 image with width 200 gives scale 0.25 and a 200x150 thumbnail.
    ''' </summary>
    Public Function GetThumbnailImage(source As Image, width As Integer) As Image
        Dim scale As Double
        Dim thumb As Image

        scale = width / source.Width 'proportional

        ' Passing the Double scale selects the other overload, not this one.
        thumb = GetThumbnailImage(source, scale)

        Return thumb

    End Function
    ''' <summary>
    ''' Multiplies both sides by the same scale so the aspect ratio is kept; the Double sizes are
    ''' rounded to Integer when passed, e.g. 100x50 at 0.333 becomes 33x17. The abort callback is
    ''' Nothing with IntPtr.Zero as its data.
    ''' </summary>
    Public Function GetThumbnailImage(source As Image, scale As Double) As Image
        Dim width As Double
        Dim height As Double
        Dim thumb As Image

        width = (source.Width * scale)
        height = (source.Height * scale)

        thumb = source.GetThumbnailImage(width, height,
            Nothing, IntPtr.Zero)

        Return thumb

    End Function
#End Region

#Region "Menu Tree"
    ''' <summary>
    ''' Changes set from code arrive with Action Unknown and are ignored, unless the node carries
    ''' the "MDC" marker set by the double-click handler, which lets a root's programmatic change
    ''' cascade once.
    ''' </summary>
    Private Sub menutree_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles menuTree.AfterCheck

        ' The code only executes if the user caused the checked
        ' state to change.
        Try

            If e.Action <> TreeViewAction.Unknown Or e.Node.ToolTipText = "MDC" Then

                If e.Node.Nodes.Count > 0 Then
                    'Calls the CheckAllChildsNodes method, passing in the current 
                    'Checked value of the TreeNode whose checked state changed.
                    Me.CheckAllChildNodes(e.Node, e.Node.Checked)
                End If
                If Not (e.Node.Parent Is Nothing) Then
                    Me.CheckAllParentNodes(e.Node, e.Node.Checked)
                End If

                ' Clearing the marker signals to the double-click loop that this handler ran, and
                ' stops later code changes on this node from cascading.
                e.Node.ToolTipText = ""

            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try

    End Sub 'menutree_AfterCheck

    ''' <summary>
    ''' Right click collapses the whole tree; other buttons do nothing.
    ''' </summary>
    Private Sub menuTree_MouseClick(sender As Object, e As MouseEventArgs) Handles menuTree.MouseClick
        Try
            Select Case e.Button
                Case MouseButtons.Right
                    menuTree.CollapseAll()
                Case Else
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A left double-click unchecks every root node and its descendants; a right double-click
    ''' checks them all. Each root is marked "MDC" before its Checked value is set, so AfterCheck
    ''' propagates the change.
    ''' </summary>
    Private Sub menuTree_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles menuTree.MouseDoubleClick
        Try
            Select Case e.Button
                Case MouseButtons.Left
                    Dim nc As Integer
                    For nc = 0 To Me.menuTree.Nodes.Count - 1
                        Me.menuTree.Nodes(nc).ToolTipText = "MDC"
                        Me.menuTree.Nodes(nc).Checked = False
                        ' A surviving marker means AfterCheck did not clear it, so the root
                        ' already had the target state and its children are set here directly.
                        If Me.menuTree.Nodes(nc).ToolTipText = "MDC" Then
                            ' Mono raises no AfterCheck when the state does not change.
                            Me.menuTree.Nodes(nc).ToolTipText = ""
                            Me.CheckAllChildNodes(Me.menuTree.Nodes(nc), False)
                        End If
                    Next

                Case MouseButtons.Right
                    Dim nc As Integer
                    For nc = 0 To Me.menuTree.Nodes.Count - 1
                        Me.menuTree.Nodes(nc).ToolTipText = "MDC"
                        Me.menuTree.Nodes(nc).Checked = True
                        ' Same fallback as the left-button case, with True as the target state.
                        If Me.menuTree.Nodes(nc).ToolTipText = "MDC" Then
                            ' Mono raises no AfterCheck when the state does not change.
                            Me.menuTree.Nodes(nc).ToolTipText = ""
                            Me.CheckAllChildNodes(Me.menuTree.Nodes(nc), True)
                        End If
                    Next
                Case Else
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub
#End Region

#Region "cryptoAPI"
    Private Sub btnEncrypt_Click(sender As Object, e As EventArgs) Handles btnEncrypt.Click
        Try
            ' The cipher is built from the "CKValue" entry in dlistInfoplus; decryption uses the
            ' same lookup, so text encrypted here decrypts only while that entry is unchanged.
            Dim cipher As New renriZa.talderexCrypt(_talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "CKValue", "", ""))

            txtResult.Text = cipher.EncryptData(txtText.Text)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub btnDecrypt_Click(sender As Object, e As EventArgs) Handles btnDecrypt.Click
        Try
            ' Reverses btnEncrypt using the same key lookup; invalid input throws inside
            ' DecryptData and is reported by the handler.
            Dim cipher As New renriZa.talderexCrypt(_talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "CKValue", "", ""))

            txtResult.Text = cipher.DecryptData(txtText.Text)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

#End Region

#Region "default functions"
#Region "Default Setting"
    Private Sub cmbGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDefGroup.SelectedIndexChanged
        Try
            ' Both sides are lowercased, so the match ignores case. The four listed groups hold
            ' ENABLE/DISABLE flags, so the set button toggles them instead of setting a default.
            Select Case cmbDefGroup.Text.ToLower
                Case "Inventory - Inventory".ToLower, "20 - SalesInvoice".ToLower, "24 - SalesInvoicePOS".ToLower, "75 - DinerPOS".ToLower
                    btnDefSet.Text = "TOGGLE"
                Case Else
                    btnDefSet.Text = "Set Default"
            End Select

            ' listAll is cleared before Findmasterid filters detailList for the chosen group.
            listAll = False
            Dim talderexSearch As List(Of renriZa.talderexRAFiles)

            talderexSearch = Nothing
            talderexSearch = detailList.FindAll(AddressOf Findmasterid)

            ' The table is emptied and refilled in the column order group, type, id, description,
            ' value.
            Me.tabled.Clear()
            If Not (talderexSearch Is Nothing) Then
                For i As Integer = 0 To talderexSearch.Count - 1
                    Me.tabled.Rows.Add(talderexSearch(i).fldGroup, talderexSearch(i).fldType, talderexSearch(i).fldId, talderexSearch(i).fldDescription, talderexSearch(i).fldValue)
                Next
            End If

            ' b_Detail keeps this binding so btnDefUpdate can commit a pending cell edit with
            ' EndCurrentEdit.
            b_Detail = Me.BindingContext(Me.tabled)
            dgvDefDetail.DataSource = Me.tabled
            setLayout(dgvDefDetail)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' event handler for clear default setting for this module form1
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDefClear_Click(sender As Object, e As EventArgs) Handles btnDefClear.Click
        ' For each selected row, type "1" becomes "0", and the third comma field of the value is
        ' set to "0", e.g. "a,b,1,c,d,e" becomes "a,b,0,c,d,e". Values without a comma keep their
        ' text; a value with two to five fields throws after earlier rows were already changed.
        Try

            If Me.dgvDefDetail.SelectedRows.Count > 0 Then
                For Each dgvRow As DataGridViewRow In Me.dgvDefDetail.SelectedRows
                    If dgvRow.Cells("fldtype").Value = "1" Then
                        dgvRow.Cells("fldtype").Value = "0"
                    End If
                    Dim s As String() = dgvRow.Cells("fldvalue").Value.ToString.Split(",")
                    If s.Length <= 1 Then
                        Continue For
                    End If
                    s(2) = "0"
                    dgvRow.Cells("fldvalue").Value = s(0) + "," + s(1) + "," + s(2) + "," + s(3) + "," + s(4) + "," + s(5)
                Next
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on the first selected row. In the toggle groups ENABLE and DISABLE swap and any
    ''' other value stays; elsewhere the third comma field becomes "1", e.g. "a,b,0,c,d,e" gives
    ''' "a,b,1,c,d,e".
    ''' </summary>
    Private Sub btnDefSet_Click(sender As Object, e As EventArgs) Handles btnDefSet.Click
        Try
            If Me.dgvDefDetail.SelectedRows.Count = 0 Then Exit Sub
            Select Case Me.cmbDefGroup.Text.ToLower
                Case "Inventory - Inventory".ToLower, "20 - SalesInvoice".ToLower, "24 - SalesInvoicePOS".ToLower, "75 - DinerPOS".ToLower
                    If Me.dgvDefDetail.SelectedRows(0).Cells("fldvalue").Value = "ENABLE" Then
                        Me.dgvDefDetail.SelectedRows(0).Cells("fldvalue").Value = "DISABLE"
                    ElseIf Me.dgvDefDetail.SelectedRows(0).Cells("fldvalue").Value = "DISABLE" Then
                        Me.dgvDefDetail.SelectedRows(0).Cells("fldvalue").Value = "ENABLE"
                    End If
                Case Else
                    Dim s As String() = Me.dgvDefDetail.SelectedRows(0).Cells("fldvalue").Value.ToString.Split(",")
                    If s.Length <= 1 Then
                        Exit Sub
                    End If
                    s(2) = "1"
                    If Me.dgvDefDetail.SelectedRows.Count > 0 Then
                        Me.dgvDefDetail.SelectedRows(0).Cells("fldvalue").Value = s(0) + "," + s(1) + "," + s(2) + "," + s(3) + "," + s(4) + "," + s(5)
                    End If
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks every selected row of type "0" as type "1"; rows with any other type are left alone.
    ''' </summary>
    Private Sub btnDefSelect_Click(sender As Object, e As EventArgs) Handles btnDefSelect.Click
        Try
            If Me.dgvDefDetail.SelectedRows.Count > 0 Then
                For Each dgvRow As DataGridViewRow In Me.dgvDefDetail.SelectedRows
                    If dgvRow.Cells("fldtype").Value = "0" Then
                        dgvRow.Cells("fldtype").Value = "1"
                    End If
                Next
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces this group's records in detailList with the rows of dgvSubitem, then writes the
    ''' list to the second file name.
    ''' </summary>
    Private Sub btnDefUpdate_Click(sender As Object, e As EventArgs) Handles btnDefUpdate.Click
        Try
            Dim i As Integer
            Dim idx As Integer

            Dim rfile() As String

            If Not (detailList Is Nothing) Then
                idx = detailList.RemoveAll(AddressOf Findmasterid)
            End If

            ' Commits any cell still being edited in the bound table before rows are read.
            b_Detail.EndCurrentEdit()
            Dim ipndData As renriZa.talderexRAFiles

            For i = 0 To Me.dgvSubitem.RowCount - 1
                ipndData = New renriZa.talderexRAFiles
                ' Rows whose group cell is Nothing, such as an empty new row, are skipped.
                If Not (dgvSubitem.Item(dgvSubitem.Columns("fldGroup").Index, i).Value Is Nothing) Then
                    ipndData.fldGroup = dgvSubitem.Item(Me.dgvSubitem.Columns("fldGroup").Index, i).Value.ToString
                    ipndData.fldType = dgvSubitem.Item(Me.dgvSubitem.Columns("fldType").Index, i).Value.ToString
                    ipndData.fldId = dgvSubitem.Item(Me.dgvSubitem.Columns("fldId").Index, i).Value.ToString
                    ipndData.fldDescription = dgvSubitem.Item(Me.dgvSubitem.Columns("fldDescription").Index, i).Value.ToString
                    ipndData.fldValue = dgvSubitem.Item(Me.dgvSubitem.Columns("fldValue").Index, i).Value.ToString
                    detailList.Add(ipndData)
                End If
            Next i
            rfile = {Me.txtFileName_1.Text, Me.txtFileName_2.Text}

            ' Save type 0 writes the second file and, unless the first file's base name is
            ' "infoplusnet" (case ignored), also writes a copy whose two characters before the
            ' first dot are swapped.
            Select Case cmbSaveType.SelectedIndex
                Case 0
                    renriZa.talderexRAFiles.talderexStreamWrite(rfile(1), detailList)
                    If Path.GetFileNameWithoutExtension(rfile(0)).ToLower <> "infoplusnet".ToLower Then
                        ' The first dot in the file name is used; at least two characters must
                        ' come before it, and a name with no dot throws.
                        idx = rfile(1).ToString.IndexOf(".", rfile(1).Length - Path.GetFileName(rfile(1)).Length)
                        ' If the first of those two characters is "O" the copy gets "T2",
                        ' otherwise "O2", e.g. "SETO1.dat" gives "SETT2.dat" and "SETT2.dat" gives
                        ' "SETO2.dat".
                        If rfile(1).Substring(idx - 2, 1) = "O" Then
                            renriZa.talderexRAFiles.talderexStreamWrite(rfile(1).Substring(0, idx - 2) + "T2" + rfile(1).Substring(idx), detailList)

                        Else
                            renriZa.talderexRAFiles.talderexStreamWrite(rfile(1).Substring(0, idx - 2) + "O2" + rfile(1).Substring(idx), detailList)
                        End If

                    End If
                ' Save type 1 writes only the second file; any other index, such as -1 with
                ' nothing selected, writes nothing.
                Case 1
                    renriZa.talderexRAFiles.talderexStreamWrite(rfile(1), detailList)
            End Select

            ' Shown whatever the save type, including when nothing was written.
            MsgBox("File Updated!")
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub
#End Region
#End Region
End Class
