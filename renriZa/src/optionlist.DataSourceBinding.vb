' Builds the option lists shown in two grids and keeps their period rows in step with two date
' pickers. Reading setDataSource does all the binding: it sets the retain combo from SaveValue and
' picks a source by the code before the first "-" in groupString. That source is either a
' DataTable queried from a database table named in dlistRalviria, or rows taken from the in-memory
' mlist. The result is bound to dgvCurrent, some filter rows are hidden, dgvOptions is bound to
' the dlist entries for the selected row's fldId, and locateCurrentID runs last. The two
' ValueChanged handlers write "from TO to" text into the selected row's fldValue cell.
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Reading this property has side effects on both grids and the retain combo. It returns True
    ''' when every step finishes, and False once talderexErrorHandler has been given the exception.
    ''' </summary>
    Public ReadOnly Property setDataSource As Boolean
        Get
            Try
                Dim seletedValue As String, daySpan As Integer
                Dim currentList, tableList As List(Of talderexRAFiles)
                tableList = Nothing : Dim tableDT As DataTable = Nothing
                ' The combo is enabled before the switch so that only case 2 leaves it disabled. A
                ' SaveValue other than 0, 1 or 2 keeps the current selection.
                tscbRetain.Enabled = True
                Select Case SaveValue
                    Case 0
                        tscbRetain.SelectedIndex = 0
                    Case 1
                        tscbRetain.SelectedIndex = 1
                    Case 2
                        tscbRetain.SelectedIndex = 0
                        tscbRetain.Enabled = False
                End Select

                ' One part means groupString has no suffix: "0012" splits into one part, while
                ' "2010-Transaction" splits into two and goes to the Else branch.
                If groupString.Split("-").Length = 1 Then
                    Select Case groupString.Split("-")(0)
                        Case "01"
                            ' The dictionary value is compared with the text "False", so the flag
                            ' is held as a string.
                            If renriZaVariables.galreniaDictionary("wholesaleFlag") = "False" Then
                                seletedValue = talderexGV.talderexListObject(mlist, "-", "Item", groupString.Split("-")(0), "SaleType", "", "", "")
                            End If
                    End Select
                    Select Case groupString.Split("-")(0)
                        Case "0010"
                            ' The terminal table name is the talderex database name, a dot, and
                            ' the TableTerminal value listed for this group code.
                            Dim TableTerminal As String = talderexGV.talderexDatabaseName("talderex", False, "") & "." & _
                            talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", groupString.Split("-")(0), "", "TableTerminal", "", "")
                            ' Each value gets its backslashes doubled and then its single quotes
                            ' doubled before it goes inside the quoted literal, so O'Neil becomes
                            ' O''Neil. Rows are matched on the current productId and counterNo.
                            tableDT = talderexDbsTool.GetListTable("SELECT fldgroup, fldid, fldtype, flddescription, fldvalue FROM " & TableTerminal & " WHERE fldid = '" & Replace(Replace(renriZaVariables.galreniaDictionary("productId"), "\", "\\"), "'", "''") & "' AND fldgroup = '" & Replace(Replace(renriZaVariables.galreniaDictionary("counterNo"), "\", "\\"), "'", "''") & "'", 1, False)
                        Case "0012", "0013", "0014", "0015", "0016", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600"
                            Dim TableDefaults As String = talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", groupString.Split("-")(0), "", "TableDefaults", "", "")
                            ' The database is named by the text before the first underscore, so a
                            ' TableDefaults value of "abc_defaults" becomes the abc database name
                            ' followed by ".abc_defaults".
                            TableDefaults = talderexGV.talderexDatabaseName(TableDefaults.Split("_")(0), False, "") & "." & TableDefaults
                            tableDT = talderexDbsTool.GetListTable("SELECT fldgroup, fldid, fldtype, flddescription, fldvalue FROM " & TableDefaults & " WHERE fldgroup = '" & Replace(Replace(groupString.Split("-")(0), "\", "\\"), "'", "''") & "' AND fldid = '" & Replace(Replace(idString, "\", "\\"), "'", "''") & "' ORDER BY mautono", 1, False)
                            Select Case renriZaVariables.galreniaDictionary("versionName")
                                Case "CQ", "DN", "IT", "MC", "TL", "TS"
                                    ' Select returns every matching row, but only the first row
                                    ' described as Inventory is removed.
                                    Dim tr = tableDT.Select("flddescription = 'Inventory'")
                                    If tr.Length > 0 Then tableDT.Rows.Remove(tr(0))
                            End Select
                        Case Else
                            tableList = talderexGV.talderexListObject(mlist, "=", "List", groupString, idString, "", "", "")
                    End Select
                Else
                    Select Case groupString.Split("-")(0)
                        Case "0022"
                            tableList = talderexGV.talderexListObject(mlist, "=", "List", groupString, idString, "", "", "")
                        Case Else
                            ' For suffixed groups other than 0022, the predicate gets groupString
                            ' and idString as its string array, and FindAll keeps each mlist entry
                            ' that talderexFindFiltersList accepts.
                            tableList = mlist.FindAll(New PredicateWrapper(Of talderexRAFiles, String())(New String() {groupString, idString}, AddressOf talderexFindFiltersList))
                    End Select
                    ' Both sides are lowercased, so "2010-TRANSACTION" matches the same case as
                    ' "2010-Transaction".
                    Select Case groupString.ToLower
                        Case "2010-Transaction".ToLower, "2110-Transaction".ToLower, "2210-Transaction".ToLower, "2310-Transaction".ToLower, "2410-Transaction".ToLower, _
                             "2011-Transaction".ToLower, "2111-Transaction".ToLower, "2211-Transaction".ToLower, "2311-Transaction".ToLower, "2411-Transaction".ToLower, _
                             "2011-Inventory".ToLower, "2111-Inventory".ToLower, "2211-Inventory".ToLower, "2311-Inventory".ToLower, "2411-Inventory".ToLower, "2511-Inventory".ToLower, "2611-Inventory".ToLower, "2711-Inventory".ToLower, "2811-Inventory".ToLower, "2911-Inventory".ToLower, _
                             "3010-Inventory".ToLower, "3110-Inventory".ToLower, "3210-Inventory".ToLower, "4110-Transaction".ToLower, _
                             "7511-Inventory".ToLower, "7610-Inventory".ToLower, "7710-Inventory".ToLower, "7810-Inventory".ToLower, "7610-Transaction".ToLower, "7710-Transaction".ToLower, "7810-Transaction".ToLower, _
                             "C911-Inventory".ToLower, "T110-Transaction".ToLower, "T410-Transaction".ToLower, "T111-Transaction".ToLower, "T411-Transaction".ToLower, "T111-Inventory".ToLower, "T411-Inventory".ToLower
                            ' The Period_mdate entry read from the filtered list becomes the day
                            ' span.
                            daySpan = talderexGV.talderexListObject(tableList, "-", "List", groupString, "Period_mdate", "", "", "")
                        Case "4110-ValueDate".ToLower
                            daySpan = talderexGV.talderexListObject(tableList, "-", "List", groupString, "Period_mdate", "", "", "")
                            ' For 4110-ValueDate, this lookup by the bare prefix "4110" replaces
                            ' the value from the full-name lookup just above.
                            daySpan = talderexGV.talderexListObject(tableList, "-", "List", groupString.Split("-")(0), "Period_mdate", "", "", "")
                    End Select
                End If
                ' These prefixes are the 0010 case plus the defaults case above, so the DataTable
                ' is bound exactly when it was filled from the database; every other prefix binds
                ' tableList.
                Select Case groupString.Split("-")(0)
                    Case "0010", "0012", "0013", "0014", "0015", "0016", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600"
                        ' Mono looks grid columns up by name case-sensitively: name them as the code does.
                        For Each colName As String In {"fldGroup", "fldId", "fldType", "fldDescription", "fldValue", "listsno"}
                            ' Contains matches a column name without regard to case, so this line
                            ' renames a column such as "fldgroup" to the casing given in the
                            ' array.
                            If tableDT.Columns.Contains(colName) Then tableDT.Columns(colName).ColumnName = colName
                        Next
                        dgvCurrent.DataSource = tableDT
                        ' The listsno column is hidden only when the table has rows.
                        If Not tableDT Is Nothing AndAlso tableDT.Rows.Count > 0 Then
                            dgvCurrent.Columns("listsno").Visible = False
                        End If
                    Case Else
                        dgvCurrent.DataSource = tableList
                End Select
                ' For prefix "05", each Inventory client setting equal to "DISABLE" reads the
                ' matching mlist item into seletedValue. When more than one is disabled, the later
                ' check overwrites the earlier result.
                Select Case groupString.Split("-")(0)
                    Case "05"
                        If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "ItemImage") = "DISABLE" Then
                            seletedValue = talderexGV.talderexListObject(mlist, "-", "Item", groupString, "ThumbImage", "", "", "")
                        End If
                        If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "Barcode") = "DISABLE" Then
                            seletedValue = talderexGV.talderexListObject(mlist, "-", "Item", groupString, "DefaultBarcode", "", "", "")
                        End If
                        If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "SerialNumber") = "DISABLE" Then
                            seletedValue = talderexGV.talderexListObject(mlist, "-", "Item", groupString, "EnableSerial", "", "", "")
                        End If
                End Select


                Select Case groupString.ToLower
                    Case "0417-Consolidated".ToLower, "0417-Statement".ToLower
                        ' The current cell is cleared first because a DataGridView throws if the
                        ' row holding the current cell is made invisible.
                        dgvCurrent.CurrentCell = Nothing
                        Dim v_vcod, v_cod As String
                        v_vcod = String.Empty : v_cod = String.Empty
                        ' With "VAT Accounts" the Filter_cod rows are hidden, and with any other
                        ' menu the Filter_vcod rows are hidden, so only one of the two filter rows
                        ' stays visible.
                        Select Case menuSpecOf.ToLower
                            Case "VAT Accounts".ToLower
                                v_vcod = talderexGV.talderexListObject(tableList, "=", "Value", groupString, "Filter_vcod", "", "", "")
                                ' The lookup mode is "Value;" followed by the Filter_vcod value,
                                ' so the Filter_cod value read here depends on the one read just
                                ' above.
                                v_cod = talderexGV.talderexListObject(tableList, "+", "Value;" & v_vcod & "", groupString, "Filter_cod", "", "", "")
                                For Each itemRow As DataGridViewRow In dgvCurrent.Rows
                                    Select Case itemRow.Cells("fldId").Value.ToString.ToLower
                                        Case "Filter_cod".ToLower
                                            dgvCurrent.Rows(itemRow.Index).Visible = False
                                    End Select
                                Next
                            Case Else
                                For Each itemRow As DataGridViewRow In dgvCurrent.Rows
                                    Select Case itemRow.Cells("fldId").Value.ToString.ToLower
                                        Case "Filter_vcod".ToLower
                                            dgvCurrent.Rows(itemRow.Index).Visible = False
                                    End Select
                                Next
                        End Select
                End Select

                Dim selectedCurrentID As String = String.Empty
                ' dgvOptions is rebound only when dgvCurrent has a selected row, and that row's
                ' fldId is the key into dlist. With no selection, dgvOptions keeps its previous
                ' source.
                If dgvCurrent.SelectedRows.Count > 0 Then
                    selectedCurrentID = dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldId").Value
                    currentList = talderexGV.talderexListObject(dlist, "=", "List", groupString, selectedCurrentID, "", "", "")
                    dgvOptions.DataSource = currentList
                End If

                ' locateCurrentID is called only after both grids have been bound.
                locateCurrentID()
                setDataSource = True
            Catch ex As Exception
                renriZaVariables.talderexErrorHandler(ex)
                setDataSource = False
            Finally
            End Try
        End Get
    End Property

    ''' <summary>
    ''' When validatePeriod fails, focus goes back to toDate and the row is left unchanged.
    ''' Otherwise the selected row's fldValue becomes the two pickers' text joined by " TO ".
    ''' </summary>
    Private Sub toDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles toDate.ValueChanged
        Try
            If Not validatePeriod() Then
                toDate.Focus() : Exit Sub
            End If
            ' This needs a selected row; with none, SelectedRows(0) throws and the exception goes
            ' to talderexErrorHandler.
            dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = fromDate.Text & " TO " & toDate.Text

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only rows whose fldType is "Period" are rewritten. The monthly groups replace the picked
    ''' date with a whole calendar month.
    ''' </summary>
    Private Sub fromDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fromDate.ValueChanged
        Try
            Select Case groupString
                Case "8311-MonthlyAttendance", "8512-MonthlySalary"
                    Dim fd As Date = fromDate.Value
                    ' The date is moved to the first of its month, and AddMonths(1).AddDays(-1)
                    ' gives that month's last day: picking the 17th of a 30-day month gives the
                    ' 1st TO the 30th.
                    fd = New Date(fd.Year, fd.Month, 1)
                    If dgvCurrent.Item(dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows(0).Index).Value = "Period" Then
                        dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = fd & " TO " & fd.AddMonths(1).AddDays(-1)
                    End If
                Case Else
                    ' Unlike the toDate handler, this branch writes the pickers' display text
                    ' without calling validatePeriod.
                    If dgvCurrent.Item(dgvCurrent.Columns("fldType").Index, dgvCurrent.SelectedRows(0).Index).Value = "Period" Then
                        dgvCurrent.Item(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = fromDate.Text & " TO " & toDate.Text
                    End If
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

End Class
