' Edits a pair of settings files, a master and a detail, either as grids or as a checkable menu
' tree. The two paths sit in txtFileName_1 (master) and txtFileName_2 (detail), filled from the
' file dialog or the default-file combo. Tree loading reads both files into masterList and
' detailList and checks nodes stored as Enable. Saving walks the tree, rebuilds both lists from
' node tags and check marks, and writes them back. Each node's Tag holds
' group;type;id;description;value, and the first value token picks the list.
Partial Public Class settingsPanel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Helper instance whose talderexListObject and talderexFileName serve every lookup and file
    ''' name in this panel.
    ''' </summary>
    Private _talderexGV As New renriZa.renriZaVariables
    ''' <summary>
    ''' Records of the master file. markMenuRecursive replaces this list and btnSaveFiles_Click
    ''' rebuilds it, so ExpandMenu sees whichever set was filled last.
    ''' </summary>
    Dim masterList As New List(Of renriZa.talderexRAFiles)
    ''' <summary>
    ''' Records of the detail file, loaded and rebuilt together with masterList; dgvMaster_Click
    ''' filters it into tabled.
    ''' </summary>
    Dim detailList As New List(Of renriZa.talderexRAFiles)
    Dim tablem As New DataTable
    ''' <summary>
    ''' Backing table for dgvSubitem; dgvMaster_Click adds rows by position, so its columns must
    ''' take group, type, id, description and value in that order.
    ''' </summary>
    Dim tabled As New DataTable
    Dim listAll As Boolean = False

    ''' <summary>
    ''' Adds one teal child under nSub for each master record listed for the pair (parent text, nSub
    ''' text), then fills each child with its options. nSub must have a parent; for a root node
    ''' nSub.Parent is Nothing, and the error goes to the shared handler with no children added.
    ''' </summary>
    Private Sub ExpandMenu(ByVal nSub As TreeNode)
        Try
            Dim lstMenu As List(Of renriZa.talderexRAFiles)
            Dim lstItems As IEnumerable(Of renriZa.talderexRAFiles)

            lstMenu = _talderexGV.talderexListObject(masterList, "=", "List", nSub.Parent.Text, "", "", "", nSub.Text)
            lstItems = lstMenu.Where(AddressOf IsMenuEntry)
            For Each itm As renriZa.talderexRAFiles In lstItems
                Dim tNode As New TreeNode
                tNode.Name = itm.fldValue
                tNode.Text = itm.fldId
                ' The Tag keeps the whole record so markMenuRecursive and SaveMenuRecursive can
                ' rebuild it by splitting on ';'. A field that itself contains ';' would shift
                ' every later field.
                tNode.Tag = itm.fldGroup & ";" & itm.fldType & ";" & itm.fldId & ";" & itm.fldDescription & ";" & itm.fldValue
                tNode.BackColor = Color.Teal
                tNode.ForeColor = Color.White
                nSub.Nodes.Add(tNode)
            Next
            ' Every child of nSub is expanded, including any that were there before, so a second
            ' call on the same node adds its entries and their options again.
            For Each optNode As TreeNode In nSub.Nodes
                ExpandMenuOptions(optNode)
            Next
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one child under nOptions for each row of the menulist file whose fldId equals the
    ''' node's text, shown by its description. The file is read afresh on every call, once per entry
    ''' node that ExpandMenu visits.
    ''' </summary>
    Private Sub ExpandMenuOptions(ByVal nOptions As TreeNode)
        Try
            Dim lstOptions As List(Of renriZa.talderexRAFiles)
            Dim lstItems As IEnumerable(Of renriZa.talderexRAFiles)

            lstOptions = renriZa.talderexRAFiles.talderexStreamRead(_talderexGV.talderexFileName("menulist", 2, 2, "", ""))
            lstItems = lstOptions.Where(Function(itm) IsMenuOption(itm, nOptions))
            For Each itm As renriZa.talderexRAFiles In lstItems
                Dim tNode As New TreeNode
                tNode.Name = itm.fldValue
                tNode.Text = itm.fldDescription
                tNode.Tag = itm.fldGroup & ";" & itm.fldType & ";" & itm.fldId & ";" & itm.fldDescription & ";" & itm.fldValue
                nOptions.Nodes.Add(tNode)
            Next
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ' As in talderexSetup: an entry is any row but the header row; an option's fldId is its menu node's text.
    Private Function IsMenuEntry(ByVal itm As renriZa.talderexRAFiles) As Boolean
        Return itm.fldId <> "talderexObjectName"
    End Function

    Private Function IsMenuOption(ByVal itm As renriZa.talderexRAFiles, ByVal node As TreeNode) As Boolean
        Return itm.fldId = node.Text
    End Function

    ''' <summary>
    ''' Sets every descendant of startNode, at any depth, to nodeChecked; startNode itself is left
    ''' unchanged.
    ''' </summary>
    Private Sub CheckAllChildNodes(ByVal startNode As TreeNode, ByVal nodeChecked As Boolean)
        Try
            For Each subNode As TreeNode In startNode.Nodes
                subNode.Checked = nodeChecked
                If subNode.Nodes.Count > 0 Then
                    CheckAllChildNodes(subNode, nodeChecked)
                End If
            Next
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks up from startNode, checking each ancestor when nodeChecked is True. With False the
    ''' walk still runs but changes nothing, so unchecking never clears a parent. startNode must
    ''' have a parent, or the Nothing parent throws and goes to the handler.
    ''' </summary>
    Private Sub CheckAllParentNodes(ByVal startNode As TreeNode, ByVal nodeChecked As Boolean)
        Try
            Dim parentNode As TreeNode
            parentNode = startNode.Parent
            If nodeChecked Then parentNode.Checked = nodeChecked
            If Not parentNode.Parent Is Nothing Then
                CheckAllParentNodes(parentNode, nodeChecked)
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After an edit on the last row, moves the cursor on with moveNextColumngvItem, but only while
    ''' no mouse button is down, so a click that ends the edit keeps the clicked cell. The edited
    ''' cell is kept in celWasEndEdit for the CellEnter and SelectionChanged handlers.
    ''' </summary>
    Private Sub dgvMaster_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMaster.CellEndEdit
        Try
            celWasEndEdit = dgvMaster.CurrentCell
            Dim isEndEdit As Boolean = True
            If Control.MouseButtons = System.Windows.Forms.MouseButtons.None AndAlso isEndEdit Then
                If celWasEndEdit.RowIndex = dgvMaster.Rows.Count - 1 Then
                    If Not dgvMaster.CurrentCell Is Nothing AndAlso Not celWasEndEdit Is Nothing Then
                        moveNextColumngvItem()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors here are shown on the row rather than passed to the shared handler.
            dgvMaster.Rows(e.RowIndex).ErrorText = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Opens a combo box cell's drop-down as soon as it is entered, by sending F4.
    ''' </summary>
    Private Sub dgvMaster_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMaster.CellEnter
        Try
            Dim dgv As DataGridView
            ' While celWasEndEdit points to a row other than the current cell's, nothing is done,
            ' so a combo box reached by the move after an edit does not drop down.
            If Not celWasEndEdit Is Nothing AndAlso celWasEndEdit.RowIndex <> dgvMaster.CurrentCell.RowIndex Then
                Exit Sub
            End If
            dgv = CType(sender, DataGridView)
            If Not dgv(e.ColumnIndex, e.RowIndex).EditType Is Nothing Then
                ' The editing control type is compared by its full type name.
                If dgv(e.ColumnIndex, e.RowIndex).EditType.ToString = "System.Windows.Forms.DataGridViewComboBoxEditingControl" Then
                    SendKeys.Send("{F4}")
                End If
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub dgvMaster_CellValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvMaster.CellValidating
        Try
            If dgvMaster.Rows(e.RowIndex).IsNewRow Then Exit Sub
            If Not celWasEndEdit Is Nothing Then Exit Sub
        Catch ex As Exception
            dgvMaster.Rows(e.RowIndex).ErrorText = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Shows in dgvSubitem the detail records that Findmasterid matches, rebuilding tabled from
    ''' scratch on each click.
    ''' </summary>
    Private Sub dgvMaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvMaster.Click
        Try
            listAll = False
            Dim lstD As List(Of renriZa.talderexRAFiles) = Nothing

            ' FindAll returns an empty list when nothing matches, so the grid is then emptied
            ' rather than left with old rows.
            lstD = detailList.FindAll(AddressOf Findmasterid)
            tabled.Clear()
            If Not lstD Is Nothing Then
                For i As Integer = 0 To lstD.Count - 1
                    tabled.Rows.Add(lstD(i).fldGroup, lstD(i).fldType, lstD(i).fldId, lstD(i).fldDescription, lstD(i).fldValue)
                Next i
            End If
            ' b_Detail comes from the form's BindingContext for tabled, so it follows the same
            ' position as dgvSubitem, which is bound to that table below.
            b_Detail = Me.BindingContext(tabled)

            dgvSubitem.DataSource = tabled
            Call setLayout(dgvSubitem)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enter on the last row records the cell in celWasEndEdit and moves the cursor on, just as the
    ''' end of an edit does.
    ''' </summary>
    Private Sub dgvMaster_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvMaster.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Return
                    celWasEndEdit = dgvMaster.CurrentCell
                    If Not celWasEndEdit Is Nothing AndAlso celWasEndEdit.RowIndex = dgvMaster.Rows.Count - 1 Then
                        If Not dgvMaster.CurrentCell Is Nothing Then
                            moveNextColumngvItem()
                        End If
                    End If
            End Select
        Catch ex As Exception
            dgvMaster.Rows(dgvMaster.CurrentCell.RowIndex).ErrorText = ex.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Completes the move after an edit: when the current cell lies exactly one row below
    ''' celWasEndEdit in the same column, the cursor is moved on. For example, an edit ending at row
    ''' 3, column 2 followed by a move to row 4, column 2 triggers it, but a move to row 4, column 3
    ''' does not. A pressed mouse button skips it.
    ''' </summary>
    Private Sub dgvMaster_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvMaster.SelectionChanged
        Try
            If celWasEndEdit Is Nothing Then Exit Sub
            If Control.MouseButtons = System.Windows.Forms.MouseButtons.None Then
                If Not dgvMaster.CurrentCell Is Nothing AndAlso Not celWasEndEdit Is Nothing Then
                    If dgvMaster.CurrentCell.RowIndex = celWasEndEdit.RowIndex + 1 AndAlso dgvMaster.CurrentCell.ColumnIndex = celWasEndEdit.ColumnIndex Then
                        moveNextColumngvItem()
                    End If
                End If
            End If
        Catch ex As Exception
            dgvMaster.Rows(dgvMaster.CurrentCell.RowIndex).ErrorText = ex.ToString
        End Try
    End Sub

    Private Sub cmbFileType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFileType.SelectedIndexChanged
        Try
            Call clearSelection()
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills both path boxes from the chosen file: the chosen path goes to its own box and the
    ''' partner's name is derived from it.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Try
            Dim str As String

            Call clearSelection()
            str = OpenFileDialog1.FileName.ToString
            Dim pos As Integer = str.ToString.LastIndexOf(".")
            ' The character just before the last dot tells which half of the pair was opened, and
            ' the partner name is built from it. For example, "MENUO2.TALDEREX" pairs with
            ' "MENUO1.talderex". The partner always gets the extension ".talderex" (lower case, as
            ' talderexFileName names the settings files). A path with no dot makes pos -1, and
            ' Substring then throws.
            If str.Substring(pos - 1, 1) = "1" Then
                txtFileName_1.Text = str
                txtFileName_2.Text = str.Substring(0, pos - 1) & "2.talderex"
            Else
                txtFileName_1.Text = str.Substring(0, pos - 1) & "1.talderex"
                txtFileName_2.Text = str
            End If
            Exit Sub
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecks every node of the tree at any depth.
    ''' </summary>
    Private Sub clearCheckedMenu()
        Try
            If menuTree.Nodes.Count > 0 Then
                For Each tNode As TreeNode In menuTree.Nodes
                    RemoveMarkRecursive(tNode)
                Next
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub
    ''' <summary>
    ''' All marks are cleared first because markMenuRecursive only ever sets Checked to True, never
    ''' back to False.
    ''' </summary>
    Private Sub markCheckedMenu()
        Try
            Call clearCheckedMenu()
            If menuTree.Nodes.Count > 0 Then
                For Each tNode As TreeNode In menuTree.Nodes
                    markMenuRecursive(tNode)
                Next
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks sNode when its record's stored state reads Enable, then does the same for all its
    ''' descendants. Both files are read again from the text-box paths on every node, and the fresh
    ''' lists replace masterList and detailList.
    ''' </summary>
    Private Sub markMenuRecursive(ByVal sNode As TreeNode)
        Try
            Dim tkn() As String = Nothing
            Dim tkv() As String = Nothing
            Dim str As String
            masterList.Clear()
            detailList.Clear()
            masterList = renriZa.talderexRAFiles.talderexStreamRead(txtFileName_1.Text)
            detailList = renriZa.talderexRAFiles.talderexStreamRead(txtFileName_2.Text)
            tkn = Nothing
            tkv = Nothing
            tkn = sNode.Tag.Split(";")
            ' tkv(0) is the first comma-separated token of the node's value; it alone decides
            ' which list the state is looked up in.
            tkv = tkn(4).ToString.Split(",")
            ' The text after the first six characters of the value's first token is read as a
            ' number. Above zero means the state is looked up in the detail file, otherwise in the
            ' master file. A shorter token throws here, so the node stays unchecked and its
            ' children are not visited.
            If Val(Trim(tkv(0).ToString).Substring(6)) > 0 Then
                ' The lookup passes group, id and description from the Tag with the type last. The
                ' stored value comes back as a comma list whose second token holds the state,
                ' compared without case, so "Enable" and "ENABLE" both check the node.
                str = _talderexGV.talderexListObject(detailList, "=", "Value", tkn(0), tkn(2), tkn(3), "", tkn(1))
                tkv = str.Split(",")
                ' A value with no comma carries no state and leaves the node unchecked.
                If tkv.Length > 1 Then
                    If Trim(tkv(1).ToLower) = "enable" Then sNode.Checked = True
                End If
            Else
                str = _talderexGV.talderexListObject(masterList, "=", "Value", tkn(0), tkn(2), tkn(3), "", tkn(1))
                tkv = str.Split(",")
                If tkv.Length > 1 Then
                    If Trim(tkv(1).ToLower) = "enable" Then sNode.Checked = True
                End If
            End If
            For Each subNode As TreeNode In sNode.Nodes
                markMenuRecursive(subNode)
            Next
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub RemoveMarkRecursive(ByVal sNode As TreeNode)
        Try
            sNode.Checked = False
            For Each subNode As TreeNode In sNode.Nodes
                RemoveMarkRecursive(subNode)
            Next
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns sNode, then its descendants, into records appended to masterList or detailList in
    ''' parent-before-child order. The state token comes from the check mark: the value
    ''' "x,Disable,7" on a checked node is saved as "x,Enable,7", and "x" with no state becomes
    ''' "x,Enable".
    ''' </summary>
    Private Sub SaveMenuRecursive(ByVal sNode As TreeNode)
        Try
            Dim tn As New renriZa.talderexRAFiles
            Dim j As Integer

            Dim tkn() As String = Nothing
            Dim tkv() As String = Nothing
            tkn = Nothing
            tkn = sNode.Tag.Split(";")
            tn.fldGroup = tkn(0).ToString
            tn.fldType = tkn(1).ToString
            tn.fldId = tkn(2).ToString
            tn.fldDescription = tkn(3).ToString
            tkv = tkn(4).ToString.Split(",")
            tn.fldValue = tkv(0).ToString
            If tkv.Count > 1 Then
                If sNode.Checked = True Then
                    tkv(1) = "Enable"
                Else
                    tkv(1) = "Disable"
                End If
                For j = 1 To tkv.Count - 1
                    tn.fldValue &= "," & tkv(j).ToString
                Next
            Else
                If sNode.Checked = True Then
                    tn.fldValue &= ",Enable"
                Else
                    tn.fldValue &= ",Disable"
                End If
            End If
            ' Same split as in markMenuRecursive. For example, a first token "abcdef2" gives
            ' Val("2") = 2 and goes to detailList, while a token of exactly six characters gives
            ' Val("") = 0 and goes to masterList. A shorter token throws, so the node and its
            ' whole subtree are left out of the save.
            If Val(Trim(tkv(0).ToString).Substring(6)) > 0 Then
                detailList.Add(tn)
            Else
                masterList.Add(tn)
            End If
            For Each subNode As TreeNode In sNode.Nodes
                SaveMenuRecursive(subNode)
            Next
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both lists from the whole tree and writes them, master first, to the paths from
    ''' strFileToSave. Save type 0 also writes the same lists to a twin pair, type 1 writes only the
    ''' chosen pair, and any other selection writes nothing.
    ''' </summary>
    Private Sub btnSaveFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveFiles.Click
        Try
            Dim flist() As String
            masterList.Clear()
            detailList.Clear()

            If menuTree.Nodes.Count > 0 Then
                For Each tNode As TreeNode In menuTree.Nodes
                    SaveMenuRecursive(tNode)
                Next
            End If
            ' flist(0) receives masterList and flist(1) detailList, so strFileToSave must return
            ' at least two paths.
            flist = strFileToSave()
            Select Case cmbSaveType.SelectedIndex
                Case 0
                    Dim idx As Integer
                    renriZa.talderexRAFiles.talderexStreamWrite(flist(0), masterList)
                    renriZa.talderexRAFiles.talderexStreamWrite(flist(1), detailList)
                    ' The start index is where the file name begins within the path, so a dot in a
                    ' folder name is skipped. A file name without a dot gives -1, and the twin
                    ' paths then throw after the chosen pair has already been written.
                    idx = flist(0).ToString.IndexOf(".", flist(0).Length - System.IO.Path.GetFileName(flist(0)).Length)
                    ' The twin set is named by the character two places before the first dot. For
                    ' example, "SETO1.TALDEREX" is also written as "SETT1.TALDEREX", and any other letter
                    ' there gives "..O1"/"..O2". IndexOf takes the first dot of the file name,
                    ' and both paths are cut at the master path's position, so they must line up
                    ' up to that dot.
                    If flist(0).Substring(idx - 2, 1) = "O" Then
                        renriZa.talderexRAFiles.talderexStreamWrite(flist(0).Substring(0, idx - 2) & "T1" & flist(0).Substring(idx), masterList)
                        renriZa.talderexRAFiles.talderexStreamWrite(flist(1).Substring(0, idx - 2) & "T2" & flist(1).Substring(idx), detailList)
                    Else
                        renriZa.talderexRAFiles.talderexStreamWrite(flist(0).Substring(0, idx - 2) & "O1" & flist(0).Substring(idx), masterList)
                        renriZa.talderexRAFiles.talderexStreamWrite(flist(1).Substring(0, idx - 2) & "O2" & flist(1).Substring(idx), detailList)
                    End If
                Case 1
                    renriZa.talderexRAFiles.talderexStreamWrite(flist(0), masterList)
                    renriZa.talderexRAFiles.talderexStreamWrite(flist(1), detailList)
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Designer setup errors go to the shared handler instead of leaving the constructor.
    ''' </summary>
    Public Sub New(ByVal ParamArray parval() As Object)
        Try
            ' This call is required by the designer.
            InitializeComponent()
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds both paths for the chosen default file. Argument 1 names the file loaded into
    ''' masterList and 2 the one loaded into detailList. The file type index is passed one-based, so
    ''' the first type gives 1 and no selection (-1) gives 0.
    ''' </summary>
    Private Sub cmbDefFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDefFile.SelectedIndexChanged
        Try
            Dim ftype As String
            Dim ix As Integer
            Call clearSelection()
            ix = cmbFileType.SelectedIndex()
            ftype = cmbDefFile.Text.ToLower
            txtFileName_1.Text = _talderexGV.talderexFileName(ftype, 1, ix + 1, cmbSelectXorB.Text.ToLower, "")
            txtFileName_2.Text = _talderexGV.talderexFileName(ftype, 2, ix + 1, cmbSelectXorB.Text.ToLower, "")
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mode 0 calls generateList, mode 1 sets the tree's check marks from the files, and any other
    ''' selection does nothing.
    ''' </summary>
    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Try
            Select Case cmbEditType.SelectedIndex
                Case 0
                    Call generateList()
                Case 1
                    Call markCheckedMenu()
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Try
            OpenFileDialog1.Title = "Please Select a File"
            ' The dialog starts in the folder stored under talderexPath/settingspath in the
            ' initialization list.
            OpenFileDialog1.InitialDirectory = _talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "settingspath", "", "", "")
            ' The dialog result is not checked here; the FileOk handler fills the path boxes, and
            ' it runs only when a file is confirmed.
            OpenFileDialog1.ShowDialog()
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

End Class
