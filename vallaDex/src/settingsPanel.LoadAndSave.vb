' Edits settings records held as five string fields (group, type, id, description, value) in a
' master grid and a detail grid, each bound to its own DataTable. Load builds both tables and
' their binding managers, then sets the combo boxes. A change of settingType fills the two
' file-name boxes that generateList reads from and tsbSave writes to. tsbSave copies the master
' grid rows into talderexRAFiles objects, sorts them by a rule chosen from the file name, and
' writes one or two files. The tables, b_Master, b_Detail and celWasEndEdit are form state shared
' by these handlers, so InitializeBindingDetail must run before any of them.
Imports renriZa
Partial Public Class settingsPanel
  Inherits System.Windows.Forms.Form


  Private Sub settingsPanel_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    ' Make Sure that No Garbage Data are left behind
    _talderexGV.talderexPopulatemList("", "")
  End Sub

  Private Sub settingsPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      ' Runs first so the tables and binding managers exist before any combo change raises its
      ' handler.
      InitializeBindingDetail()
      ' When this changes the index it raises settingType_SelectedIndexChanged at once, so the
      ' file names are built while cmbFileType and cmbSelectXorB still hold whatever they had
      ' before the next lines set them.
      settingType.SelectedIndex = 3
      cmbEditType.SelectedIndex = 0
      cmbFileType.SelectedIndex = 0
      cmbSaveType.SelectedIndex = 0
      cmbDefFile.SelectedIndex = 0
      cmbSelectXorB.SelectedIndex = 0
      cmbSaveXorB.SelectedIndex = 0

      ' Only the "SC" value reshapes the form; any other value keeps every tab and the header
      ' panel.
      Select Case renriZaVariables.galreniaDictionary.Item("versionName")
        Case Is = "SC"
          ' Selected first: Mono leaves the page hidden when removing the others makes it the selected one.
          TabControl1.SelectedTab = TabPageSetDefaults
          TabControl1.TabPages.Remove(TabPageFile)
          TabControl1.TabPages.Remove(TabPageMenu)
          TabControl1.TabPages.Remove(TabPageImage)
          TabControl1.TabPages.Remove(TabPageEncrypt)
          ' With this text, Findmasterid takes the group and id from cmbDefGroup rather than from
          ' the selected grid row.
          cmbEditType.SelectedItem = "Set Defaults"
          PnlHead.Visible = False
      End Select

    Catch ex As Exception
      ' The exception goes to talderexErrorHandler and is not rethrown, so the form still opens
      ' with whatever setup finished before the failure.
      talderexErrorHandler(ex)
    Finally
    End Try
  End Sub

  ''' <summary>
  ''' Adding a column name that a table already has throws DuplicateNameException, so this must run
  ''' only once per form instance; the grids take their columns from these tables.
  ''' </summary>
  Public Sub InitializeBindingDetail()
    Try
      'Create a Table/ DataGridView for the last Extracted fields
      tablem.Columns.Add("fldGroup", GetType(String))
      tablem.Columns.Add("fldType", GetType(String))
      tablem.Columns.Add("fldId", GetType(String))
      tablem.Columns.Add("fldDescription", GetType(String))
      tablem.Columns.Add("fldValue", GetType(String))

      ' The form's BindingContext gives the same manager the grid uses for tablem, so AddNew and
      ' EndCurrentEdit through b_Master act on the rows shown in dgvMaster.
      b_Master = Me.BindingContext(tablem)
      ' The grid shows DefaultView, so rows appear ordered by group, then id, then value, whatever
      ' order they were added in.
      tablem.DefaultView.Sort = "fldGroup, fldId, fldValue"
      dgvMaster.DataSource = tablem
      setLayout(dgvMaster)
      '\Create a Table/ DataGridView for the last Extracted fields


      tabled.Columns.Add("fldGroup", GetType(String))
      tabled.Columns.Add("fldType", GetType(String))
      tabled.Columns.Add("fldId", GetType(String))
      tabled.Columns.Add("fldDescription", GetType(String))
      tabled.Columns.Add("fldValue", GetType(String))

      b_Detail = Me.BindingContext(tabled)
      tabled.DefaultView.Sort = "fldGroup, fldId, fldValue"
      dgvSubitem.DataSource = tabled
      setLayout(dgvSubitem)
    Catch ex As Exception
      talderexErrorHandler(ex)
    Finally
    End Try
  End Sub

  ''' <summary>
  ''' A column name missing from the grid makes Columns(...) return Nothing, and the next property
  ''' access throws, so the styling after that point is skipped.
  ''' </summary>
  Private Sub setLayout(ByVal dgrid As DataGridView)
    Try
      With dgrid
        .RowsDefaultCellStyle.BackColor = Color.GhostWhite
        .AlternatingRowsDefaultCellStyle.BackColor = Color.White
        .AutoGenerateColumns = True

        .Columns("fldGroup").DisplayIndex = 0
        .Columns("fldGroup").HeaderText = "Group"
        .Columns("fldGroup").Width = 150

        .Columns("fldType").DisplayIndex = 1
        .Columns("fldType").HeaderText = "Type"
        .Columns("fldType").Width = 100

        .Columns("fldId").DisplayIndex = 2
        .Columns("fldId").HeaderText = "ID"
        .Columns("fldId").Width = 200

        .Columns("fldDescription").DisplayIndex = 3
        .Columns("fldDescription").HeaderText = "Description"
        .Columns("fldDescription").Width = 250

        .Columns("fldValue").DisplayIndex = 4
        .Columns("fldValue").HeaderText = "Value"
        .Columns("fldValue").Width = 480
      End With
    Catch ex As Exception
      talderexErrorHandler(ex)
    Finally

    End Try
  End Sub

  Private Sub tsbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSave.Click
    Try
      If dgvMaster.Rows.Count > 0 Then
        Dim raFiles As New List(Of talderexRAFiles)
        ' Commits any pending edit on the current row of tablem before the rows are read.
        b_Master.EndCurrentEdit()
        Dim detRow As Integer
        ' Rows are read in the grid's display order, which follows the DefaultView sort.
        For detRow = 0 To dgvMaster.RowCount - 1
          Dim x As New talderexRAFiles()
          ' Only a Nothing group cell skips a row. Empty bound cells hold DBNull, whose ToString
          ' is "", so they are saved as empty text. A Nothing in any other cell of a kept row
          ' throws and ends the whole save before anything is written.
          If dgvMaster(dgvMaster.Columns("fldGroup").Index, detRow).Value IsNot Nothing Then
            x.fldGroup = dgvMaster(dgvMaster.Columns("fldGroup").Index, detRow).Value.ToString
            x.fldType = dgvMaster(dgvMaster.Columns("fldType").Index, detRow).Value.ToString
            x.fldId = dgvMaster(dgvMaster.Columns("fldId").Index, detRow).Value.ToString
            x.fldDescription = dgvMaster(dgvMaster.Columns("fldDescription").Index, detRow).Value.ToString
            x.fldValue = dgvMaster(dgvMaster.Columns("fldValue").Index, detRow).Value.ToString
            raFiles.Add(x)
          End If
        Next
        If raFiles.Count > 0 Then
          ' If strFileToSave failed it returned Nothing, so the fileNames(0) below throws and
          ' nothing is saved; only the master name is used in this method.
          Dim fileNames As String() = strFileToSave()
          Dim sortedNames As New List(Of talderexRAFiles)()

          ' Names shorter than six characters are padded before the first six are compared.
          Select Case (System.IO.Path.GetFileNameWithoutExtension(fileNames(0)).PadRight(6).Substring(0, 6).ToLower)
            ' Case-insensitive prefix test: "_00667abc.xml" gives "_00667" and sorts by
            ' description only, while "abc.xml" pads to "abc   " and takes the five-key sort.
            Case Is = "_00667".ToLower
              sortedNames = (From file In raFiles
                  Order By file.fldDescription).ToList
            Case Else
              ' LINQ Order By is stable, so rows equal in all five keys keep their grid order.
              sortedNames = (From file In raFiles
                  Order By file.fldGroup,
                file.fldType, file.fldId,
                file.fldValue, file.fldDescription).ToList
          End Select

          ' Index 0 writes the file and its paired copy, index 1 writes only the file, and any
          ' other index writes nothing.
          Select Case cmbSaveType.SelectedIndex
            Case 0
              talderexRAFiles.talderexStreamWrite(fileNames(0), sortedNames)
              ' A file named "callato" gets no paired copy.
              If System.IO.Path.GetFileNameWithoutExtension(fileNames(0)).ToLower <> "callato".ToLower Then
                ' The paired copy swaps the two characters before the file name's first ".": if
                ' the first of them is "O" it becomes "T1", otherwise "O1". Example: "SETO1.talderex" has sPos = 5
                ' and "O" at index 3, so the copy is "SETT1.talderex".
                Dim sPos As Integer = fileNames(0).ToString.IndexOf(".", fileNames(0).Length - System.IO.Path.GetFileName(fileNames(0)).Length)
                ' The search for "." starts at the first character of the file name, so dots in
                ' directory names are ignored. The "O" test is case-sensitive, so a lower-case "o"
                ' also gives "O1". If the file name has no dot, sPos is -1 and Substring throws
                ' after the first file was already written, so no copy is made.
                If fileNames(0).Substring(sPos - 2, 1) = "O" Then
                  talderexRAFiles.talderexStreamWrite(fileNames(0).Substring(0, sPos - 2) & "T1" & fileNames(0).Substring(sPos), sortedNames)
                Else
                  talderexRAFiles.talderexStreamWrite(fileNames(0).Substring(0, sPos - 2) & "O1" & fileNames(0).Substring(sPos), sortedNames)
                End If
              End If
            Case 1
              talderexRAFiles.talderexStreamWrite(fileNames(0), sortedNames)
          End Select
        End If
      End If

    Catch ex As Exception
      talderexErrorHandler(ex)
    Finally
    End Try
  End Sub

  ''' <summary>
  ''' Returns {master name, detail name}, or Nothing if an exception occurred.
  ''' </summary>
  Private Function strFileToSave() As String()
    ''**********************************************************************
    '' Description: Determines the file 1(master) and 2(detail) to save 
    ''              Return string array.
    ''**********************************************************************
    Try
      Dim strFile As String
      Dim strFile1 As String = String.Empty
      Dim strFile2 As String = String.Empty

      ' Every "XML" or "xml" in the path is replaced with the chosen lower-case type, not only the
      ' extension. Example: "set.XML" with "TALDEREX" chosen gives "set.talderex". Mixed case such as "Xml"
      ' is left as it is.
      strFile = cmbSaveXorB.Text.ToLower
      Select Case strFile.ToLower
        Case "TALDEREX".ToLower
          strFile1 = txtFileName_1.Text.Replace("XML", strFile).Replace("xml", strFile)
          strFile2 = txtFileName_2.Text.Replace("XML", strFile).Replace("xml", strFile)
        Case "XML".ToLower
          ' Reverse case: "set.TALDEREX" or "set.talderex" becomes "set.xml", while "Talderex" is
          ' left unchanged.
          strFile1 = txtFileName_1.Text.Replace("TALDEREX", strFile).Replace("talderex", strFile)
          strFile2 = txtFileName_2.Text.Replace("TALDEREX", strFile).Replace("talderex", strFile)
      End Select

      ' If the chosen type is neither TALDEREX nor XML, both names stay empty.
      Dim arryfName As String() = New String() {strFile1, strFile2}
      Return arryfName

    Catch ex As Exception
      talderexErrorHandler(ex)
      Return Nothing
    Finally
    End Try
  End Function

  ''' <summary>
  ''' After an edit, moves the current dgvMaster cell one field to the right in the order group,
  ''' type, id, description, value, and wraps from value back to group. It depends on celWasEndEdit
  ''' having been set to the edited cell before the call.
  ''' </summary>
  Private Sub moveNextColumngvItem()
    Try
      Dim moveCol As String = String.Empty
      Dim colNum As Integer = 0
      Dim moveRow As Integer = 0
      ' A row index of 0 or less leaves moveRow at 0.
      If celWasEndEdit.RowIndex > 0 Then moveRow = celWasEndEdit.RowIndex
      Select Case celWasEndEdit.OwningColumn.Name
        Case Is = "fldGroup" : moveCol = "fldType"
        Case Is = "fldType" : moveCol = "fldId"
        Case Is = "fldId" : moveCol = "fldDescription"
        Case Is = "fldDescription" : moveCol = "fldValue"
        Case Is = "fldValue"
          moveCol = "fldGroup"
          ' The row is read before tsbAdd runs, so after a new row is added the caret goes to the
          ' group column of the row that was current before the add.
          moveRow = dgvMaster.CurrentCell.RowIndex
          ' Finishing the value of the last row adds a new row through tsbAdd_Click.
          If celWasEndEdit.RowIndex = (dgvMaster.Rows.Count - 1) Then tsbAdd.PerformClick()
      End Select

      ' Finds the column's collection index by name. If moveCol is still empty because the edited
      ' column had another name, colNum stays 0 and the caret goes to the first column.
      For i As Integer = 0 To dgvMaster.Columns.Count - 1
        If dgvMaster.Columns.Item(i).Name = moveCol Then colNum = i
      Next
      dgvMaster.CurrentCell = dgvMaster(colNum, moveRow)
      ' Reset the Cell that was End Edited.
      celWasEndEdit = Nothing

    Catch ex As Exception
      talderexErrorHandler(ex)
    Finally
    End Try
  End Sub

  Private Sub tsbAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbAdd.Click
    Try
      ' AddNew appends a row to tablem through its binding manager and makes it the current one in
      ' dgvMaster.
      b_Master.AddNew()
    Catch ex As Exception
      talderexErrorHandler(ex)
    Finally
    End Try
  End Sub

  Private Sub tsbAddd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbAddd.Click
    Try
      ' Does the same for tabled and dgvSubitem.
      b_Detail.AddNew()
    Catch ex As Exception
      talderexErrorHandler(ex)
    Finally
    End Try
  End Sub

  ''' <summary>
  ''' Shows errorMessage on the dgvMaster cell at column cValue, row rValue; the column comes before
  ''' the row. Indexes outside the grid throw and are passed to the error handler.
  ''' </summary>
  Private Sub gep1(ByVal errorMessage As String, ByVal cValue As Integer, ByVal rValue As Integer)
    Try
      Dim oCell As DataGridViewCell
      oCell = dgvMaster.Rows(rValue).Cells(cValue)
      oCell.ErrorText = errorMessage
    Catch ex As Exception
      talderexErrorHandler(ex)
    Finally
    End Try
  End Sub

  ''' <summary>
  ''' Fills both file-name boxes from the selected setting type. The 1 and 2 pick the master and
  ''' detail names, and the file-type index is passed one-based, so the first entry is 1.
  ''' </summary>
  Private Sub settingType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles settingType.SelectedIndexChanged
    Try
      clearSelection()
      txtFileName_1.Text = _talderexGV.talderexFileName(settingType.Text.ToLower, 1, cmbFileType.SelectedIndex + 1, cmbSelectXorB.Text.ToLower, "")
      txtFileName_2.Text = _talderexGV.talderexFileName(settingType.Text.ToLower, 2, cmbFileType.SelectedIndex + 1, cmbSelectXorB.Text.ToLower, "")
    Catch ex As Exception
      talderexErrorHandler(ex)
    Finally
    End Try
  End Sub

  Private Sub generateList()
    Try
      ' Both files are read from the boxes as they stand, while tsbSave rewrites the type first,
      ' so a list loaded here may be saved under another type.
      masterList = talderexRAFiles.talderexStreamRead(txtFileName_1.Text)
      detailList = talderexRAFiles.talderexStreamRead(txtFileName_2.Text)

      ' Both tables are emptied before reloading, so rows from a previous file never mix with the
      ' new ones; if masterList is Nothing the master grid is left empty.
      tabled.Clear()
      tablem.Clear()

      If masterList IsNot Nothing Then
        For i As Integer = 0 To masterList.Count - 1
          tablem.Rows.Add(masterList(i).fldGroup,
          masterList(i).fldType,
          masterList(i).fldId,
          masterList(i).fldDescription,
          masterList(i).fldValue)
        Next
      End If

    Catch ex As Exception
      talderexErrorHandler(ex)
    Finally
    End Try
  End Sub

  Private Sub tsbExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbExit.Click
    Try
      ' Close disposes a form shown with Show, which raises settingsPanel_Disposed.
      Me.Close()
    Catch ex As Exception
      talderexErrorHandler(ex)
    Finally
    End Try
  End Sub

  ''' <summary>
  ''' Compares group and id only; type, description and value are ignored.
  ''' </summary>
  Private Function Findmasterid(ByVal value As talderexRAFiles) As Boolean
    ''*********************************************************************** 
    '' Description: function to Determined if the master account is already on the master list 
    '' Returns: (Boolean) True when the group and id of the value match the selection 
    ''*********************************************************************** 
    Try
      Dim sGroup As String,   sID As String
      sGroup = String.Empty
      sID = String.Empty

      Select Case cmbEditType.Text.ToLower
        Case Is = "Set Defaults".ToLower
          ' Text before the first "-" is the group and text between the first and second is the
          ' id, so "SYS - 12" gives "SYS" and "12". Without a "-" the index 1 throws and the
          ' function returns False.
          sGroup =cmbDefGroup.Text.Split(CType("-", Char))(0).Trim
          sID =cmbDefGroup.Text.Split(CType("-", Char))(1).Trim
        Case Else
          If dgvMaster.SelectedRows.Count > 0 Then
            ' Cells(0) and Cells(2) are fldGroup and fldId, by the order the columns were added. A
            ' DBNull cell fails conversion to String, and the function returns False.
            sGroup = dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(0).Value
            sID = dgvMaster.Rows(dgvMaster.SelectedRows(0).Index).Cells(2).Value
          End If
      End Select

      If value.fldGroup = sGroup And value.fldId = sID Then
        Return True
      Else
        Return False
      End If

    Catch ex As Exception
      talderexErrorHandler(ex)
      Return False
    Finally
    End Try
  End Function

End Class
