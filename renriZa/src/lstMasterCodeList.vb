' Shows a draggable pop-up list for searching master records: plain codes, ledgers, ledgers
' searched by a chosen contact field, and products. It sends the chosen code back to whatever
' opened it. Callers set the write-only properties, call initializeMCL to build the toolbar and
' grid columns for listType, then call initializeMCLData. That call copies the caller's current
' value into the search box and runs selectRecords on a BackgroundWorker. selectRecords turns
' listType, idType, the field lists and whereStr into one MySQL query and leaves the rows in
' dTable, which the completion, key, store and toggle handlers bind to a grid. Product lists use
' codeListGridProduct, every other list uses codeListGrid, and each handler picks between the two
' by listType.
Imports MySql.Data.MySqlClient
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Public Class lstMasterCodeList

#Region "Variable Declaration"
    ''' <summary>
    ''' isDragging and dragOffset carry a mouse drag across three handlers: MouseDown sets the flag
    ''' and stores the grabbed client point, MouseMove reads both, and MouseUp clears the flag.
    ''' </summary>
    Dim isDragging As Boolean = False
    Dim dragOffset As New Point
    Dim masterfoundRow As DataRow
    Private WithEvents talderexDbsTool As New talderexDatabaseTools
    ''' <summary>
    ''' Supplies the configuration lookups (talderexListObject), grid column styles and
    ''' database-name prefixes used throughout this class.
    ''' </summary>
    Private talderexGV As New renriZaVariables

    ''' <summary>
    ''' idType decides which table drives a product query (PID, UID, PNO, BNO) and whether an empty
    ''' search runs at all. listType picks the grid, the query shape and the key behaviour, and
    ''' selectRecords or tscbLocate can change it while the form is open. whereStr is an extra SQL
    ''' condition ANDed into every query; the toggle button clears it and tscbStore rewrites it.
    ''' </summary>
    Private idType, listType, whereStr, storeStr As String
    ''' <summary>
    ''' Holds a Control, a DataGridViewCell or a String. initializeMCLData reads the starting search
    ''' text from it, and assignIdControl and btnExit write or focus back through it. A String
    ''' receives no result, because no write-back branch matches it.
    ''' </summary>
    Private idControl As Object
    Private mreturnRecord As Boolean
    ''' <summary>
    ''' Result of the latest selectRecords call, and the same object the grids are bound to. Hiding
    ''' paths call Clear on it rather than replacing it, so a bound grid empties at once.
    ''' </summary>
    Private dTable As DataTable
    ''' <summary>
    ''' Table names are expected as "schema.table"; several methods split on "." and take part 1, so
    ''' a name without a dot makes them fail into the error handler.
    ''' </summary>
    Private dTableName, dTableNameProduct, dTableNameLocate As String
    ''' <summary>
    ''' Comma-separated field names. In a code or ledger list, field 0 is the id and field 1 the
    ''' name. In Locate mode, a locate field comes first, then the id and the name.
    ''' </summary>
    Private dFieldList, dFieldListProduct, dFieldListLocate As String
    ''' <summary>
    ''' When this is Nothing, initializeMCLData always shows the cost column; otherwise an "Enable
    ''' Cost" feature check decides.
    ''' </summary>
    Private featureList As New List(Of talderexRAFiles)
    ''' <summary>
    ''' One configuration entry per grid column, reloaded on each initializeMCL call.
    ''' </summary>
    Private gridCols As New List(Of talderexRAFiles)
    ''' <summary>
    ''' Runs the query started by initializeMCLData off the UI thread; bw_RunWorkerCompleted binds
    ''' the result.
    ''' </summary>
    Dim WithEvents bw As New BackgroundWorker

    ''' <summary>
    ''' Raised instead of returning a code when Enter is pressed with ToolStripComboBox1 at index 1;
    ''' it carries no data, so a handler has to read what it needs elsewhere.
    ''' </summary>
    Public Event listMasterkeyPressed()
#End Region

#Region "Properties"
    ''' <summary>
    ''' These setters only store values; nothing is checked or applied until initializeMCL,
    ''' initializeMCLData or selectRecords reads them, so all of them must be set before those
    ''' calls.
    ''' </summary>
    Public WriteOnly Property listTypeOf As String
        Set(value As String)
            listType = value
        End Set
    End Property
    Public WriteOnly Property talderexReturnRecord As Boolean
        Set(ByVal value As Boolean)
            mreturnRecord = value
        End Set
    End Property
    Public WriteOnly Property talderexWhereString As String
        Set(value As String)
            whereStr = value
        End Set
    End Property
    Public WriteOnly Property talderexDataTableName As Object
        Set(value As Object)
            dTableName = value
        End Set
    End Property
    Public WriteOnly Property talderexDataTableNameProduct As Object
        Set(value As Object)
            dTableNameProduct = value
        End Set
    End Property
    Public WriteOnly Property talderexDataTableNameLocate As Object
        Set(value As Object)
            dTableNameLocate = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the object itself (control, cell or string), not a name; the type tests in
    ''' initializeMCLData, assignIdControl and btnExit_Click decide how it is used.
    ''' </summary>
    Public WriteOnly Property talderexIdControlName As Object
        Set(value As Object)
            idControl = value
        End Set
    End Property
    Public WriteOnly Property talderexDFieldList As String
        Set(value As String)
            dFieldList = value
        End Set
    End Property
    Public WriteOnly Property talderexDFieldListProduct As String
        Set(value As String)
            dFieldListProduct = value
        End Set
    End Property
    Public WriteOnly Property talderexDFieldListLocate As String
        Set(value As String)
            dFieldListLocate = value
        End Set
    End Property
    Public WriteOnly Property ipnidType As String
        Set(ByVal value As String)
            idType = value
        End Set
    End Property
    ''' <summary>
    ''' Replaces the list reference; passing Nothing makes the cost column always visible.
    ''' </summary>
    Public WriteOnly Property ipnfeatureList As System.Collections.Generic.List(Of talderexRAFiles)
        Set(value As System.Collections.Generic.List(Of talderexRAFiles))
            featureList = value
        End Set
    End Property
#End Region

    Public Sub New()
        InitializeComponent()
        ' Only the form's own surface starts a drag: clicks on child controls such as the grids go
        ' to those controls instead.
        AddHandler MouseDown, AddressOf lstMasterCodeList_MouseDown
    End Sub

