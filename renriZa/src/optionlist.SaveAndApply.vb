' Keeps two grids in step: dgvCurrent holds the settings of the group named by groupString, and
' dgvOptions holds the choices offered for a selected setting. Clicking a current row passes its
' fldType to populateListd. Clicking a choice copies its value back and, for DateType, BalanceType
' and DefaultView settings, also reconfigures the date pickers, period text and labels.
' saveCurrent appends the grid rows to the shared mlist, writes the list to a file picked by Ftype
' and re-reads some global lists; saveData writes the rows as MySQL UPDATE statements to a table
' picked by the group code. tsbdefault rebinds dgvCurrent from mlist.
Imports renriZa.renriZaVariables
Imports MySql.Data.MySqlClient
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    'Current list that match the parameters passed

    Private Function locateCurrentID()
        ' Looks for the dgvOptions row whose fldValue equals the fldValue of the row selected in
        ' dgvCurrent, then selects that row, scrolls to it and makes its cell current. It returns
        ' False when dgvCurrent is empty or an error is handled, Nothing once a match is found,
        ' and True when the loop finds no match. No match includes the case where dgvCurrent has
        ' no visible selected row.
        Try
            ' Full-row mode and a cleared selection leave at most the matched row highlighted.
            dgvOptions.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            dgvOptions.ClearSelection()
            Dim indexNo As Int32 = 0
            If dgvCurrent.RowCount = 0 Then Return False
            For Each row As DataGridViewRow In dgvOptions.Rows
                If dgvCurrent.SelectedRows.Count > 0 Then
                    If dgvCurrent.SelectedRows(0).Visible Then
                        If dgvOptions.Rows(indexNo).Cells("fldValue").Value = dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldValue").Value Then
                            dgvOptions.Rows(indexNo).Selected = True
                            dgvOptions.FirstDisplayedScrollingRowIndex = indexNo
                            dgvOptions.CurrentCell = dgvOptions.Rows(indexNo).Cells("fldValue")
                            Return Nothing
                        End If
                    End If
                End If
                ' indexNo has to advance on every pass, matching or not, so that Rows(indexNo)
                ' stays the row the For Each is visiting.
                indexNo += 1
            Next
            Return True
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return False
        End Try
    End Function

    Private Sub dgvCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvCurrent.Click
        Try
            ' An empty grid exits quietly. With rows but no selection, SelectedRows.Item(0) throws
            ' and the handler takes the error.
            If dgvCurrent.Rows.Count < 1 Then Exit Sub
            populateListd(dgvCurrent.Item(dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows.Item(0).Index).Value)
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub saveCurrent()
        Try
            ' Nothing is saved when the grid is empty.
            If dgvCurrent.Rows.Count > 0 Then
                Dim idxNo As Integer = 0
                Dim groupValue As String
                Dim checkString() As String = groupString.Split("-")
                groupValue = checkString(0)
                ' Group "0022" skips the lookup on the bare code; every other code is looked up
                ' once by itself and again below with the full groupString, so a compound string
                ' such as "8311-MonthlyAttendance" is handled under both "8311" and the full
                ' string.
                Select Case groupValue
                    Case "0022"
                        'group
                    Case Else
                        idxNo = talderexGV.talderexListObject(mlist, "-", "List", groupValue, idString, "", "", "")

                End Select
                idxNo = talderexGV.talderexListObject(mlist, "-", "List", groupString, idString, "", "", "")
                For idx = 0 To dgvCurrent.RowCount - 1
                    Dim fi As New talderexRAFiles
                    ' A row whose fldGroup cell is Nothing, such as an empty trailing row, is left
                    ' out. Every kept row becomes a new talderexRAFiles holding all five cells as
                    ' strings. If any of the other four cells is Nothing, ToString throws and the
                    ' handler is reached before anything is written.
                    If dgvCurrent.Item(dgvCurrent.Columns("fldGroup").Index, idx).Value IsNot Nothing Then
                        fi.fldGroup = dgvCurrent.Item(dgvCurrent.Columns("fldGroup").Index, idx).Value.ToString
                        fi.fldType = dgvCurrent.Item(dgvCurrent.Columns("fldType").Index, idx).Value.ToString
                        fi.fldId = dgvCurrent.Item(dgvCurrent.Columns("fldId").Index, idx).Value.ToString
                        fi.fldDescription = dgvCurrent.Item(dgvCurrent.Columns("fldDescription").Index, idx).Value.ToString
                        fi.fldValue = dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, idx).Value.ToString
                        mlist.Add(fi)
                    End If
                Next
                Select Case Ftype.ToLower
                    Case "clientinitialize"
                        ' A client's initialize file is written back where it was read, in the
                        ' client folder of menuSpecOf; every other type shares one file name.
                        talderexRAFiles.talderexStreamWrite(talderexGV.talderexFileName("initialize", 1, 2, "", menuSpecOf), mlist)
                    Case Else
                        talderexRAFiles.talderexStreamWrite(talderexGV.talderexFileName(Ftype, 1, 2, "", ""), mlist)
                End Select
                ' The re-read comes after the write so the global lists match what was just saved;
                ' clientinitialize writes a per-client file and is not re-read here.
                Select Case Ftype.ToLower
                    Case "custom"
                        'Refresh global list
                        mlistCustom = talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName(Ftype, 1, 2, "", ""))
                    Case "initialize", "pathsetup"
                        'Refresh global list
                        mlistInitialize = talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName(Ftype, 1, 2, "", ""))
                End Select
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub saveData()
        Try
            If dgvCurrent.Rows.Count > 0 Then
                Dim affectedRow As Integer
                Dim tableName As String = String.Empty
                ' Only the code before the first "-" chooses the path. "0010" updates one terminal
                ' record, and any other code updates the defaults table row by row; every literal
                ' goes through sqlText first.
                Select Case groupString.Split("-")(0)
                    Case "0010"
                        ' The terminal table lives in the fixed talderex database, and its name
                        ' comes from dlistInfoplus under the TableTerminal key for this code.
                        tableName = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", groupString.Split("-")(0), "", "TableTerminal", "", "")
                        ' Only the first grid row is used. Its description and value overwrite the
                        ' record whose fldgroup equals the counterNo entry of galreniaDictionary.
                        affectedRow = talderexDbsTool.talderexExecuteSQL("UPDATE " & tableName & " SET " & "flddescription = '" & sqlText(dgvCurrent.Rows(0).Cells("flddescription").Value) & "', " _
                                                                            & "fldvalue = '" & sqlText(dgvCurrent.Rows(0).Cells("fldvalue").Value) & "' WHERE " _
                                                                            & "fldgroup = '" & sqlText(galreniaDictionary("counterNo")) & "'", 0, False)
                        ' The shared dictionary takes the new company id and version straight from
                        ' the same row, so later code sees them without re-reading.
                        galreniaDictionary("companyId") = dgvCurrent.Rows(0).Cells("flddescription").Value
                        galreniaDictionary("versionName") = dgvCurrent.Rows(0).Cells("fldtype").Value
                        tableName = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0034", "", "TableDefaults", "", "")
                        ' The database name is the part of the table name before the first
                        ' underscore, so a table named abc_defaults is read from the database
                        ' talderexDatabaseName gives for abc.
                        tableName = talderexGV.talderexDatabaseName(tableName.Split("_")(0), False, "") & "." & tableName
                        ' The company name is read back from group 0012 of the defaults table
                        ' after the update.
                        galreniaDictionary("companyName") = talderexDbsTool.talderexScalarDataValue("fldvalue", tableName, "fldgroup = '0012' AND " _
                                                                                                       & "flddescription = 'Company Name'", False)
                    Case Else
                        tableName = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", groupString.Split("-")(0), "", "TableDefaults", "", "")
                        tableName = talderexGV.talderexDatabaseName(tableName.Split("_")(0), False, "") & "." & tableName
                        ' Each row is matched on fldgroup, flddescription and fldid together, and
                        ' only fldvalue is changed.
                        For Each dRow As DataGridViewRow In Me.dgvCurrent.Rows
                            ' The new-row placeholder carries no key values and is skipped.
                            If dRow.IsNewRow Then Continue For
                            affectedRow = talderexDbsTool.talderexExecuteSQL("UPDATE " & tableName & " " _
                                                                    & "SET fldvalue = '" & sqlText(dRow.Cells("fldvalue").Value) & "' " _
                                                                    & "WHERE fldgroup = '" & sqlText(dRow.Cells("fldgroup").Value) & "' AND " _
                                                                    & "flddescription = '" & sqlText(dRow.Cells("flddescription").Value) & "'  " _
                                                                    & "AND fldid = '" & sqlText(dRow.Cells("fldid").Value) & "'", 0, False)
                        Next

                        'refresh global table afterwards for master setup
                        defaultTbl = talderexDbsTool.GetListTable("SELECT * FROM " & tableName & " ORDER BY NULL", 1, False)


                End Select

            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub dgvOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvOptions.Click
        Try
            Dim checkString() As String = groupString.Split("-")
            ' groupValue is the code before the first "-". Only 0010 also copies the option's id
            ' and group into the description and type columns.
            Dim groupValue As String = checkString(0)

            If groupValue = "0010" Then
                dgvCurrent.Item(dgvCurrent.Columns("fldDescription").Index, dgvCurrent.SelectedRows.Item(0).Index).Value = dgvOptions.Item(dgvOptions.Columns("fldid").Index, dgvOptions.SelectedRows.Item(0).Index).Value
                dgvCurrent.Item(dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows.Item(0).Index).Value = dgvOptions.Item(dgvOptions.Columns("fldgroup").Index, dgvOptions.SelectedRows.Item(0).Index).Value
            End If
            ' The chosen value is written to the selected current row for every group before any
            ' per-setting handling, so the branches below see the new value.
            dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows.Item(0).Index).Value = dgvOptions.Item(dgvOptions.Columns("fldValue").Index, dgvOptions.SelectedRows.Item(0).Index).Value
            Dim strID As String = dgvCurrent.Item(dgvCurrent.Columns("fldId").Index, dgvCurrent.SelectedRows.Item(0).Index).Value
            ' The selected row's fldId, compared case-insensitively, decides which extra side
            ' effects follow; any other id only gets the copied value.
            Select Case strID.ToLower
                Case "DateType".ToLower
                    Dim strDate As String = dgvOptions.Item(dgvOptions.Columns("fldValue").Index, dgvOptions.SelectedRows.Item(0).Index).Value
                    ' Working Date switches both pickers to date-and-time and resets them to now.
                    ' Any other choice keeps the picker values and shows the date only.
                    Select Case strDate.ToLower
                        Case "Working Date".ToLower
                            fromDate.Format = DateTimePickerFormat.Custom
                            fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss"
                            fromDate.Value = Date.Now
                            toDate.Format = DateTimePickerFormat.Custom
                            toDate.CustomFormat = "dd/MM/yyyy HH:mm:ss"
                            toDate.Value = Date.Now
                        Case Else
                            fromDate.Format = DateTimePickerFormat.Custom
                            fromDate.CustomFormat = "dd/MM/yyyy"
                            toDate.Format = DateTimePickerFormat.Custom
                            toDate.CustomFormat = "dd/MM/yyyy"
                    End Select
                Case "BalanceType".ToLower
                    Dim strBalancyType As String = dgvOptions.Item(dgvOptions.Columns("fldValue").Index, dgvOptions.SelectedRows.Item(0).Index).Value
                    ' Only the first row described as Balance Date or Period is changed. Both
                    ' branches leave the loop, even when the chosen balance type matches none of
                    ' their cases.
                    For Each Row As DataGridViewRow In dgvCurrent.Rows
                        Select Case Row.Cells("fldDescription").Value.ToString.ToLower
                            Case "Balance Date".ToLower
                                Select Case strBalancyType.ToLower
                                    Case "Current".ToLower
                                        Row.Cells("fldValue").Value = "Current"
                                    Case "By Date".ToLower
                                        Row.Cells("fldValue").Value = Date.Today
                                End Select
                                Exit For
                            Case "Period".ToLower
                                Dim stdate As String = strBalancyType.ToLower
                                Select Case stdate
                                    Case "Current".ToLower
                                        Row.Cells("fldValue").Value = "Current"
                                    Case "Period".ToLower
                                        Dim strGroup As String = dgvCurrent.Item(dgvCurrent.Columns("fldGroup").Index, dgvCurrent.SelectedRows.Item(0).Index).Value
                                        Dim strValue As String = Date.Today & " TO " & Date.Today
                                        ' The listing period setting is looked up in optionListOf
                                        ' under the first two characters of the selected row's
                                        ' fldGroup. A group shorter than two characters makes
                                        ' Substring throw.
                                        Dim varString As String = talderexGV.talderexListObject(optionListOf, "=", "Value", dgvCurrent.Item(dgvCurrent.Columns("fldGroup").Index, dgvCurrent.SelectedRows.Item(0).Index).Value.Substring(0, 2), "ListingPeriod", "", "", "")
                                        ' strValue starts as today TO today and keeps that value
                                        ' if the setting matches no case. Month and Year go back
                                        ' one month or one year and add a day, so the range runs
                                        ' from the day after that date through today. Dates become
                                        ' text in the current culture's format.
                                        Select Case varString.ToLower
                                            Case "Custom".ToLower
                                                strValue = talderexGV.talderexListObject(optionListOf, "=", "Value", strGroup, "", "", "", strGroup)
                                            Case "Today".ToLower
                                                strValue = Date.Today & " TO " & Date.Today
                                            Case "Month".ToLower
                                                Dim dte As Date = DateAdd(DateInterval.Month, -1, Today)
                                                strValue = dte.AddDays(1) & " TO " & Date.Today
                                            Case "Year".ToLower
                                                Dim dte As Date = DateAdd(DateInterval.Year, -1, Today)
                                                strValue = dte.AddDays(1) & " TO " & Date.Today
                                            Case "Financial Year".ToLower, "Default Period".ToLower
                                                ' The text comes from the defaults table row whose
                                                ' description equals the setting in its original
                                                ' case. If no row matches, FirstOrDefault gives
                                                ' Nothing and the handler is reached.
                                                strValue = defaultTbl.Select("flddescription = '" & varString & "'").FirstOrDefault.Item("fldvalue")
                                        End Select
                                        Row.Cells("fldValue").Value = strValue
                                End Select
                                Exit For
                        End Select
                    Next
                Case "DefaultView".ToLower
                    Dim strValues As String = dgvOptions.Item(dgvOptions.Columns("fldValue").Index, dgvOptions.SelectedRows.Item(0).Index).Value
                    ' The control is hidden and is not shown again in this method.
                    Me.Visible = False
                    Dim strGroup As String = dgvCurrent.Item(dgvCurrent.Columns("fldGroup").Index, dgvCurrent.SelectedRows.Item(0).Index).Value
                    ' fldValue already holds the newly chosen option, so the view id is the text
                    ' before the first ">" with trailing spaces removed; "Summary > Daily" gives
                    ' "Summary".
                    Dim strViewId As String = (dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows.Item(0).Index).Value.Split(">")(0).ToString).TrimEnd(" ")
                    Dim strValue As String = Date.Today & " TO " & Date.Today
                    Dim opList As List(Of talderexRAFiles) = talderexGV.talderexListObject(mlist, "=", "List", strGroup, "", "", "", "")
                    strGroup = strGroup & "-" & strViewId
                    ' Entries stored under the compound group-view key are added after those of
                    ' the plain group.
                    Dim nList As List(Of talderexRAFiles) = talderexGV.talderexListObject(mlist, "=", "List", strGroup, "", "", "", "")
                    If nList.Count > 0 Then opList.AddRange(nList)
                    Dim hdString As String = talderexGV.talderexCustomOptions("custom", strGroup, "", 1, mlist, menuSpecOf, "")

                    ' The first row with the same fldId, normally the selected row, gets the value
                    ' again and is selected, scrolled into view and made current.
                    For Each Row As DataGridViewRow In dgvCurrent.Rows
                        If Row.Cells("fldId").Value = strID Then
                            Row.Cells("fldValue").Value = strValues
                            Row.Selected = True
                            dgvCurrent.FirstDisplayedScrollingRowIndex = Row.Index
                            dgvCurrent.CurrentCell = Row.Cells("fldValue")
                            Exit For
                        End If
                    Next

                    ' This compares the whole groupString, so a group code on its own does not
                    ' trigger month mode.
                    Select Case groupString.ToLower
                        Case "8311-MonthlyAttendance".ToLower, "8512-MonthlySalary".ToLower
                            fromDate.Format = DateTimePickerFormat.Custom
                            fromDate.CustomFormat = "MMMM, yyyy"
                            fromDate.Value = Now.Date
                            For Each Row As DataGridViewRow In dgvCurrent.Rows
                                If Row.Cells("fldType").Value = "Period" Then
                                    ' Every Period row is set to the current month, from its first
                                    ' day to the day before the first of next month, which is the
                                    ' month's last day.
                                    Row.Cells("fldValue").Value = New Date(Now.Year, Now.Month, 1) & " TO " & (New Date(Now.Year, Now.Month, 1).AddMonths(1).AddDays(-1))
                                End If
                            Next
                            toDate.Visible = False
                            cmbPeriod.Visible = False
                            Label3.Text = "Month"
                            Label1.Visible = False
                            Label2.Visible = False
                            Label4.Visible = False
                        Case Else
                            Label3.Text = "Start"
                            ' Other groups restore the start picker to the shared dtpFormat and
                            ' show the end picker, the period combo and the labels again.
                            fromDate.Format = dtpFormat
                            toDate.Visible = True
                            cmbPeriod.Visible = True
                            Label1.Visible = True
                            Label2.Visible = True
                            Label4.Visible = True
                    End Select

            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub tsbdefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbdefault.Click
        Try
            ' The shared talderexOptionList is cleared and talderexFileofType is set to Ftype
            ' before rebinding. dgvCurrent then shows the entries of mlist for this group and id.
            talderexOptionList = Nothing
            talderexFileofType = Ftype
            Dim optionList As List(Of talderexRAFiles)
            ' A plain group code filters by group and id; a compound code such as
            ' "8311-MonthlyAttendance" goes through talderexFindFiltersList with the group and id.
            Select Case groupString.Split("-").Length
                Case 1
                    optionList = talderexGV.talderexListObject(mlist, "=", "List", groupString, idString, "", "", "")
                Case Else
                    optionList = mlist.FindAll(New PredicateWrapper(Of talderexRAFiles, String())(New String() {groupString, idString}, AddressOf talderexFindFiltersList))
            End Select
            dgvCurrent.DataSource = optionList

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    'Text value made safe for use inside a quoted SQL literal
    Private Shared Function sqlText(ByVal value As Object) As String
        ' Nothing and DBNull both become an empty literal. Other values are converted with CStr
        ' and escaped by MySqlHelper.EscapeString, so it's becomes it\'s.
        If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
        Return MySqlHelper.EscapeString(CStr(value))
    End Function

End Class
