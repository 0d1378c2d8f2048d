' Lays out the editor area under dgvCurrent for the setting picked there, choosing the layout from
' a type tag. For list settings it builds the option source in one of two ways: as a DataTable
' read through talderexDbsTool.GetListTable, or as a list from talderexGV.talderexListObject. It
' then runs further talderexListObject calls against client, inventory and menu settings and binds
' the result to dgvOptions. For code, text, period and date tags it copies the selected row's
' fldValue into the matching panel and sizes that panel and dgvCurrent from the control's own
' Width and Height. It reads groupString, menuSpecOf, optionListOf, galreniaDictionary and the
' dlist lists but never sets them, so they must be filled before it runs.
Imports renriZa.renriZaVariables
Imports System.Windows.Forms
Imports System.Data.SqlClient.SqlDataAdapter
Imports Crystaldecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MySql.Data.MySqlClient
Partial Class optionlist
    Inherits UserControl

    ''' <summary>
    ''' This lays out the panel for the selected setting from the tag in dtypeOf, which is the first
    ''' comma part with case ignored. Every branch sets the visibility of each editor panel, so
    ''' nothing carries over from the previous tag. It returns True, or False after the exception
    ''' has gone to talderexErrorHandler.
    ''' </summary>
    Private Function populateListd(ByVal dtypeOf As String) As Object
        Try
            Dim tablesID, dtypeValue As String
            Dim optionlist As List(Of talderexRAFiles) = Nothing
            Dim tablesIDList As DataTable = Nothing
            ' Only the part before the first comma picks the layout, lowered so the lowered Case
            ' labels below match. For example "MasterType,AB_CD" gives "mastertype"; the rest of
            ' the tag is read again only by the MasterType branch.
            dtypeValue = dtypeOf.Split(",")(0).ToLower()

            Select Case dtypeValue
                Case "Options".ToLower
                    ' IIf evaluates both of its arguments, so row 0 is read even when a row is
                    ' selected and dgvCurrent must hold at least one row. The selected row's fldId
                    ' wins when there is one.
                    tablesID = IIf(dgvCurrent.SelectedRows.Count > 0, dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldId").Value, dgvCurrent.Rows(0).Cells("fldId").Value)
                    ' Only the part of groupString before its first dash decides the source, e.g.
                    ' "8311-MonthlyAttendance" gives "8311". Groups 0010 and 0011 fill
                    ' tablesIDList; every other group fills optionlist.
                    Select Case groupString.Split("-")(0)
                        Case "0010"
                            tablesIDList = New DataTable
                            ' The table name is the database name from talderexDatabaseName joined
                            ' by a dot to the TableCompany value looked up for this group, and
                            ' every row of it is read.
                            Dim tableName As String = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(dlistRalviria, "=", "Value", groupString.Split("-")(0), "Company", "TableCompany", "", "")
                            tablesIDList = talderexDbsTool.GetListTable("SELECT * FROM " & tableName, 1, False)
                        Case "0011"
                            Dim tableName As String = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(dlistRalviria, "=", "Value", groupString.Split("-")(0), "", "TableFinancialYear", "", "")
                            ' The financial-year rows are limited to this group and to the company
                            ' id held in galreniaDictionary. Both values pass through
                            ' MySqlHelper.EscapeString before being quoted into the SQL, and the
                            ' rows come back ordered by mautono.
                            tablesIDList = talderexDbsTool.GetListTable("SELECT * FROM " & tableName & " WHERE fldgroup = '" & MySqlHelper.EscapeString(groupString.Split("-")(0)) & "' AND fldtype = '" & MySqlHelper.EscapeString(galreniaDictionary("companyId")) & "' ORDER BY mautono", 1, False)
                        Case "0012"
                            ' Groups 0012 and 0015 look up by the selected row's fldGroup like the
                            ' default case, but pass "Emirate" or the row's fldDescription where
                            ' the default passes tablesID.
                            optionlist = talderexGV.talderexListObject(dlist, "=", "List", dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldGroup").Value, "Emirate", "", "", "")
                        Case "0015"
                            optionlist = talderexGV.talderexListObject(dlist, "=", "List", dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldGroup").Value, "", dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldDescription").Value, "", "")
                        Case Else
                            optionlist = talderexGV.talderexListObject(dlist, "=", "List", dgvCurrent.Rows(dgvCurrent.SelectedRows(0).Index).Cells("fldGroup").Value, tablesID, "", "", "")
                    End Select

                    Select Case tablesID.ToLower
                        Case "DefaultView".ToLower
                            Dim dlistClient As List(Of talderexRAFiles) = Nothing
                            ' For DefaultView, the client entries of optionlist are keyed on the
                            ' first dash part of groupString.
                            dlistClient = talderexGV.talderexListObject(optionlist, "=", "List", groupString.Split("-")(0), tablesID, "", "", "Client")
                            If dlistClient IsNot Nothing AndAlso dlistClient.Count > 0 Then
                                For Each dlist As talderexRAFiles In dlistClient
                                    ' renriZaVariables is named in full because the local
                                    ' dlistClient hides the imported list of the same name. The
                                    ' "-" Item call runs only for entries whose value lookup for
                                    ' the current clientName comes back Nothing.
                                    If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", groupString.Split("-")(0), tablesID, dlist.fldValue, galreniaDictionary("clientName"), "") = Nothing Then
                                        Dim menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString.Split("-")(0), tablesID, "", dlist.fldValue, ""))
                                    End If
                                Next
                            End If
                        Case "ReportView".ToLower
                            Dim dlistClient As List(Of talderexRAFiles) = Nothing
                            ' ReportView keys on the whole groupString rather than its first dash
                            ' part, and passes "Client" and tablesID in different argument places
                            ' than DefaultView.
                            dlistClient = talderexGV.talderexListObject(optionlist, "=", "List", groupString, tablesID, "Client", "", "")
                            If dlistClient IsNot Nothing AndAlso dlistClient.Count > 0 Then
                                For Each dlist As talderexRAFiles In dlistClient
                                    If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "", groupString, dlist.fldValue, galreniaDictionary("clientName"), tablesID) = Nothing Then
                                        Dim menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", dlist.fldValue, ""))
                                    End If
                                Next
                            End If
                    End Select

                    Select Case tablesID.ToLower
                        Case "DefaultCodeType".ToLower
                            ' The Barcode and PartNumber settings under Inventory are checked one
                            ' at a time. A value of exactly "DISABLE" triggers the "-" Item call
                            ' for "BNO" or "PNO" respectively, so both, one or neither may run.
                            If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "Barcode") = "DISABLE" Then
                                Dim menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "BNO", ""))
                            End If
                            If talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "", "", "", "PartNumber") = "DISABLE" Then
                                Dim menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "PNO", ""))
                            End If
                    End Select

                    ' Under the "VAT Accounts" menu, the two filter settings get "-" Item calls
                    ' with fixed values: four account natures for fldaccgroupnature and six
                    ' account types for fldaccounttype.
                    Select Case menuSpecOf.ToLower()
                        Case "VAT Accounts".ToLower
                            Select Case tablesID.ToLower
                                Case "Filter_fldaccgroupnature".ToLower
                                    Dim menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "Assets", ""))
                                    menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "Liabilities", ""))
                                    menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "Expense", ""))
                                    menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "Income", ""))
                                Case "Filter_fldaccounttype".ToLower
                                    Dim menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "Cash", ""))
                                    menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "Bank", ""))
                                    menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "VAT", ""))
                                    menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "Control", ""))
                                    menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "Sub Ledger", ""))
                                    menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString, tablesID, "", "Other", ""))
                            End Select
                    End Select

                    ' For group 0417, the "-" Item calls for "Statement" and "Account > Statement"
                    ' run only on the DefaultView setting and only when the menu is not "VAT
                    ' Accounts". The empty "VAT Accounts" Case exists to exclude it.
                    Select Case groupString.Split("-")(0)
                        Case "0417"
                            Select Case menuSpecOf.ToLower()
                                Case "VAT Accounts".ToLower
                                Case Else
                                    Select Case tablesID.ToLower
                                        Case "DefaultView".ToLower
                                            Dim menuItem_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString.Split("-")(0), tablesID, "", "Statement", ""))
                                            Dim menuItemx_Prop = CStr(talderexGV.talderexListObject(optionlist, "-", "Item", groupString.Split("-")(0), tablesID, "", "Account > Statement", ""))
                                    End Select
                            End Select
                    End Select

                    Select Case groupString.Split("-")(0)
                        Case "0010", "0011"
                            ' The two table-backed groups bind the DataTable and then hide its
                            ' housekeeping columns. Column names are lowered before comparing, so
                            ' any capitalisation of those names is hidden.
                            dgvOptions.DataSource = tablesIDList
                            For Each dtcolumn As DataGridViewColumn In dgvOptions.Columns
                                Select Case dtcolumn.Name.ToLower
                                    Case "mautono", "listsno", "updated_at", "update_flag"
                                        dtcolumn.Visible = False
                                End Select
                            Next
                        Case Else
                            ' Every other group binds the list built above, which stays Nothing if
                            ' nothing was assigned to it.
                            dgvOptions.DataSource = optionlist
                    End Select
                    ' The options grid sits under a shortened dgvCurrent. With a control height of
                    ' 600, dgvCurrent spans 26 to 426, and dgvOptions starts at 430 with a height
                    ' of 90, 40 pixels in from the left.
                    dgvCurrent.Location = New Point(0, 26)
                    dgvCurrent.Size = New Point(Me.Width, Me.Height - 200)
                    dgvOptions.Location = New Point(40, Me.Height - 170)
                    dgvOptions.Size = New Point(480, Me.Height - 510)
                    ' locateCurrentID runs after both grids are bound and placed, and before
                    ' dgvOptions is made visible.
                    locateCurrentID()
                    dgvOptions.Visible = True
                    pnlMasterCode.Visible = False
                    pnlPeriod.Visible = False
                    pnlDate.Visible = False
                    pnlText.Visible = False
                ' The code-style tags listed are matched in lower case: numeric codes,
                ' letter-digit codes, the account kinds Bank, Cash and VAT, the Ledger tags, and
                ' MasterType.
                Case "00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "19", "37", "38", "65", _
                     "a1", "a2", "a3", "a4", "a5", "a6", "a7", "a8", "a9", "b1", "b2", "b3", "b4", "b5", "b6", "b7", "c1", "c2", "j3", "j5", "j7", "w1", _
                     "Bank".ToLower, "Cash".ToLower, "VAT".ToLower, "Ledger01".ToLower, "Ledger02".ToLower, "Ledger03".ToLower, "Ledger04".ToLower, "MasterType".ToLower
                    dgvCurrent.Location = New Point(0, 26)
                    dgvCurrent.Size = New Point(Me.Width, Me.Height - 100)
                    dgvOptions.Visible = False
                    pnlPeriod.Visible = False
                    pnlDate.Visible = False
                    pnlText.Visible = False
                    ' The selected row's fldValue is copied into mcode before the lookups below,
                    ' which take mcode as their first argument.
                    mcode.Text = dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value
                    Dim tablesID_WhereString, tablesID_Prefix As String
                    tablesID_WhereString = String.Empty
                    Select Case dtypeValue
                        ' PREFERENCE / MASTER CODE 
                        Case "MasterType".ToLower
                            ' The prefix is the part of the tag's second comma part before its
                            ' first underscore, e.g. "MasterType,AB_CD" gives "AB". A MasterType
                            ' tag with no comma makes index 1 fail, and the Catch then returns
                            ' False.
                            tablesID_Prefix = dtypeOf.Split(",")(1).Split("_")(0).ToString
                            mName.Text = talderexDbsTool(mcode, False, tablesID_Prefix, "", False, "CodeList", False, "MID", Nothing)
                        Case "Bank".ToLower
                            tablesID_WhereString = "fldaccounttype='Bank'"
                            ' Bank, Cash and VAT all use the "04" prefix with the flag set to
                            ' True, and differ only in the fldaccounttype filter passed as the
                            ' where string. Other code tags use dtypeValue itself as the prefix
                            ' and pass no filter.
                            mName.Text = talderexDbsTool(mcode, True, "04", tablesID_WhereString, False, "CodeList", False, "MID", Nothing)
                        Case "Cash".ToLower
                            tablesID_WhereString = "fldaccounttype='Cash'"
                            mName.Text = talderexDbsTool(mcode, True, "04", tablesID_WhereString, False, "CodeList", False, "MID", Nothing)
                        Case "VAT".ToLower
                            tablesID_WhereString = "fldaccounttype='VAT'"
                            mName.Text = talderexDbsTool(mcode, True, "04", tablesID_WhereString, False, "CodeList", False, "MID", Nothing)
                        Case Else
                            mName.Text = talderexDbsTool(mcode, False, dtypeValue, "", False, "CodeList", False, "MID", Nothing)
                    End Select
                    Select Case dtypeValue

                        ' Only tag "05" shows the code-type row. pnlId moves 5 pixels below it,
                        ' and the master-code panel is taller and starts higher, at Height-120.
                        ' dgvCurrent is then resized to the control height minus that panel's
                        ' height.
                        Case "05"
                            pnlCodeType.Visible = True
                            pnlId.Top = pnlCodeType.Top + pnlCodeType.Height + 5
                            Me.lblCodeType.Visible = True
                            Me.cmbCodeType.Visible = True
                            Me.bCode.Visible = True
                            Me.pnlMasterCode.Location = New Point(0, Me.Height - 120)
                            Me.pnlMasterCode.Size = New Point(Me.Width, Me.Height - 480)
                            dgvCurrent.Size = New Point(Me.Width, Me.Height - pnlMasterCode.Height)
                        Case Else
                            pnlCodeType.Visible = False
                            ' With the code-type row hidden, pnlId takes its top position, so no
                            ' gap is left where the row was.
                            pnlId.Top = pnlCodeType.Top
                            Me.lblCodeType.Visible = False
                            Me.cmbCodeType.Visible = False
                            Me.bCode.Visible = False
                            Me.pnlMasterCode.Location = New Point(0, Me.Height - 70)
                            Me.pnlMasterCode.Size = New Point(Me.Width, Me.Height - 530)
                    End Select

                    ' pnlMasterCode is shown only after its position and size have been set by the
                    ' Select above.
                    pnlMasterCode.Visible = True

                Case "Text".ToLower
                    dgvCurrent.Location = New Point(0, 26)
                    ' The text editor needs less room than the other panels. dgvCurrent is only 60
                    ' pixels shorter than the control, and pnlText starts 47 pixels above the
                    ' bottom.
                    dgvCurrent.Size = New Point(Me.Width, Me.Height - 60)
                    Me.pnlText.Location = New Point(0, Me.Height - 47)
                    Me.pnlText.Size = New Point(Me.Width, Me.Height - 580)
                    dgvOptions.Visible = False
                    pnlMasterCode.Visible = False
                    pnlPeriod.Visible = False
                    pnlDate.Visible = False
                    pnlText.Visible = True
                    mText.Text = dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value

                Case "Period".ToLower
                    dgvCurrent.Location = New Point(0, 26)
                    dgvCurrent.Size = New Point(Me.Width, Me.Height - 100)
                    Me.pnlPeriod.Location = New Point(0, Me.Height - 70)
                    Me.pnlPeriod.Size = New Point(Me.Width, Me.Height - 530)
                    dgvOptions.Visible = False
                    pnlMasterCode.Visible = False
                    pnlPeriod.Visible = True
                    pnlDate.Visible = False
                    pnlText.Visible = False
                    ' The group checks below need at least two characters, because
                    ' groupString.Substring(0, 2) is taken later. A shorter groupString leaves
                    ' pnlPeriod shown with its controls as they were.
                    If groupString.Length > 1 Then
                        Select Case groupString.ToLower
                            ' The two monthly groups show a single month picker: fromDate is
                            ' formatted as month name and year, and the end date, range combo and
                            ' extra labels are hidden.
                            Case "8311-MonthlyAttendance".ToLower, "8512-MonthlySalary".ToLower
                                ' MONTHLY:-
                                fromDate.Format = DateTimePickerFormat.Custom
                                fromDate.CustomFormat = "MMMM, yyyy"
                                toDate.Visible = False
                                cmbPeriod.Visible = False
                                Label3.Text = "Month"
                                Label1.Visible = False
                                Label2.Visible = False
                                Label4.Visible = False
                            Case Else
                                ' DAILY:-
                                pnlPeriod.Visible = False
                                Dim periodcriteria As String = dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value
                                If periodcriteria.ToLower() <> "Current".ToLower() Then
                                    pnlPeriod.Visible = True
                                    Label3.Text = "Start"
                                    fromDate.Format = dtpFormat
                                    toDate.Visible = True
                                    cmbPeriod.Visible = True
                                    Label1.Visible = True
                                    Label2.Visible = True
                                    Label4.Visible = True
                                    If optionListOf IsNot Nothing Then
                                        Dim periodLlabel, periodBDValue As String
                                        periodLlabel = "Custom"
                                        ' periodLlabel starts as the literal "Custom", so the
                                        ' split leaves it unchanged and the key becomes "Custom_"
                                        ' followed by the whole groupString.
                                        periodLlabel = periodLlabel.Split("_")(0)
                                        periodLlabel = periodLlabel & "_" & groupString
                                        periodBDValue = talderexGV.talderexListObject(optionListOf, "+", "Value;" & periodLlabel & "", groupString.Substring(0, 2), "ListingPeriod", "", "", "")
                                    End If
                                    Dim datestring As String = String.Empty
                                    Select Case groupString
                                        Case "0013"
                                        Case Else
                                            ' Group 0013 skips the DateType lookup and keeps
                                            ' datestring empty, so it always takes the date-only
                                            ' format below. Other groups read DateType from the
                                            ' list bound to dgvCurrent.
                                            datestring = talderexGV.talderexListObject(dgvCurrent.DataSource, "=", "Value", "", "DateType", "", "", "")
                                    End Select

                                    Select Case datestring.ToLower
                                        Case "Working Date".ToLower
                                            fromDate.Format = DateTimePickerFormat.Custom
                                            ' "Working Date" pickers show time down to seconds and
                                            ' start at the current moment. Every other date type
                                            ' shows only day, month and year.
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

                                    If periodcriteria.Length > 0 Then
                                        ' A non-empty stored range is always shown as "Custom".
                                        ' Its two ends are cut from fixed character positions in
                                        ' the string.
                                        cmbPeriod.SelectedItem = "Custom"
                                        Dim d As String = String.Empty
                                        Select Case datestring.ToLower
                                            Case "Working Date".ToLower
                                                d = periodcriteria
                                                ' A date-only value "dd/MM/yyyy TO dd/MM/yyyy" is
                                                ' 10+4+10 = 24 characters, under 25, so it is
                                                ' rebuilt with " 00:00:00" after each date. That
                                                ' gives 19+4+19 = 42 characters, with the start at
                                                ' 0..18 and the end at 23..41.
                                                If d.Length < 25 Then
                                                    d = periodcriteria.Substring(0, 10) & " 00:00:00 TO "
                                                    d = d & periodcriteria.Substring(14, 10) & " 00:00:00"
                                                End If
                                                fromDate.Text = Date.Parse(d.Substring(0, 19))
                                                toDate.Text = Date.Parse(d.Substring(23, 19))
                                            Case Else
                                                Dim q As String = periodcriteria
                                                ' The reverse case: a 42-character date-time range
                                                ' keeps the first 10 characters and the 10 starting
                                                ' at 23. This yields the 24-character form, where
                                                ' the end date starts at 14.
                                                If q.Length > 25 Then
                                                    q = periodcriteria.Substring(0, 10) & " TO "
                                                    q = q & periodcriteria.Substring(23, 10)
                                                End If
                                                fromDate.Text = Date.Parse(q.Substring(0, 10))
                                                toDate.Text = Date.Parse(q.Substring(14, 10))
                                        End Select

                                    Else
                                        ' An empty stored value selects "Today" and sets both ends
                                        ' to today. For Working Date the current time is used,
                                        ' otherwise midnight.
                                        cmbPeriod.SelectedItem = "Today"
                                        Select Case datestring.ToLower
                                            Case "Working Date".ToLower
                                                fromDate.Text = Date.Now
                                                toDate.Text = Date.Now
                                            Case Else
                                                fromDate.Text = Date.Today
                                                toDate.Text = Date.Today
                                        End Select
                                    End If
                                End If

                        End Select
                    End If

                Case "Date".ToLower
                    If groupString.Length > 1 Then
                        If optionListOf IsNot Nothing Then
                            Dim periodLlabel, periodBDValue As String
                            ' Unlike the Period branch, this label comes from the ListingPeriod
                            ' value for the first two characters of groupString. Only its part
                            ' before the first underscore is kept before "_" and the whole
                            ' groupString are appended.
                            periodLlabel = talderexGV.talderexListObject(optionListOf, "=", "Value", groupString.Substring(0, 2), "ListingPeriod", "", "", "")
                            periodLlabel = periodLlabel.Split("_")(0)
                            periodLlabel = periodLlabel & "_" & groupString
                            periodBDValue = talderexGV.talderexListObject(optionListOf, "+", "Value;" & periodLlabel & "", groupString.Substring(0, 2), "ListingPeriod", "", "", "")
                        End If
                    End If
                    Dim periodcriteria As String = dgvCurrent(dgvCurrent.Columns("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value
                    dgvCurrent.Location = New Point(0, 26)
                    ' dgvCurrent first takes the full height with every editor hidden. A stored
                    ' value of "Current" keeps this layout.
                    dgvCurrent.Size = New Point(Me.Width, Me.Height)
                    dgvOptions.Visible = False
                    pnlMasterCode.Visible = False
                    pnlPeriod.Visible = False
                    pnlText.Visible = False
                    pnlDate.Visible = False
                    ' Any other value shrinks the grid by 100 pixels and shows the date picker 70
                    ' pixels above the bottom. An empty value sets the picker to today; otherwise
                    ' the value must parse as a date, or the Catch returns False.
                    If periodcriteria.ToLower() <> "Current".ToLower() Then
                        dgvCurrent.Location = New Point(0, 26)
                        dgvCurrent.Size = New Point(Me.Width, Me.Height - 100)
                        Me.pnlDate.Location = New Point(0, Me.Height - 70)
                        Me.pnlDate.Size = New Point(Me.Width, Me.Height - 530)
                        pnlDate.Visible = True
                        If periodcriteria.Length > 0 Then
                            dtpDate.Text = Date.Parse(periodcriteria)
                        Else
                            dtpDate.Text = Date.Today
                        End If
                    End If

                Case Else
                    ' Unknown tags hide every editor and give dgvCurrent the full height.
                    ' dgvOptions is still moved and resized, using Height-460 rather than the
                    ' Height-510 of the Options branch, but it stays hidden.
                    dgvCurrent.Location = New Point(0, 26)
                    dgvCurrent.Size = New Point(Me.Width, Me.Height)
                    dgvOptions.Location = New Point(40, Me.Height - 170)
                    dgvOptions.Size = New Point(480, Me.Height - 460)
                    dgvOptions.Visible = False
                    pnlMasterCode.Visible = False
                    pnlPeriod.Visible = False
                    pnlDate.Visible = False
                    pnlText.Visible = False
            End Select
            ' True is returned for every tag, including unmatched ones. Only an exception inside
            ' the Try changes the result.
            Return True
        Catch ex As Exception
            Call talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function
End Class