#Region "Functions and Procedures"
    ''' <summary>
    ''' Builds the toolbar state and grid columns for listType. listTypeOf and talderexDFieldList
    ''' must be set first. Returns True on success and False after reporting an exception.
    ''' </summary>
    Public ReadOnly Property initializeMCL As Boolean
        Get
            Try
                With Me
                    lblLoading.Location = New Point(300, 300)
                    lblLoading.Size = New Point(100, 20)
                    searchText.Location = New Point(0, 30)
                    searchText.Size = New Point(Me.Width, 50)

                    ' Centres a 100-pixel button near the bottom edge. For example, with Width 600
                    ' and Height 400 it spans x 250 to 350 and y 375 to 395, just below the grid,
                    ' which ends at y 370.
                    btnExit.Location = New Point((Me.Width / 2) - 50, Me.Height - 25)
                    btnExit.Size = New Point(100, 20)
                    btnExit.Text = "&Exit"

                    ' Only the two ledger-style lists show the locate selector. Other lists hide
                    ' the combo box but leave the tslLocate label as it was.
                    Select Case listType
                        Case "CodeListLocate"
                            tslLocate.Visible = True
                            tscbLocate.Visible = True
                        Case "CodeListLedger"
                            tslLocate.Visible = True
                            tscbLocate.Visible = True
                            ' If this changes the selection, tscbLocate_SelectedIndexChanged runs;
                            ' it does nothing while tscbLocate is not visible.
                            tscbLocate.SelectedItem = "None"
                        Case Else
                            tscbLocate.Visible = False
                    End Select

                    ' Each entry's fldValue is a comma-separated list of at least six parts. Parts
                    ' 0 to 4 go to talderexGridColumnStyle, part 2 is also the column name, and
                    ' part 5 hides the column when it is exactly "False".
                    gridCols = talderexGV.talderexListObject(talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("General", 2, 2, "", "")), "=", "List", listType, "lstMasterCodeList", "", "", "")


                    ' Product lists get their own grid, so its columns and binding never disturb
                    ' the code-list grid, and the reverse.
                    Dim dgt As DataGridView = Nothing
                    Select Case listType
                        Case "CodeListProduct", "CodeListProductStore"
                            dgt = codeListGridProduct
                        Case Else
                            dgt = codeListGrid
                    End Select

                    With dgt
                        ' Clearing first lets initializeMCL run again, as
                        ' tscbLocate_SelectedIndexChanged does, without duplicating columns.
                        .Columns.Clear()
                        .Location = New Point(0, 50)
                        ' The grid starts under the search box at y 50 and leaves 30 pixels at the
                        ' bottom for btnExit; with Height 400 it covers y 50 to 370.
                        .Size = New Point(Me.Width, Me.Height - 80)

                        .BackColor = Me.BackColor

                        .ForeColor = Color.Black
                        .Font = New Font("Segoe UI", 8, FontStyle.Regular)
                        .BackgroundColor = Color.White
                        .RowsDefaultCellStyle.BackColor = Color.FromArgb(191, 205, 219)
                        .AlternatingRowsDefaultCellStyle.BackColor = Color.White

                        .RowTemplate.Height = 20
                        .RowHeadersWidth = 30

                        ' With auto-generation off, only the configured columns appear, and any
                        ' other column the query returns stays hidden from the user.
                        .AutoGenerateColumns = False
                        .ReadOnly = True

                        ' Builds one column per configuration entry; the entry's column name (part
                        ' 2) must match a field the query returns, or the column stays empty.
                        For indexCount As Integer = 0 To gridCols.Count - 1
                            Dim val As String() = gridCols(indexCount).fldValue.Split(",")
                            Select Case listType
                                Case "CodeListProduct"
                                Case "CodeListProductStore"
                                ' CodeList and CodeListLocate select their fields as fldlocate, fldid, fldname, fldclbal, as the ledger list does.
                                Case "CodeList", "CodeListLedger", "CodeListLocate"
                                Case Else
                                    ' For any other list type the column name comes from the same
                                    ' position in dFieldList. That list needs at least
                                    ' gridCols.Count fields, or the index fails and initializeMCL
                                    ' returns False.
                                    val(2) = dFieldList.Split(",")(indexCount)
                            End Select
                            .Columns.Add(talderexGV.talderexGridColumnStyle(val(0), val(1), val(2), val(3), val(4), False))
                            ' The comparison is exact and case-sensitive, so "false" or a blank
                            ' part 5 leaves the column visible.
                            .Columns(val(2)).Visible = IIf(val(5) = "False", False, True)
                        Next

                        ' Full-row selection matters because Enter, double-click and the arrow
                        ' keys all read SelectedRows(0).
                        .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
                    End With
                    dgt = Nothing

                    Select Case listType
                        Case "CodeListProductStore"
                            ToolStripButtonStock.Visible = True

                            Dim storeTable As DataTable = Nothing
                            ' Loads the active stores, ordered by name, for the store selector;
                            ' when none come back, the selector stays as it was.
                            storeTable = talderexDbsTool.talderexReaderDataTable("fldstoreid, fldstorename", talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "08", "", "TableMaster", "", ""), "mstatus = 'Active'", "", "", "fldstorename", 0, False, False)
                            If storeTable IsNot Nothing AndAlso storeTable.Rows.Count > 0 Then
                                ' tscbStore_SelectedIndexChanged queries only while tscbStore is
                                ' visible, so selection changes raised by this binding, before
                                ' Visible is set, do not query while it is still hidden.
                                tscbStore.ComboBox.DataSource = storeTable
                                tscbStore.ComboBox.ValueMember = "fldstoreid"
                                tscbStore.ComboBox.DisplayMember = "fldstorename"
                                tscbStore.Visible = True
                            End If

                            Dim gridStyles As List(Of talderexRAFiles) = talderexGV.talderexListObject(talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("General", 2, 2, "", "")), "=", "List", "", "GridStyleStore", "", "", "20")
                            With stockGrid
                                ' The DataSource is released before Rows.Clear because
                                ' DataGridView refuses to clear rows while data-bound.
                                .DataSource = Nothing
                                .Rows.Clear()

                                .Columns.Clear()

                                .AutoGenerateColumns = False
                                .ReadOnly = True
                                ' Binds every row of the same store table, without the status
                                ' filter or ordering used for the combo, so each store gets a row
                                ' for the per-store figures.
                                .DataSource = talderexDbsTool.talderexReaderDataTable("fldstoreid, fldstorename", talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "08", "", "TableMaster", "", ""), "", "", "", "", 0, False, False)

                                For indexCount As Integer = 0 To gridStyles.Count - 1
                                    Dim param As String() = gridStyles(indexCount).fldValue.Split(",")
                                    .Columns.Add(talderexGV.talderexGridColumnStyle(param(0), param(1), param(2), param(3), param(4), False))
                                    .Columns(param(2)).Visible = IIf(param(5) = "False", False, True)
                                Next

                                ' These six columns have no source in the bound table;
                                ' codeListGrid_CellMouseDown fills them for the product that was
                                ' right-clicked.
                                .Columns.Add(talderexGV.talderexGridColumnStyle(3, "String", "stockUnit", "", 70, True))
                                .Columns.Item("stockUnit").HeaderText = "Unit"

                                .Columns.Add(talderexGV.talderexGridColumnStyle(4, "Decimal", "storeStock", "", 70, True))
                                .Columns.Item("storeStock").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .Columns.Item("storeStock").HeaderText = "Stock"

                                .Columns.Add(talderexGV.talderexGridColumnStyle(5, "Decimal", "storePending", "", 70, True))
                                .Columns.Item("storePending").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .Columns.Item("storePending").HeaderText = "Pending"

                                .Columns.Add(talderexGV.talderexGridColumnStyle(6, "Decimal", "storeBal", "", 70, True))
                                .Columns.Item("storeBal").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .Columns.Item("storeBal").HeaderText = "Balance"

                                .Columns.Add(talderexGV.talderexGridColumnStyle(6, "Decimal", "fldunitcost", "", 70, True))
                                .Columns.Item("fldunitcost").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .Columns.Item("fldunitcost").HeaderText = "Unit Cost"

                                .Columns.Add(talderexGV.talderexGridColumnStyle(6, "Decimal", "fldunitprice", "", 70, True))
                                .Columns.Item("fldunitprice").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .Columns.Item("fldunitprice").HeaderText = "Unit Price"
                            End With
                    End Select

                End With
                ' True only when every step above completed; callers in this class ignore the
                ' result.
                Return True
            Catch ex As Exception
                renriZaVariables.talderexErrorHandler(ex)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Loads and shows the list, or hides it if it is already showing. It copies the caller's value
    ''' into searchText, starts the background query, and configures the chosen grid's columns. It
    ''' returns True only when the form was hidden and that grid has no columns; every other path,
    ''' including an error, returns False.
    ''' </summary>
    Public ReadOnly Property initializeMCLData As Boolean
        Get
            Try
                With Me
                    ' Setting searchText.Text raises TextChanged, which runs talderexFindString
                    ' against whatever rows the grid already holds. A DBNull cell value leaves the
                    ' search text unchanged.
                    If TypeOf (idControl) Is Control Then
                        searchText.Text = idControl.text
                    ElseIf TypeOf (idControl) Is DataGridViewCell Then
                        If Not IsDBNull(idControl.value) Then
                            searchText.Text = idControl.value
                        End If
                    ElseIf TypeOf (idControl) Is String Then
                        searchText.Text = idControl
                    End If

                    ' When the worker is already busy, no new query starts and the earlier one's
                    ' result is bound when it completes.
                    If bw.IsBusy <> True Then
                        lblLoading.Visible = True
                        bw.RunWorkerAsync()
                    End If

                    Dim dgt As DataGridView = Nothing
                    Select Case listType
                        Case "CodeListProduct", "CodeListProductStore"
                            dgt = codeListGridProduct
                            tscbLocate.Visible = False
                            tscbStore.Visible = True
                        Case Else
                            dgt = codeListGrid
                            tscbStore.Visible = False
                            tscbLocate.Visible = True
                    End Select
                    ' The query runs in the background, so this sort sees rows bound by an earlier
                    ' load. The column named by dFieldList field 1 must exist in the grid.
                    If dgt.Rows.Count > 0 Then dgt.Sort(dgt.Columns(dFieldList.Split(",")(1)), ListSortDirection.Ascending)

                    ' A second call while the form is showing hides it, so initializeMCLData works
                    ' as a show/hide toggle.
                    If .Visible Then
                        Visible = False
                        Return False
                    Else
                        If dgt.ColumnCount > 0 Then
                            Select Case listType
                                Case "CodeListProduct", "CodeListProductStore"
                                    ' When wholesale pricing is off, the wholesale price column is
                                    ' hidden; when it is on, both prices stay and the plain price
                                    ' is relabelled as retail.
                                    If renriZaVariables.galreniaDictionary("wholesaleFlag") = "False" Then
                                        dgt.Columns("fldunitwprice").Visible = False
                                    Else
                                        dgt.Columns("fldunitprice").HeaderText = "Retail Price"
                                    End If

                                    ' The cost column shows when featureList is Nothing or its
                                    ' "Enable Cost" check passes.
                                    If featureList IsNot Nothing AndAlso Not talderexDbsTool.talderexEntryValidate("", featureList, "Feature", "Enable Cost", False) Then
                                        dgt.Columns("fldunitcost").Visible = False
                                    Else
                                        dgt.Columns("fldunitcost").Visible = True
                                    End If

                                    ' Takes "08" plus the next nine characters of whereStr as the
                                    ' store id to preselect. For whereStr "x = '08123456789'",
                                    ' group 1 is "123456789'" and the id is "08123456789". Fewer
                                    ' than nine characters after "08" makes Substring fail into
                                    ' the error handler.
                                    Dim rgx_whereStr As Match = Regex.Match(whereStr, "08(.*)")
                                    If rgx_whereStr.Success = True Then
                                        Dim lctn As String = rgx_whereStr.Groups(1).Value
                                        Dim lctn_str As String = "08" + lctn.Substring(0, 9).ToString
                                        ' tscbStore was made visible above, so this selection
                                        ' change runs tscbStore_SelectedIndexChanged, which
                                        ' rewrites whereStr and queries again.
                                        tscbStore.ComboBox.SelectedValue = lctn_str
                                    End If

                                    codeListGrid.Visible = False
                                Case Else
                                    codeListGridProduct.Visible = False

                                    ' Column 0 (the locate field) and column 3 (the balance) are
                                    ' switched per list type. Locate mode shows both and titles
                                    ' column 0 with the chosen search key.
                                    Select Case listType
                                        Case "CodeList"
                                            dgt.Columns(0).Visible = False
                                            dgt.Columns(3).Visible = False
                                        Case "CodeListLedger"
                                            dgt.Columns(0).Visible = False
                                            dgt.Columns(3).Visible = True
                                        Case "CodeListLocate"
                                            dgt.Columns(0).Visible = True
                                            dgt.Columns(3).Visible = True
                                            dgt.Columns(0).HeaderText = tscbLocate.SelectedItem.ToString
                                    End Select
                            End Select
                            dgt.Visible = True

                            Return False
                        Else
                            ' Leaves the return mode at index 0, which hides the form after a
                            ' pick, when nothing is selected yet.
                            If ToolStripComboBox1.SelectedIndex < 0 Then ToolStripComboBox1.SelectedIndex = 0
                            Return True
                        End If
                    End If
                End With
            Catch ex As Exception
                renriZaVariables.talderexErrorHandler(ex)
                Return False
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Builds and runs the list query and leaves the rows in dTable; nothing is bound here. It runs
    ''' on the worker thread from bw_DoWork and on the UI thread from the Insert key, the toggle
    ''' button and the store selector. When findRow is False, dTable keeps its previous rows.
    ''' </summary>
    Private Sub selectRecords(ByVal searchTextStr As String, Optional ByVal textFlag As Boolean = False)
        Try
            Dim findRow As Boolean = True
            Dim dest_tblName, dest_fldList As String
            dest_tblName = Nothing
            dest_fldList = Nothing

            ' Product lists query the product table and field list; every other list starts from
            ' the master table and dFieldList.
            Select Case listType
                Case "CodeListProduct", "CodeListProductStore"
                    dest_tblName = dTableNameProduct
                    dest_fldList = dFieldListProduct
                Case Else
                    dest_tblName = dTableName
                    dest_fldList = dFieldList
                    'search and append additional field
                    Select Case listType
                        Case "CodeListLedger"
                            Dim searchKey_str_chk As String = "None"

                            Dim dbsType_str As String = String.Empty
                            Dim forClause_str As String = String.Empty
                            ' dbsType_str is the table part of dTableName, and characters 4 to 5
                            ' are its two-digit code. For "db.mst_01_customer" that is
                            ' "mst_01_customer" and "01".
                            dbsType_str = dTableName.Split(".")(1)
                            Dim lo_list As List(Of talderexRAFiles) = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", dbsType_str.Substring(4, 2), dbsType_str, "", "", "")
                            ' The per-table custom setting "CodeListSearchKey" names the default
                            ' search field, or "None" to keep a plain ledger.
                            searchKey_str_chk = talderexGV.talderexListObject(renriZaVariables.mlistCustom, "=", "Value", dbsType_str.Substring(4, 2), "CodeListSearchKey", "", "", "")

                            ' Reassigning the field lasts: from here on, every grid choice, key
                            ' handler and later query of this instance treats the list as
                            ' CodeListLocate, with the locate column first in dFieldList.
                            If searchKey_str_chk.ToLower <> "None".ToLower Then
                                listType = "CodeListLocate"

                                ' Repeats the same lookup once if the first returned no entries.
                                If lo_list.Count = 0 Then lo_list = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", dbsType_str.Substring(4, 2), dbsType_str, "", "", "")

                                Select Case searchKey_str_chk.ToLower
                                    Case "Telephone".ToLower
                                        dest_fldList = talderexGV.talderexListObject(lo_list, "=", "Value", dbsType_str.Substring(4, 2), "", "", "", "fldtel").ToString.Split(",")(0)
                                    Case "Mobile".ToLower
                                        dest_fldList = talderexGV.talderexListObject(lo_list, "=", "Value", dbsType_str.Substring(4, 2), "", "", "", "fldmobile").ToString.Split(",")(0)
                                    Case "Alias".ToLower
                                        dest_fldList = talderexGV.talderexListObject(lo_list, "=", "Value", dbsType_str.Substring(4, 2), "", "", "", "fldremark").ToString.Split(",")(0)
                                End Select
                                ' The locate field is prepended to the table's normal field list,
                                ' and the balance field is appended. For a "Mobile" key this gives
                                ' the mobile field, then the id, name and other fields, then
                                ' "fldclbal".
                                dest_fldList = dest_fldList & "," & talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", dbsType_str.Substring(4, 2), dbsType_str, "", "", "")
                                dest_fldList = dest_fldList + ",fldclbal"
                                dFieldList = dest_fldList
                            End If
                    End Select
            End Select

            ' For these id types an empty search skips the query. For "01", "MID", "02" and "03",
            ' textFlag True (Insert key, store change) forces it anyway, listing every row that
            ' whereStr allows. For "05", "PID", "UID", "PNO" and "BNO" an empty search never
            ' queries.
            Select Case idType
                Case "05", "PID", "UID", "PNO", "BNO", "01", "MID", "02", "03"
                    If searchTextStr.Length <= 0 Then findRow = False
                    Select Case idType
                        Case "05", "PID", "UID", "PNO", "BNO"
                        Case Else
                            If textFlag = True Then findRow = True
                    End Select
            End Select

            If findRow = True Then
                ' searchStr is field 0. searchStr2 is the name field: field 2 in Locate mode,
                ' otherwise field 1 up to any ";". For "fldid,fldname;x", searchStr2 is "fldname".
                Dim searchStr As String = dest_fldList.ToString.Split(",")(0)
                Dim searchStr2 As String
                Dim searchTextSql As String = MySqlHelper.EscapeString(searchTextStr)

                Select Case listType
                    Case "CodeListLocate"
                        searchStr2 = dest_fldList.ToString.Split(",")(2)
                    Case Else
                        searchStr2 = dest_fldList.ToString.Split(",")(1).Split(";")(0)
                End Select

                Dim whrcls As String = String.Empty

                ' PNO matches field 0 by prefix or the name anywhere in it; every other type
                ' matches only the name. Searching "ab" as PNO gives "(f0 like 'ab%' or f1 like
                ' '%ab%')", built from the escaped text.
                If searchTextStr.Length > 0 Then
                    Select Case idType
                        Case "PNO"
                            whrcls = String.Format( _
                                "({0} like '{2}%' or {1} like '%{2}%')", _
                                searchStr, searchStr2, searchTextSql)
                        Case Else
                            whrcls = String.Format( _
                               "({0} like '%{1}%')", _
                               searchStr2, searchTextSql)
                    End Select

                    ' The caller's whereStr goes first and is ANDed with the search condition; an
                    ' empty search uses whereStr alone.
                    If whereStr.Length > 0 Then whrcls = whereStr & " AND " & whrcls
                Else
                    whrcls = whereStr
                End If

                Dim selStr As String = String.Empty
                Dim whrStr As String = String.Empty

                Select Case listType
                    ' Field 0 fills both fldlocate and fldid, and a blank fldclbal is added, so a
                    ' plain code list returns the same four columns as the ledger and locate
                    ' queries.
                    Case "CodeList"
                        selStr = String.Format( _
                                        "SELECT " & _
                                        "{0} fldlocate, " & _
                                        "{0} fldid, " & _
                                        "{1} fldname, ' ' fldclbal ", _
                                         dest_fldList.Split(",")(0), _
                                         dest_fldList.Split(",")(1))
                        selStr = selStr + "FROM " & dest_tblName
                        whrStr = ""
                    Case "CodeListLedger"
                        Dim dbver As String = talderexGV.talderexDatabaseName("mst", False, "")
                        Dim tablejoin As String = String.Empty
                        Dim joinStr As String = String.Empty
                        tablejoin += dest_tblName + " " + "mst"
                        ' Each master row is left-joined to its "_balance" table on the id in
                        ' field 0, so a master row without a balance still appears, with a NULL
                        ' balance.
                        joinStr += "LEFT JOIN " + dest_tblName + "_balance" + " bal ON " + "mst." + dest_fldList.Split(",")(0) + " = " + "bal.fldid"

                        selStr = "SELECT "
                        selStr += "mst." + dest_fldList.Split(",")(0) + " fldlocate, "
                        selStr += "mst." + dest_fldList.Split(",")(0) + " fldid, "
                        selStr += "mst." + dest_fldList.Split(",")(1) + " fldname, "
                        selStr += "bal.fldclbal fldclbal "
                        selStr += "FROM " + tablejoin + " "
                        selStr += joinStr
                    Case "CodeListLocate"
                        whrStr = ""

                        Dim dbver As String = talderexGV.talderexDatabaseName("mst", False, "")
                        Dim tablejoin As String = String.Empty
                        Dim joinStr As String = String.Empty
                        tablejoin += dest_tblName + " " + "mst"
                        ' In Locate mode the id is field 1, because field 0 is the locate field,
                        ' so the balance join uses field 1.
                        joinStr += "LEFT JOIN " + dest_tblName + "_balance" + " bal ON " + "mst." + dest_fldList.Split(",")(1) + " = " + "bal.fldid"

                        selStr = "SELECT "
                        selStr += "mst." + dest_fldList.Split(",")(0) + " fldlocate, "
                        selStr += "mst." + dest_fldList.Split(",")(1) + " fldid, "
                        selStr += "mst." + dest_fldList.Split(",")(2) + " fldname, "
                        selStr += "bal.fldclbal fldclbal "
                        selStr += "FROM " + tablejoin + " "
                        selStr += joinStr
                    ' The first selected column is always aliased fldproductid, so grid column 0
                    ' holds the code that matched the id type: product id, unit code, part number
                    ' or barcode. The other tables are left-joined back through the product id.
                    Case "CodeListProduct"
                        Dim dbver As String = talderexGV.talderexDatabaseName("prd", False, "")
                        Dim tableJoin As String = String.Empty
                        Dim joinStr As String = String.Empty

                        selStr = "SELECT "
                        Select Case idType
                            Case "PID"
                                tableJoin = String.Format("{0}.prd_05_product prd", dbver)
                                selStr += "prd.fldproductid, "
                                joinStr = String.Format("LEFT JOIN {0}.prd_05_product_unit unt ON " & _
                                                        "prd.fldproductid = unt.fldunitproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_05_product_balance bal ON " & _
                                                        "prd.fldproductid = bal.fldid", _
                                                        dbver)
                            Case "UID"
                                tableJoin = String.Format("{0}.prd_05_product_unit unt", dbver)
                                selStr += "unt.fldunitcode as fldproductid, "
                                joinStr = String.Format("LEFT JOIN {0}.prd_05_product prd ON " & _
                                                        "unt.fldunitproductid = prd.fldproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_05_product_balance bal ON " & _
                                                        "unt.fldunitproductid = bal.fldid", _
                                                        dbver)
                            Case "PNO"
                                tableJoin = String.Format("{0}.prd_05_product_partno pno", dbver)
                                selStr += "pno.fldpartnoid as fldproductid, "
                                joinStr = String.Format("LEFT JOIN {0}.prd_05_product prd ON " & _
                                                        "pno.fldpartnoproductid = prd.fldproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_05_product_unit unt ON " & _
                                                        "pno.fldpartnoproductid = unt.fldunitproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_05_product_balance bal ON " & _
                                                        "pno.fldpartnoproductid = bal.fldid", _
                                                        dbver)
                            Case "BNO"
                                tableJoin = String.Format("{0}.prd_05_product_barcode bno", dbver)
                                selStr += "bno.fldbarcode as fldproductid, "
                                joinStr = String.Format("LEFT JOIN {0}.prd_05_product prd ON " & _
                                                        "bno.fldbcodeproductid = prd.fldproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_05_product_unit unt ON " & _
                                                        "bno.fldbcodeproductid = unt.fldunitproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_05_product_balance bal ON " & _
                                                        "bno.fldbcodeproductid = bal.fldid", _
                                                        dbver)
                        End Select
                        ' The same trailing columns for every id type, so one product grid layout
                        ' serves all four.
                        selStr += "prd.fldproductname, unt.fldunitproductunit, bal.fldclbal fldclbal, unt.fldunitcost, unt.fldunitprice, unt.fldunitwprice "
                        selStr += "FROM " & tableJoin & " "
                        selStr += joinStr
                        ' Only default-unit rows are kept, giving one row per product or per code,
                        ' not one per unit.
                        whrStr = "unt.fldunitdefault = 'Y'"
                    ' Same shape as CodeListProduct, but the balance comes from the per-store
                    ' balance table on fldprodid; each matching balance row yields its own result
                    ' row unless whereStr narrows it.
                    Case "CodeListProductStore"
                        Dim dbver As String = talderexGV.talderexDatabaseName("prd", False, "")
                        Dim tableJoin As String = String.Empty
                        Dim joinStr As String = String.Empty

                        selStr = "SELECT "
                        Select Case idType
                            Case "PID"
                                tableJoin = String.Format("{0}.prd_05_product prd", dbver)
                                selStr += "prd.fldproductid, "
                                joinStr = String.Format("LEFT JOIN {0}.prd_05_product_unit unt ON " & _
                                                        "prd.fldproductid = unt.fldunitproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_08_stores_balance bal ON " & _
                                                        "prd.fldproductid = bal.fldprodid", _
                                                        dbver)
                            Case "UID"
                                tableJoin = String.Format("{0}.prd_05_product_unit unt", dbver)
                                selStr += "unt.fldunitcode as fldproductid, "
                                joinStr = String.Format("LEFT JOIN {0}.prd_05_product prd ON " & _
                                                        "unt.fldunitproductid = prd.fldproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_08_stores_balance bal ON " & _
                                                        "unt.fldunitproductid = bal.fldprodid", _
                                                        dbver)
                            Case "PNO"
                                tableJoin = String.Format("{0}.prd_05_product_partno pno", dbver)
                                selStr += "pno.fldpartnoid as fldproductid, "
                                joinStr = String.Format("LEFT JOIN {0}.prd_05_product prd ON " & _
                                                        "pno.fldpartnoproductid = prd.fldproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_05_product_unit unt ON " & _
                                                        "pno.fldpartnoproductid = unt.fldunitproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_08_stores_balance bal ON " & _
                                                        "pno.fldpartnoproductid = bal.fldprodid", _
                                                        dbver)
                            Case "BNO"
                                tableJoin = String.Format("{0}.prd_05_product_barcode bno", dbver)
                                selStr += "bno.fldbarcode as fldproductid, "
                                joinStr = String.Format("LEFT JOIN {0}.prd_05_product prd ON " & _
                                                        "bno.fldbcodeproductid = prd.fldproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_05_product_unit unt ON " & _
                                                        "bno.fldbcodeproductid = unt.fldunitproductid ", _
                                                        dbver)
                                joinStr += String.Format("LEFT JOIN {0}.prd_08_stores_balance bal ON " & _
                                                        "bno.fldbcodeproductid = bal.fldprodid", _
                                                        dbver)
                        End Select
                        selStr += "prd.fldproductname, unt.fldunitproductunit, bal.fldclbal fldclbal, unt.fldunitcost, unt.fldunitprice, unt.fldunitwprice "
                        selStr += "FROM " & tableJoin & " "
                        selStr += joinStr
                        whrStr = "unt.fldunitdefault = 'Y'"
                End Select

                ' The two-digit code between the first and second "_" of the table part;
                ' "db.mst_01_customer" gives "01".
                Dim dbFld As String = dest_tblName.Split(".")(1).Split("_")(1)
                Dim lctn_sql As String = String.Empty
                Dim brncd_str As String = String.Empty

                Select Case dbFld
                    Case "01", "02", "03", "04", "08"
                        Dim dfldList As String = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Value", dbFld, dest_tblName.Split(".")(1), "", "", "").ToString.Split(",")(0)
                        ' When this table's branch flag is "0", rows are limited to the branch
                        ' list. MySQL's SUBSTRING is 1-based, so for a code "AB12xyz" it compares
                        ' "12" with the codes in branchStr.
                        If renriZaVariables.galreniaDictionary("branch" + dbFld) = "0" Then
                            lctn_sql = "SUBSTRING(" + dfldList + ", 3, 2) IN (" + renriZaVariables.galreniaDictionary("branchStr") + ")"
                        End If
                End Select

                Select Case dbFld
                    ' This join must be added to selStr before the WHERE clause is built below. It joins on
                    ' the id, field 1 in Locate mode where field 0 holds the locate column.
                    Case "03"
                        Dim join_q As String = String.Empty
                        join_q = String.Format(" LEFT JOIN {0}_feature ftr ON {1} = ftr.fldftremployeeid", _
                                               dest_tblName, _
                                               dest_fldList.Split(",")(If(listType = "CodeListLocate", 1, 0)))
                        selStr += join_q
                End Select

                Dim pselStr As String = String.Empty
                pselStr = selStr

                ' Adds exactly one WHERE: from whrcls if present, otherwise from whrStr, otherwise
                ' from lctn_sql. Each later condition is joined with AND.
                If whrcls.Length > 0 Then pselStr = pselStr + " WHERE " + whrcls
                If whrStr.Length > 0 Then
                    If whrcls.Length > 0 Then
                        pselStr = pselStr + " AND " + whrStr
                    Else
                        pselStr = pselStr + " WHERE " + whrStr
                    End If
                End If

                ' A non-empty whrStr means a WHERE was already written by one of the two branches
                ' above, so AND is always right in that case.
                If lctn_sql.Length > 0 Then
                    If whrStr.Length > 0 Then
                        pselStr = pselStr + " AND " + lctn_sql
                    Else
                        If whrcls.Length > 0 Then
                            pselStr = pselStr + " AND " + lctn_sql
                        Else
                            pselStr = pselStr + " WHERE " + lctn_sql
                        End If

                    End If
                End If

                ' Sorts by where the search text first appears in the name, then by name.
                ' Searching "an" puts "andrew" (position 1) before "dan" (position 2). Rows
                ' matched only through the PNO prefix get 0 and come first.
                pselStr = pselStr + " ORDER BY  LOCATE('" & searchTextSql & "', " & searchStr2 & ") ASC, " & searchStr2 & " ASC"
                ' Replaces dTable with a new table; grids show it only once a caller binds it.
                dTable = talderexDbsTool.GetListTable(pselStr, 1, False)
            End If
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the chosen code back to idControl and moves focus there. Always returns Nothing. An
    ''' empty masterid, from a hidden grid or an empty selection, is still written.
    ''' </summary>
    Private Function assignIdControl(ByVal masterid As String)
        Try
            If TypeOf (idControl) Is Control Then
                idControl.Text = masterid
                idControl.Focus()
            ElseIf TypeOf (idControl) Is DataGridViewCell Then
                idControl.Value = masterid
                idControl.DataGridView.Focus()
                idControl.DataGridView.CurrentCell = idControl
            ElseIf TypeOf (idControl) Is DataGridViewTextBoxCell Then
                idControl.Text = masterid
                idControl.Focus()
            End If

            ' Index 0 closes the list after one pick and empties the bound table. Any other index
            ' keeps it open with focus on the grid, so several codes can be sent in a row.
            If ToolStripComboBox1.SelectedIndex = 0 Then
                Visible = False
                If dTable IsNot Nothing Then dTable.Clear()
            Else
                Dim dgt As DataGridView = Nothing
                Select Case listType
                    Case "CodeListProduct", "CodeListProductStore"
                        dgt = codeListGridProduct
                    Case Else
                        dgt = codeListGrid
                End Select
                dgt.Focus()
            End If

            Return Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Button and KeyPress Event"
    ''' <summary>
    ''' Closes without writing anything back, returns focus to the caller's control or cell, and
    ''' empties the bound table.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Try
            Visible = False
            If TypeOf (idControl) Is Control Then
                idControl.Focus()
            ElseIf TypeOf (idControl) Is DataGridViewCell Then
                idControl.DataGridView.Focus()
                idControl.DataGridView.CurrentCell = idControl
            ElseIf TypeOf (idControl) Is DataGridViewTextBoxCell Then
                idControl.Focus()
            End If
            If dTable IsNot Nothing Then dTable.Clear()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub searchText_GotFocus(sender As Object, e As EventArgs) Handles searchText.GotFocus
        Try
            With searchText
                ' Selecting all the text on focus lets the next keystroke replace the search. The
                ' Insert key relies on this to tell a full selection apart.
                .SelectionStart = 0
                .SelectionLength = .TextLength
            End With
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub searchText_TextChanged(sender As Object, e As EventArgs) Handles searchText.TextChanged
        Try
            Dim dgt As DataGridView = Nothing
            ' Column 1 is where fldproductname sits in the product SELECT, and column 2 is where
            ' fldname sits in the code-list SELECT, so the incremental find runs on the name.
            Dim cidx As Integer = 1

            Select Case listType
                Case "CodeListProduct", "CodeListProductStore"
                    dgt = codeListGridProduct
                Case Else
                    dgt = codeListGrid
                    cidx = 2
            End Select

            talderexGV.talderexFindString(dgt, cidx, searchText.Text)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub


    Private Sub searchText_KeyDown(sender As Object, e As KeyEventArgs) Handles searchText.KeyDown
        Try
            Dim dgt As DataGridView = Nothing
            Select Case listType
                Case "CodeListProduct", "CodeListProductStore"
                    dgt = codeListGridProduct
                Case Else
                    dgt = codeListGrid
            End Select
            Select Case e.KeyCode
                Case Keys.Enter
                    ' Enter is handled exactly as on the grid, so a pick can be made straight from
                    ' the search box.
                    codeListGrid_KeyDown(sender, e)
                Case Keys.Insert
                    ' Insert reruns the query synchronously on the UI thread. If the whole text is
                    ' selected it is cleared first, which, with textFlag True, lists every row
                    ' whereStr allows.
                    If searchText.SelectionLength = searchText.TextLength Then searchText.Text = ""
                    selectRecords(searchText.Text, True)
                    dgt.DataSource = dTable
                    With searchText
                        .SelectionStart = 0
                        .SelectionLength = .TextLength
                        .Focus()
                    End With
                Case Keys.Down
                    If dgt.SelectedRows.Count > 0 Then
                        Select Case listType
                            Case "CodeList", "CodeListLedger", "CodeListLocate"
                                ' Code lists move to column 1 because column 0 is hidden there,
                                ' and DataGridView refuses a current cell in an invisible column.
                                dgt.CurrentCell = dgt.Rows(dgt.SelectedRows(0).Index).Cells(1)
                            Case Else
                                dgt.CurrentCell = dgt.Rows(dgt.SelectedRows(0).Index).Cells(0)
                        End Select
                    Else
                        dgt.CurrentCell = dgt.Rows(dgt.FirstDisplayedCell.RowIndex).Cells(0)
                    End If
                    ' The queued {DOWN} reaches the grid after it takes focus, so the selection
                    ' moves one row past the current cell.
                    SendKeys.Send("{DOWN}")
                    dgt.Focus()
                Case Keys.Up
                    If dgt.SelectedRows.Count > 0 Then
                        dgt.CurrentCell = dgt.Rows(dgt.SelectedRows(0).Index).Cells(0)
                    Else
                        dgt.CurrentCell = dgt.Rows(dgt.FirstDisplayedCell.RowIndex).Cells(0)
                    End If
                    SendKeys.Send("{UP}")
                    dgt.Focus()
                Case Keys.F2
                    ToolStripButtonToggle.PerformClick()
                Case Keys.F7
                    With tscbLocate
                        ' F7 cycles the search key and wraps around. With three items, index 2
                        ' goes back to 0. Each change runs tscbLocate_SelectedIndexChanged, which
                        ' rebuilds the list.
                        If .SelectedIndex < .Items.Count - 1 Then
                            .SelectedIndex = .SelectedIndex + 1
                        Else
                            .SelectedIndex = 0
                        End If
                    End With
                Case Keys.Escape
                    btnExit.PerformClick()
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub codeListGrid_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles codeListGrid.CellMouseDoubleClick, codeListGridProduct.CellMouseDoubleClick
        Try
            Dim dgt As DataGridView = Nothing
            Select Case listType
                Case "CodeListProduct", "CodeListProductStore"
                    dgt = codeListGridProduct
                Case Else
                    dgt = codeListGrid
            End Select
            Select Case e.Button
                Case MouseButtons.Left
                    Dim masterid As String = String.Empty
                    ' A left double-click returns column 0 of the selected row (column 1, the id, in
                    ' Locate mode, as Enter does); a hidden grid or one with no selection returns an empty code.
                    If dgt.Visible AndAlso dgt.SelectedRows.Count > 0 Then masterid = dgt.Rows(dgt.SelectedRows(0).Index).Cells(If(listType = "CodeListLocate", 1, 0)).Value
                    assignIdControl(masterid)
                Case MouseButtons.Right
                    ' A right double-click passes the clicked cell's text, from any column, to the
                    ' MDI parent's externalCall.
                    renriZaVariables.mdiParentForm.externalCall(dgt.Item(e.ColumnIndex, e.RowIndex).Value.ToString)
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub codeListGrid_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles codeListGrid.CellMouseDown, codeListGridProduct.CellMouseDown
        Try
            Dim dgt As DataGridView = Nothing
            Select Case listType
                Case "CodeListProduct", "CodeListProductStore"
                    dgt = codeListGridProduct
                Case Else
                    dgt = codeListGrid
            End Select

            Select Case e.Button
                Case MouseButtons.Right
                    ' Right-clicking a product row in the store list shows a per-store stock
                    ' overlay in stockGrid; other list types ignore the right button here.
                    If dgt.RowCount = 0 Then Exit Sub
                    Select Case listType
                        Case "CodeListProductStore"
                            ' Column 0 holds the fldproductid alias, and its escaped value filters
                            ' the unit, pending and balance reads below.
                            Dim cd As String = dgt.Rows(e.RowIndex).Cells(0).Value
                            Dim cdSql As String = MySqlHelper.EscapeString(If(cd, ""))
                            Dim dtbl_unt As DataTable = talderexDbsTool.talderexReaderDataTable("*", "prd_05_product_unit", "fldunitproductid = '" + cdSql + "'", "", "", "", 0, False, False)
                            Dim rdr_unt As String = String.Empty
                            Dim unit_rln As Decimal = 0
                            ' The default unit's name labels every store row, and its relation is
                            ' the divisor for converting pending quantities.
                            rdr_unt = dtbl_unt.Select("fldunitdefault = 'Y'").FirstOrDefault.Item("fldunitproductunit")
                            unit_rln = dtbl_unt.Select("fldunitdefault = 'Y'").FirstOrDefault.Item("fldunitrelation")

                            Dim pendSql As String
                            pendSql = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "05", "", "PendingJournal", "", "")

                            ' Sums incoming minus outgoing pending quantities per code, unit and
                            ' store from the configured pending source.
                            Dim dtblPend As DataTable = talderexDbsTool.talderexReaderDataTable("cod, store, unit, SUM(qin-qout) as qty", pendSql, "cod = '" + cdSql + "'", "cod, unit, store", "", "", 0, False, False)
                            For Each row As DataRow In dtblPend.Rows
                                row.BeginEdit()
                                ' Converts each pending quantity into default units: qty × its
                                ' unit's relation ÷ the default unit's relation. For example, 2 in
                                ' a unit with relation 12, with a default relation of 1, becomes
                                ' 24.
                                row!qty *= dtbl_unt.Select("fldunitproductunit = '" & row!unit & "'").FirstOrDefault.Item("fldunitrelation")
                                row!qty /= unit_rln
                                row.EndEdit()
                            Next

                            Dim dtblStk As DataTable = Nothing

                            ' Reads the recorded stock per store, aliased so it can be looked up
                            ' by store below.
                            dtblStk = talderexDbsTool.talderexReaderDataTable("fldstorid as store, fldclbal as qty", "prd_08_stores_balance", "fldprodid = '" + cdSql + "'", "fldstorid", "", "", 0, False, False)

                            Dim sumStk, sumPend, sumBal As Decimal

                            sumStk = 0
                            sumPend = 0
                            sumBal = 0
                            Dim stockStr, pendStr, balStr As Decimal
                            Dim stockStr2 As Double

                            For Each roww As DataGridViewRow In stockGrid.Rows
                                ' A store with no pending rows makes Compute return DBNull, and
                                ' Val turns its empty text into 0. Each value passes through the
                                ' "F" format, so it is rounded to that format's decimal places.
                                stockStr2 = Val(dtblStk.Select("store = '" & roww.Cells("fldstoreid").Value & "'").FirstOrDefault.Item("qty"))
                                stockStr = stockStr2.ToString("F")
                                stockStr2 = Val(dtblPend.Compute("SUM(qty)", "store = '" & roww.Cells("fldstoreid").Value & "'").ToString)
                                pendStr = stockStr2.ToString("F")
                                ' Balance is stock plus the net pending quantity; stock 10 with
                                ' pending -3 gives 7.
                                stockStr2 = Val(stockStr + pendStr)
                                balStr = stockStr2.ToString("F")

                                roww.Cells("stockUnit").Value = rdr_unt
                                ' Zero values are shown as blank cells. Val reads a blank back as
                                ' 0 when the totals are summed.
                                roww.Cells("storeStock").Value = IIf(stockStr <> 0, stockStr, "")
                                roww.Cells("storePending").Value = IIf(pendStr <> 0, pendStr, "")
                                roww.Cells("storeBal").Value = IIf(balStr <> 0, balStr, "")


                                roww.Cells("fldunitcost").Value = dgt.Rows(e.RowIndex).Cells("fldunitcost").Value
                                roww.Cells("fldunitprice").Value = dgt.Rows(e.RowIndex).Cells("fldunitprice").Value


                                ' Running totals across all stores, shown under the column headers
                                ' after the loop.
                                sumStk += Val(roww.Cells("storeStock").Value)
                                sumPend += Val(roww.Cells("storePending").Value)
                                sumBal += Val(roww.Cells("storeBal").Value)
                            Next
                            With stockGrid
                                .Columns.Item("fldstoreid").HeaderText = dgt.Rows(e.RowIndex).Cells("fldproductid").Value
                                .Columns.Item("fldstorename").HeaderText = dgt.Rows(e.RowIndex).Cells("fldproductname").Value
                                stockStr2 = Val(sumStk)
                                .Columns.Item("storeStock").HeaderText = "Stock" & vbNewLine + stockStr2.ToString("F")
                                stockStr2 = Val(sumPend)
                                .Columns.Item("storePending").HeaderText = "Pending" & vbNewLine + stockStr2.ToString("F")
                                stockStr2 = Val(sumBal)
                                .Columns.Item("storeBal").HeaderText = "Balance" & vbNewLine + stockStr2.ToString("F")
                                ' The overlay takes the list grid's position and size and sits on
                                ' top; the next CellMouseLeave on either list grid hides it.
                                .Location = New Point(0, 50)
                                .Size = New Point(Width, Height - 80)
                                .BringToFront()
                                .Visible = True
                            End With
                    End Select
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub codeListGrid_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs) Handles codeListGrid.CellMouseLeave, codeListGridProduct.CellMouseLeave
        Try
            ' Fires whenever the pointer leaves any cell, so the overlay disappears as soon as the
            ' mouse moves to another cell.
            stockGrid.Visible = False
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Public Sub codeListGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles codeListGrid.KeyDown, codeListGridProduct.KeyDown
        Try
            Dim dgt As DataGridView = Nothing
            Select Case listType
                Case "CodeListProduct", "CodeListProductStore"
                    dgt = codeListGridProduct
                Case Else
                    dgt = codeListGrid
            End Select
            Select Case e.KeyCode
                Case Keys.Enter
                    ' Index 1 hands Enter to listeners of listMasterkeyPressed and sends no code
                    ' back.
                    If ToolStripComboBox1.SelectedIndex = 1 Then
                        RaiseEvent listMasterkeyPressed()
                    Else
                        Dim masterid As String = String.Empty
                        If dgt.Visible AndAlso dgt.SelectedRows.Count > 0 Then
                            Select Case listType
                                Case "CodeList", "CodeListLedger", "CodeListLocate"
                                    ' Code lists return column 1, the id, and product lists return
                                    ' column 0, the fldproductid alias.
                                    masterid = dgt.Rows(dgt.SelectedRows(0).Index).Cells(1).Value.ToString
                                Case Else
                                    masterid = dgt.Rows(dgt.SelectedRows(0).Index).Cells(0).Value.ToString
                            End Select
                        End If
                        assignIdControl(masterid)
                    End If
                Case Keys.Escape
                    btnExit.PerformClick()
                Case Keys.F2
                    ToolStripButtonToggle.PerformClick()
                Case Keys.F7
                    With tscbLocate
                        If .SelectedIndex < .Items.Count - 1 Then
                            .SelectedIndex = .SelectedIndex + 1
                        Else
                            .SelectedIndex = 0
                        End If
                    End With
                Case Keys.Up
                    ' Up on the first row sends focus back to the search box.
                    If dgt.Visible AndAlso dgt.CurrentRow.Index = 0 Then
                        searchText.Select()
                        searchText.Focus()
                    End If
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        Try
            ' Returns focus to the code-list grid after the return mode changes, even when a
            ' product list is showing.
            codeListGrid.Focus()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub ToolStripButtonToggle_Click(sender As Object, e As EventArgs) Handles ToolStripButtonToggle.Click
        Try
            ' F2's PerformClick: Mono raises Click on a disabled ToolStripItem too (.NET does not).
            If Not ToolStripButtonToggle.Enabled Then Exit Sub
            Dim dbsType As String = String.Empty
            ' Maps the current master table to another lookup key: mst_01_customer to "02",
            ' mst_02_supplier to "03", mst_03_employees to "04", mst_04_accounts to "06",
            ' mst_06_group to "01". Any other table leaves the key empty.
            Select Case dTableName.Split(".")(1).ToLower
                Case "mst_01_customer" : dbsType = "02"
                Case "mst_02_supplier" : dbsType = "03"
                Case "mst_03_employees" : dbsType = "04"
                Case "mst_04_accounts" : dbsType = "06"
                Case "mst_06_group" : dbsType = "01"
            End Select
            ' The caller's condition belonged to the previous table, so it is dropped before
            ' switching.
            whereStr = ""
            dTableName = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", dbsType, "", "TableMaster", "", "")
            ' dTableName holds the bare table name here, so characters 4 to 5 give its two-digit
            ' code for the field-list lookup.
            dFieldList = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", dTableName.Substring(4, 2), dTableName, "", "", "")
            ' The part before the first "_" chooses the database prefix, restoring the
            ' "schema.table" form that other methods split on.
            dTableName = talderexGV.talderexDatabaseName(dTableName.Split("_")(0), False, "") + "." + dTableName
            ' Queries synchronously and binds only to codeListGrid.
            selectRecords(searchText.Text)
            codeListGrid.DataSource = dTable
            ToolStripButtonToggle.Text = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", dbsType, "", "Description", "", "")
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

