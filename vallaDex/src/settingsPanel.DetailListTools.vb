' Edits and saves lists of five-field text records (group, type, id, description, value) for a
' settings form, switches the form between file, menu, image and default-setting views, and builds
' a checkbox menu tree. The detail grid dgvSubitem is bound through b_Detail to tabled. The save
' handlers rebuild the shared detailList from that grid and write it with
' talderexRAFiles.talderexStreamWrite to the path from strFileToSave. The listAll flag, raised by
' the list-all button, decides which save works: the per-master save refuses while it is set, and
' the save-all path runs only when it is. Every edit-type change first calls clearSelection, which
' empties both lists, both tables and the file-name boxes, so switching views discards unsaved
' grid content.
Imports System.IO
Partial Public Class settingsPanel
    Inherits System.Windows.Forms.Form

#Region "List"

    ''' <summary>
    ''' Saves the details of the current master. The items Findmasterid matches are dropped from
    ''' detailList, the grid's rows are appended in their place, and then the whole list, not only
    ''' this master's items, is written. While listAll is set the grid holds every detail, so this
    ''' path only warns. Nothing is saved when dgvMaster has no rows.
    ''' </summary>
    Private Sub tsbsaved_Click(sender As Object, e As EventArgs) Handles tsbsaved.Click
        Try
            Dim strToSave As String()
            If listAll = True Then
                MessageBox.Show("All Details Selected!", renriZa.renriZaVariables.galreniaDictionary("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Else
                If dgvMaster.Rows.Count > 0 Then
                    Dim x As Integer
                    If detailList IsNot Nothing Then
                        ' Removing first means a repeated save rebuilds this set from the grid
                        ' rather than appending a second copy of it.
                        x = detailList.RemoveAll(AddressOf Findmasterid)
                    End If
                    ' Commits any row still being edited into tabled, so the values read below
                    ' include it.
                    b_Detail.EndCurrentEdit()
                    For i As Integer = 0 To dgvSubitem.RowCount - 1
                        Dim lstItem As renriZa.talderexRAFiles = New renriZa.talderexRAFiles

                        ' Only the group cell is tested; a row whose group is empty is left out of
                        ' the saved list.
                        If dgvSubitem(dgvSubitem.Columns("fldGroup").Index, i).Value IsNot Nothing Then
                            lstItem.fldGroup = dgvSubitem(dgvSubitem.Columns("fldGroup").Index, i).Value.ToString
                            lstItem.fldType = dgvSubitem(dgvSubitem.Columns("fldType").Index, i).Value.ToString
                            lstItem.fldId = dgvSubitem(dgvSubitem.Columns("fldId").Index, i).Value.ToString
                            lstItem.fldDescription = dgvSubitem(dgvSubitem.Columns("fldDescription").Index, i).Value.ToString
                            lstItem.fldValue = dgvSubitem(dgvSubitem.Columns("fldValue").Index, i).Value.ToString

                            detailList.Add(lstItem)

                        End If
                    Next

                    strToSave = strFileToSave()
                    ' Index 0 writes the file plus a mirror copy, unless the base name is
                    ' infoplusnet (compared case-insensitively). Index 1 writes only the chosen
                    ' file. Any other index writes nothing, although detailList has already been
                    ' updated.
                    Select Case cmbSaveType.SelectedIndex
                        Case 0
                            renriZa.talderexRAFiles.talderexStreamWrite(strToSave(1), detailList)
                            If Path.GetFileNameWithoutExtension(strToSave(0)).ToLower <> "infoplusnet".ToLower Then
                                ' The mirror name swaps the two characters before the first dot in
                                ' the file name: "O" there gives "T2", anything else gives "O2".
                                ' For example, "ABCO1.talderex" (dot at 5) also writes "ABCT2.talderex", and
                                ' "ABCT2.talderex" also writes "ABCO2.talderex". With no dot, or fewer than
                                ' two characters before it, Substring throws after the primary
                                ' write has already happened.
                                Dim dotPoint As Integer = strToSave(1).ToString.IndexOf(".", strToSave(1).Length - Path.GetFileName(strToSave(1)).Length)
                                If strToSave(1).Substring(dotPoint - 2, 1) = "O" Then
                                    renriZa.talderexRAFiles.talderexStreamWrite(strToSave(1).Substring(0, dotPoint - 2) & "T2" & strToSave(1).Substring(dotPoint), detailList)
                                Else
                                    renriZa.talderexRAFiles.talderexStreamWrite(strToSave(1).Substring(0, dotPoint - 2) & "O2" & strToSave(1).Substring(dotPoint), detailList)
                                End If

                            End If
                        Case 1
                            renriZa.talderexRAFiles.talderexStreamWrite(strToSave(1), detailList)
                    End Select

                End If
            End If


        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Appends cells 0 to 4 of the first selected master row to the detail table tabled, in that
    ''' order, so dgvMaster's first five columns must line up with tabled's columns.
    ''' </summary>
    Private Sub tsbCoopy_Click(sender As Object, e As EventArgs) Handles tsbCoopy.Click
        Try

            If dgvMaster.SelectedRows.Count > 0 Then
                tabled.Rows.Add(dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(0).Value, dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(1).Value, dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(2).Value, dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(3).Value, dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(4).Value)
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Clears the detail view for the current master: the items Findmasterid matches leave
    ''' detailList and tabled is emptied. Nothing is written to disk, and listAll keeps its value.
    ''' </summary>
    Private Sub tsbDClear_Click(sender As Object, e As EventArgs) Handles tsbDClear.Click
        Try
            Dim x As Integer
            If detailList IsNot Nothing Then

                x = detailList.RemoveAll(AddressOf Findmasterid)
            End If
            tabled.Clear()

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Duplicates the first selected master row into the master table tablem, taking cells 0 to 4
    ''' in order, so the grid's first five columns must match tablem's columns.
    ''' </summary>
    Private Sub tsbCopyRow_Click(sender As Object, e As EventArgs) Handles tsbCopyRow.Click
        Try
            If dgvMaster.SelectedRows.Count > 0 Then
                tablem.Rows.Add(dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(0).Value, dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(1).Value, dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(2).Value, dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(3).Value, dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(4).Value)
            End If

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Shows every detail from detailList at once and raises listAll, which blocks the per-master
    ''' save and enables the save-all path. Both b_Detail and the grid's DataSource are reassigned
    ''' to tabled, so later EndCurrentEdit calls act on this table; setLayout is then called on the
    ''' grid.
    ''' </summary>
    Private Sub tsbListAll_Click(sender As Object, e As EventArgs) Handles tsbListAll.Click
        Try
            listAll = True

            tabled.Clear()
            If detailList IsNot Nothing Then

                ' An empty or Nothing detailList leaves the table empty, but the grid is still
                ' rebound.
                For i As Integer = 0 To detailList.Count - 1

                    tabled.Rows.Add(detailList(i).fldGroup, detailList(i).fldType, detailList(i).fldId, detailList(i).fldDescription, detailList(i).fldValue)

                Next
            End If
            b_Detail = Me.BindingContext(tabled)
            dgvSubitem.DataSource = tabled
            setLayout(dgvSubitem)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Replaces the entire detailList with the rows now in the grid, sorts a copy and writes it. It
    ''' runs only after the list-all button has loaded every detail. Answering No, or having an
    ''' empty grid, leaves detailList and the files untouched.
    ''' </summary>
    Private Sub tsbSaveAllDetail_Click(sender As Object, e As EventArgs) Handles tsbSaveAllDetail.Click
        Try
            If listAll = True Then
                Dim r As DialogResult = MessageBox.Show("Clear all  Existing?", "InfoPlus", MessageBoxButtons.YesNo)

                If r = Windows.Forms.DialogResult.Yes Then
                    If dgvSubitem.Rows.Count > 0 Then
                        ' The whole list is cleared, not one master's items, because with listAll
                        ' set the grid holds every detail and becomes the only source for the
                        ' saved file.
                        detailList.Clear()
                        b_Detail.EndCurrentEdit()
                        For i As Integer = 0 To dgvSubitem.RowCount - 1
                            Dim lstItem As renriZa.talderexRAFiles = New renriZa.talderexRAFiles

                            If dgvSubitem(dgvSubitem.Columns("fldGroup").Index, i).Value IsNot Nothing Then
                                lstItem.fldGroup = dgvSubitem(dgvSubitem.Columns("fldGroup").Index, i).Value.ToString
                                lstItem.fldType = dgvSubitem(dgvSubitem.Columns("fldType").Index, i).Value.ToString
                                lstItem.fldId = dgvSubitem(dgvSubitem.Columns("fldId").Index, i).Value.ToString
                                lstItem.fldDescription = dgvSubitem(dgvSubitem.Columns("fldDescription").Index, i).Value.ToString
                                lstItem.fldValue = dgvSubitem(dgvSubitem.Columns("fldValue").Index, i).Value.ToString

                                detailList.Add(lstItem)

                            End If
                        Next

                        Dim strToSave As String() = strFileToSave()

                        Dim qList As New List(Of renriZa.talderexRAFiles)

                        ' Base names shorter than six characters are padded before the first six
                        ' characters are compared. Names starting with "_00667" sort by value
                        ' only; all others sort by all five fields.
                        Dim detvalue As String = Path.GetFileNameWithoutExtension(strToSave(0)).PadRight(6).Substring(0, 6).ToLower
                        If detvalue = "_00667".ToLower Then
                            ' Order By compares text, not numbers, so the values "9", "10" and
                            ' "100" come out as "10", "100", "9".
                            qList = (From t In detailList Order By t.fldValue).ToList
                        Else
                            ' Keys in priority order: group first, then type, id and description,
                            ' with value breaking any remaining ties.
                            qList = (From t In detailList Order By t.fldGroup, t.fldType, t.fldId, t.fldDescription, t.fldValue).ToList

                        End If


                        ' Save types are handled as in the per-master save. Here the sorted qList
                        ' goes to both the file and its mirror, while detailList itself stays in
                        ' grid order.
                        Select Case cmbSaveType.SelectedIndex
                            Case 0
                                renriZa.talderexRAFiles.talderexStreamWrite(strToSave(1), qList)
                                If Path.GetFileNameWithoutExtension(strToSave(0)).ToLower <> "infoplusnet".ToLower Then
                                    Dim dotPoint As Integer = strToSave(1).ToString.IndexOf(".", strToSave(1).Length - Path.GetFileName(strToSave(1)).Length)
                                    If strToSave(1).Substring(dotPoint - 2, 1) = "O" Then
                                        renriZa.talderexRAFiles.talderexStreamWrite(strToSave(1).Substring(0, dotPoint - 2) & "T2" & strToSave(1).Substring(dotPoint), qList)
                                    Else
                                        renriZa.talderexRAFiles.talderexStreamWrite(strToSave(1).Substring(0, dotPoint - 2) & "O2" & strToSave(1).Substring(dotPoint), qList)
                                    End If

                                End If
                            Case 1
                                renriZa.talderexRAFiles.talderexStreamWrite(strToSave(1), qList)

                        End Select
                    End If
                End If
            Else
                ' Reached whenever listAll is not set, whatever the grid holds.
                MsgBox("List is not Full")

            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Duplicates the first selected detail row by appending its first five cells to tabled. The
    ''' new row appears in the grid through the binding and is kept only once a save reads the grid.
    ''' </summary>
    Private Sub tsbCopyd_Click(sender As Object, e As EventArgs) Handles tsbCopyd.Click
        Try

            If dgvSubitem.SelectedRows.Count > 0 Then
                tabled.Rows.Add(dgvSubitem.Rows(dgvSubitem.SelectedRows(0).Index).Cells(0).Value, dgvSubitem.Rows(dgvSubitem.SelectedRows(0).Index).Cells(1).Value, dgvSubitem.Rows(dgvSubitem.SelectedRows(0).Index).Cells(2).Value, dgvSubitem.Rows(dgvSubitem.SelectedRows(0).Index).Cells(3).Value, dgvSubitem.Rows(dgvSubitem.SelectedRows(0).Index).Cells(4).Value)
            End If

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally


        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Switches the form between four edit views by selecting a tab, showing the panel that view
    ''' needs and loading its data. clearSelection runs before the switch, so unsaved list or table
    ''' content from the previous view is lost. An index outside 0 to 3 leaves both panels hidden
    ''' and everything cleared.
    ''' </summary>
    Private Sub cmbEditType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEditType.SelectedIndexChanged
        Try
            pnlipnFileEdit.Visible = False
            pnlMenu.Visible = False

            clearSelection()
            Select Case cmbEditType.SelectedIndex

                Case 0
                    pnlipnFileEdit.Visible = True
                    ' For the version name "SC", compared case-insensitively, the panel is left as
                    ' it is; any other version passes it to talderexControlCoordinates with the
                    ' key "SettingsPanel".
                    Select Case renriZa.renriZaVariables.galreniaDictionary("versionName").ToLower
                        Case "SC".ToLower

                        Case Else
                            _talderexGV.talderexControlCoordinates(pnlipnFileEdit, "SettingsPanel")

                    End Select


                    TabControl1.SelectedTab() = TabPageFile
                    TabPageFile.Focus()

                Case 1
                    TabControl1.SelectedTab() = TabPageMenu
                    TabPageMenu.Focus()

                    pnlMenu.Visible = True
                    Select Case renriZa.renriZaVariables.galreniaDictionary("versionName").ToLower
                        Case "SC".ToLower

                        Case Else
                            _talderexGV.talderexControlCoordinates(pnlMenu, "SettingsPanel")

                    End Select

                    ' The menu tree is rebuilt after the panel is shown, and each visit reloads it
                    ' from the menu list file.
                    setMenuList()

                Case 2
                    TabControl1.SelectedTab() = TabPageImage
                    TabPageImage.Focus()

                Case 3
                    TabControl1.SelectedTab() = TabPageSetDefaults
                    TabPageSetDefaults.Focus()
                    ' setDefaults calls clearSelection again, so on this path the clearing runs
                    ' twice.
                    setDefaults()
            End Select

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try


    End Sub
#Region "new SetDefault"
    ''' <summary>
    ''' Prepares the defaults view. It fills both file-name boxes and calls generateList. It then
    ''' rebuilds cmbDefGroup from a fixed base list plus groups chosen by an edition code, which is
    ''' held in cmbDefGroup.AccessibleDescription. The items are cleared first, so repeated calls do
    ''' not stack duplicates.
    ''' </summary>
    Sub setDefaults()
        Try
            clearSelection()
            Me.txtFileName_1.Text = _talderexGV.talderexFileName("client", 1, 1, "talderex", renriZa.renriZaVariables.galreniaDictionary("galreniaConfig"))
            Me.txtFileName_2.Text = _talderexGV.talderexFileName("client", 2, 1, "talderex", renriZa.renriZaVariables.galreniaDictionary("galreniaConfig"))

            generateList()
            cmbDefGroup.Items.Clear()

            cmbDefGroup.Items.Add("2001 - SalesInvoiceReports")
            cmbDefGroup.Items.Add("4001 - PaymentVoucherReports")
            cmbDefGroup.Items.Add("4002 - PaymentVoucherCheques")
            cmbDefGroup.Items.Add("4101 - ReceiptVoucherReports")
            cmbDefGroup.Items.Add("5701 - SalesVoucherReports")

            cmbDefGroup.Items.Add("Inventory - Inventory")
            cmbDefGroup.Items.Add("General - CodeText")
            cmbDefGroup.Items.Add("General - SSLKey")

            cmbDefGroup.Items.Add("20 - SalesInvoice")
            cmbDefGroup.Items.Add("24 - SalesInvoicePOS")

            ' Unlike the edit-type handler, this match is case-sensitive. Only exactly "SC" reads
            ' the code from the activation file; any other value, including "sc", becomes the
            ' edition code itself.
            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                Case "SC"


                    ' The type is found by reflection and its members are called by name and
                    ' through late binding. fileTOlist and systemLineFromList must therefore
                    ' accept these argument lists, and the object returned must expose clientId.
                    Dim cploadType As Type = _talderexGV.galreniaReflection("6517", "activateMethods")
                    Dim cpObject As Object = Activator.CreateInstance(cploadType)

                    Dim cpStrActivate As String = _talderexGV.talderexFileName("activate", 2, 2, "talderex", renriZa.renriZaVariables.galreniaDictionary("galreniaConfig"))
                    Dim cpFromList As Object = cploadType.GetMethod("fileTOlist").Invoke(cpObject, New Object() {cpStrActivate})

                    Dim cpClient As Object = cploadType.GetMethod("systemLineFromList").Invoke(cpObject, New Object() {cpFromList, My.Computer.Name})
                    ' clientId is read as ';'-separated fields: field 0 becomes clientName and
                    ' field 3 the edition code. With fewer than four fields the indexing throws
                    ' after clientName is set, and only the base groups stay listed.
                    renriZa.renriZaVariables.galreniaDictionary("clientName") = cpClient.clientId.Split(";")(0)
                    cmbDefGroup.AccessibleDescription = cpClient.clientId.Split(";")(3)

                Case Else
                    cmbDefGroup.AccessibleDescription = renriZa.renriZaVariables.galreniaDictionary("versionName")
            End Select

            ' Codes other than RT, SR and TX add nothing. SV is matched explicitly but also adds
            ' no groups.
            Select Case cmbDefGroup.AccessibleDescription
                Case "RT"
                    cmbDefGroup.Items.Add("75 - DinerPOS")
                    cmbDefGroup.Items.Add("35 - DinerKOReports")
                    cmbDefGroup.Items.Add("7501 - DinerPOSReports")
                    cmbDefGroup.Items.Add("7502 - DinerOrderReports")
                Case "SR"
                    cmbDefGroup.Items.Add("Inventory - SerialText")

                Case "SV"

                Case "TX"
                    cmbDefGroup.Items.Add("6801 - BookingReports")
                    cmbDefGroup.Items.Add("6802 - BookingMeasurement")
                    cmbDefGroup.Items.Add("6901 - DeliveryReports")
                    cmbDefGroup.Items.Add("8901 - PackingReports")
            End Select

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try

    End Sub

#End Region
#Region "Menu"
    ''' <summary>
    ''' Resets both file-name boxes, both record lists and both tables, so data loaded for one view
    ''' does not carry into the next.
    ''' </summary>
    Private Sub clearSelection()
        Try
            Me.txtFileName_1.Text = ""
            Me.txtFileName_2.Text = ""
            masterList.Clear()
            detailList.Clear()
            tablem.Clear()
            tabled.Clear()

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Reloads masterList from the menu list file and builds a two-level checkbox tree. The roots
    ''' are the items with group "Features", type "0" and id "1", and ExpandSub adds their children.
    ''' Each node keeps the value as Name, the id as Text and all five fields joined by ';' in Tag.
    ''' </summary>
    Public Sub setMenuList()
        Try
            Dim menuTemp As IEnumerable(Of renriZa.talderexRAFiles)

            masterList = renriZa.talderexRAFiles.talderexStreamRead(_talderexGV.talderexFileName("menulist", 1, 2, "", ""))

            menuTemp = From menu As renriZa.talderexRAFiles In masterList
           Where menu.fldGroup = "Features" And menu.fldType = "0" And menu.fldId = "1"


            menuTree.Nodes.Clear()
            menuTree.CheckBoxes = True
            For Each parMenu As renriZa.talderexRAFiles In menuTemp
                Dim parNode As TreeNode = New TreeNode
                parNode.Name = parMenu.fldValue
                ' The root filter fixes fldId at "1", so every root's Text is "1" and each root
                ' passes the same key to ExpandSub.
                parNode.Text = parMenu.fldId
                parNode.Tag = parMenu.fldGroup & ";" & parMenu.fldType & ";" & parMenu.fldId & ";" & parMenu.fldDescription & ";" & parMenu.fldValue

                parNode.BackColor = Color.Crimson
                parNode.ForeColor = Color.White
                menuTree.Nodes.Add(parNode)

            Next

            ' Children are added only after all roots exist; this loop walks menuTree.Nodes
            ' without adding to that collection.
            For Each parNode As TreeNode In menuTree.Nodes
                ExpandSub(parNode)
            Next

            ' ExpandAll runs last, so the nodes added at every level are shown open.
            menuTree.ExpandAll()

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Adds child nodes under n from the masterList items that talderexListObject returns for "=",
    ''' "List" and n.Text, skipping items whose value is "-". Children are drawn white on black,
    ''' unlike the crimson roots, and each one is then passed to ExpandMenu.
    ''' </summary>
    Private Sub ExpandSub(ByVal n As TreeNode)
        Try
            Dim menuTemp As List(Of renriZa.talderexRAFiles)
            menuTemp = _talderexGV.talderexListObject(masterList, "=", "List", n.Text, "", "", "", "")

            Dim mFilter = From menu As renriZa.talderexRAFiles In menuTemp
                          Where menu.fldValue <> "-"


            For Each parMenu As renriZa.talderexRAFiles In mFilter
                Dim parNode As TreeNode = New TreeNode
                parNode.Name = parMenu.fldValue
                parNode.Text = parMenu.fldId
                parNode.Tag = parMenu.fldGroup & ";" & parMenu.fldType & ";" & parMenu.fldId & ";" & parMenu.fldDescription & ";" & parMenu.fldValue

                parNode.BackColor = Color.Black
                parNode.ForeColor = Color.White
                n.Nodes.Add(parNode)
            Next

            ' ExpandMenu gets every child of n, including any that were already under n before
            ' this call.
            For Each parNode As TreeNode In n.Nodes
                ExpandMenu(parNode)
            Next

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try


    End Sub

#End Region

End Class