#End Region

#Region "Background Worker"
    Private Sub bw_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bw.DoWork
        Try
            ' Cancellation support is switched on only inside DoWork, so lblLoading_Click can
            ' cancel only after a first run has started. The flag is checked once, before the
            ' query, so a running query is never interrupted.
            bw.WorkerSupportsCancellation = True
            bw.WorkerReportsProgress = True

            If bw.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            ' Reads searchText from the worker thread and fills dTable; binding waits for
            ' bw_RunWorkerCompleted on the UI thread.
            selectRecords(searchText.Text)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub bw_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw.RunWorkerCompleted
        Try
            Select Case listType
                Case "CodeListProduct", "CodeListProductStore"
                    ' Binds whatever dTable holds, which is the previous table if the run was
                    ' cancelled or selectRecords skipped the query.
                    codeListGridProduct.DataSource = dTable
                Case Else
                    codeListGrid.DataSource = dTable
            End Select
            lblLoading.Visible = False
            searchText.Focus()
            ' Clears the shared "procWaitFlag" entry once loading has finished.
            renriZaVariables.galreniaDictionary("procWaitFlag") = False
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub lblLoading_Click(sender As Object, e As EventArgs) Handles lblLoading.Click
        Try
            ' Clicking the loading label requests cancellation, which only matters before
            ' selectRecords has begun.
            If bw.WorkerSupportsCancellation = True Then
                bw.CancelAsync()
            End If
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub
#End Region

    Private Sub lstMasterCodeList_MouseDown(sender As Object, e As MouseEventArgs)
        Try
            ' Joined in New; starts the drag that MouseMove follows, from the grabbed point.
            isDragging = True
            dragOffset = New Point(e.X, e.Y)
            Cursor = Cursors.SizeAll
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub lstMasterCodeList_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        Try
            ' Moves the form by the pointer's offset from the grabbed point. Grabbed at (10,5) and
            ' now at (25,8) in client coordinates, the form shifts by (15,3).
            If isDragging Then Me.Location = New Point((Me.Location.X + e.X) - dragOffset.X, (Me.Location.Y + e.Y) - dragOffset.Y)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub lstMasterCodeList_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp
        Try
            ' Ends the drag from any release over the form.
            isDragging = False
            Cursor = Cursors.Default
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub tscbLocate_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tscbLocate.SelectedIndexChanged
        Try
            ' The visibility check keeps changes made while the selector is hidden (initial
            ' binding, "None" preselection) from rebuilding the list.
            If tscbLocate.Visible = True Then
                Visible = False
                If dTable IsNot Nothing Then dTable.Clear()

                Dim listTypeStr As String = String.Empty
                Dim destFldList As String = String.Empty
                ' "None" reverts to a plain ledger with the table's standard field list. Any other
                ' key switches to Locate mode, with the chosen contact field placed in front of
                ' that list.
                Select Case tscbLocate.SelectedItem.ToLower
                    Case "None".ToLower
                        listTypeStr = "CodeListLedger"
                        destFldList = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", dTableName.Split(".")(1).Substring(4, 2), dTableName.Split(".")(1), "", "", "")
                    Case Else
                        listTypeStr = "CodeListLocate"
                        Dim masterList As List(Of talderexRAFiles) = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", dTableName.Split(".")(1).Substring(4, 2), dTableName.Split(".")(1), "", "", "")
                        Select Case tscbLocate.SelectedItem.ToLower
                            Case "Telephone".ToLower
                                destFldList = talderexGV.talderexListObject(masterList, "=", "Value", dTableName.Split(".")(1).Substring(4, 2), "", "", "", "fldtel").ToString.Split(",")(0)
                            Case "Mobile".ToLower
                                destFldList = talderexGV.talderexListObject(masterList, "=", "Value", dTableName.Split(".")(1).Substring(4, 2), "", "", "", "fldmobile").ToString.Split(",")(0)
                            Case "Alias".ToLower
                                destFldList = talderexGV.talderexListObject(masterList, "=", "Value", dTableName.Split(".")(1).Substring(4, 2), "", "", "", "fldremark").ToString.Split(",")(0)
                        End Select
                        destFldList = destFldList & "," & talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", dTableName.Split(".")(1).Substring(4, 2), dTableName.Split(".")(1), "", "", "")
                End Select

                With Me
                    ' Configures the form through talderexControlCoordinates for the new list type
                    ' before the properties are reset.
                    talderexGV.talderexControlCoordinates(Me, listTypeStr)
                    .talderexDFieldList = destFldList
                    .listTypeOf = listTypeStr
                    ' Rebuilds the toolbar and columns for the new mode, but nothing here reruns
                    ' selectRecords, so the list stays empty until a search such as Insert reloads
                    ' it.
                    Dim initResult As Boolean = .initializeMCL
                    .ToolStripComboBox1.SelectedIndex = 0

                    ' Re-parents the list to the MDI parent and brings it to the front before
                    ' showing it, so it appears over the other child forms.
                    .Parent = renriZaVariables.mdiParentForm
                    .BringToFront()
                    .Show()
                End With
            End If
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub tscbStore_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tscbStore.SelectedIndexChanged
        Try
            If tscbStore.Visible = True Then
                ' Finds the current store id as "08" plus nine characters, the same way
                ' initializeMCLData does.
                Dim rgx_whercls As Match = Regex.Match(whereStr, "08(.*)")
                If rgx_whercls.Success = True Then
                    Dim lctn As String = rgx_whercls.Groups(1).Value
                    Dim lctn_str As String = "08" + lctn.Substring(0, 9).ToString

                    ' Every occurrence of the old id in whereStr becomes the selected store's id.
                    ' For example, "x = '08123456789'" becomes "x = '08987654321'" when
                    ' "08987654321" is chosen.
                    whereStr = whereStr.Replace(lctn_str, tscbStore.ComboBox.SelectedValue.ToString)
                End If

                ' Queries synchronously with textFlag True, so the list refreshes even when the
                ' search box is empty.
                selectRecords(searchText.Text, True)
                codeListGridProduct.DataSource = dTable
                With searchText
                    .SelectionStart = 0
                    .SelectionLength = .TextLength
                    .Focus()
                End With
            End If
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

End Class
