' Sets up the main MDI window for the version named in galreniaDictionary("versionName") and keeps
' the user's favourite menu edits. The constructor stores the caller's request and user spec,
' builds the favourite context menu, and then either hides navigation or loads the logo, client
' details and menus, depending on the version. Load closes another open form, places optionlist1
' and, for most versions, points lstMasterCodeList1 at the product table and then the ledger
' table. cmMenu_Click and FormClosing both pass editList through talderexListObject: the first
' against the in-memory menulist, the second against the list read from menuFile. externalCall
' matches a transaction number to a menulist entry and opens it through ClickHandler.
Imports MySql.Data.MySqlClient
Imports renriZa.renriZaVariables

Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    Private talderexGV As New renriZaVariables
    Public lstMasterCodeList1 As New lstMasterCodeList
    ''' <summary>
    ''' The constructor replaces the whole array with its first argument. externalCall resets it to
    ''' two empty strings and stores the transaction number in slot 1.
    ''' </summary>
    Public mdiFrmCall As String() = {"", ""}
    Public menulist As New List(Of talderexRAFiles)
    ''' <summary>
    ''' Holds favourite edits made through cmMenuLink. They are passed against menulist on every
    ''' click, and against the stored menu file when the user answers Yes on closing.
    ''' </summary>
    Public editList As New List(Of talderexRAFiles)
    Private tabCation As String = String.Empty
    Private WithEvents bw As New System.ComponentModel.BackgroundWorker
    Private proceedtoRun As Boolean = False
    Private _hotTabIndex As Integer = -1
    Public generalStringVar As String = String.Empty
    Private cmMenuLink As New ContextMenuStrip

    Sub New(ByVal ParamArray parString As Object())
        Try
            ' parString(0) must be a string array and parString(1) the user spec. If either index
            ' fails, the error reaches talderexErrorHandler before InitializeComponent runs, so
            ' the form has no controls.
            mdiFrmCall = parString(0)
            userSpec = parString(1)
            InitializeComponent()
            ' Gives tsbStatus whatever width the other four status items leave. For example, a
            ' 1000-pixel strip with items of 150, 60, 100 and 40 leaves 650.
            tsbStatus.Width = StatusStrip1.Width - (tsbDateTime.Width + tslCancel.Width + tsbPg.Width + pgText.Width)
            ' Both lists stay hidden until Load has positioned and configured them.
            lstMasterCodeList1.Visible = False
            optionlist1.Visible = False
            '//make a favourite
            Dim newitem As New ToolStripMenuItem
            newitem.Text = "Add to favourite"
            ' The handler is attached to the strip, not the item. cmMenu_Click needs the strip's
            ' Tag to hold the talderexRAFiles entry, and its first item's text to begin with "Add" or
            ' "Remove".
            AddHandler cmMenuLink.Click, AddressOf cmMenu_Click
            cmMenuLink.Items.Add(newitem)
            ' Both sides are lowercased, so "PS", "ps" and "Ps" all select the same branch.
            Select Case galreniaDictionary("versionName").ToLower
                ' The PS version gets no menu expansion buttons, favourites, client panel or
                ' search.
                Case "PS".ToLower
                    btnExpandGroupMenu.Visible = False
                    btnExpandMainMenu.Visible = False
                    btnExpandMenuSide.Visible = False
                    pnlFavourite.Visible = False
                    pnlClient.Visible = False
                    pnlSearch.Visible = False
                    txtSearch.Visible = False
                Case "SC".ToLower
                    MenuStrip1.ForeColor = Color.White
                    ' The SC version sets up menus only, with no logo or client details.
                    setMenuList(userSpec.fldValue)
                Case Else
                    ' If the logo file is missing, no logo is shown. The client details and
                    ' menus below are still set up.
                    Dim logoPath As String = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "clientTerminal", "", "", "") & "\03660\cntLogo.PNG"
                    ' Image.FromFile keeps the file locked for as long as the image is in use.
                    If System.IO.File.Exists(logoPath) Then pnlClientLogo.BackgroundImage = Image.FromFile(logoPath)
                    ' Client details load before the menu list is built.
                    setClientDtails()
                    MenuStrip1.ForeColor = Color.White
                    setMenuList(userSpec.fldValue)
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub cmMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The cast holds because the handler is attached to the strip itself, not to its item.
            Dim senderCM As ContextMenuStrip = CType(sender, ContextMenuStrip)
            Dim menu As talderexRAFiles = CType(senderCM.Tag, talderexRAFiles)
            Dim senderText As String = senderCM.Items.Item(0).Text
            ' Only the first word of the first item's text counts. "Add to favourite" gives "add",
            ' so the entry is marked with False. Any other first word changes nothing, but the
            ' favourites panel is still rebuilt.
            Select Case senderText.Split(" ")(0).ToLower
                Case "Add".ToLower
                    markEditMenu(menu, False)
                Case "Remove".ToLower
                    removeEditMenu(menu)
            End Select

            Dim bodyString As String = String.Empty
            ' On every click the whole editList is passed to talderexListObject again, not only
            ' the entry that just changed.
            For Each obj As talderexRAFiles In editList
                bodyString = talderexGV.talderexListObject(menulist, "+", "Description;" & obj.fldDescription, obj.fldGroup, obj.fldId, "", "", obj.fldType)
            Next
            ' Rebuilds the favourites panel so it shows the list after this change.
            setFavouriteMenuPnl("Favourite")
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    '//==
    Private Sub talderexMdiParent_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The default button is No, so pressing Enter leaves the stored menu alone. Either
            ' answer lets the form close, because e.Cancel is never set.
            Select Case MessageBox.Show("Update User Defaults, on Exit?", galreniaDictionary("messageTitle"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                Case Windows.Forms.DialogResult.Yes
                    ' A fresh copy is read from menuFile, rather than using the in-memory
                    ' menulist. The edits are passed against that copy, which is then written back
                    ' as a whole.
                    Dim lst As List(Of talderexRAFiles) = talderexRAFiles.talderexStreamRead(menuFile)
                    Dim bodyString As String = String.Empty
                    For Each obj As talderexRAFiles In editList
                        bodyString = talderexGV.talderexListObject(lst, "+", "Description;" & obj.fldDescription, obj.fldGroup, obj.fldId, "", "", obj.fldType)
                    Next
                    talderexRAFiles.talderexStreamWrite(menuFile, lst)
                Case Else
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Public Sub talderexMdiParent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim form As Form = Nothing

            ' Only the last open form whose name differs from this one is kept.
            For Each otherForm As Form In Application.OpenForms
                If otherForm.Name <> Me.Name Then form = otherForm
            Next
            If Not form Is Nothing Then
                ' The close happens after the loop, so Application.OpenForms is not changed while
                ' it is being enumerated. At most one form is closed.
                form.Close()
            End If
            Dim isLoad As Boolean = False
            With optionlist1
                Select Case galreniaDictionary("versionName").ToLower
                    Case "PS".ToLower, "SC".ToLower
                        ' The list is centred at half the form's width. For example, a form 1200
                        ' wide puts it at x 300 with a width of 600, and its height is the form
                        ' height minus 65.
                        .Location = New Point(Me.Width / 4, 0)
                        .Size = New Size(Me.Width / 2, (Me.Height) - 65)
                        .talderexFileofType = "pathsetup"
                        .talderexGroupString = "talderexPath"
                    Case "AV".ToLower
                        .Location = New Point(Me.Width / 4, 0)
                        .Size = New Size(Me.Width / 2, (Me.Height) - 65)
                        .talderexFileofType = "pathsetup"
                        .talderexGroupString = "talderexPath"
                    Case Else
                        ' All other versions take their position and size from the stored
                        ' "OptionList" coordinates and use custom options.
                        talderexGV.talderexControlCoordinates(optionlist1, "OptionList")
                        .talderexFileofType = "custom"
                        .talderexGroupString = ""
                End Select
                ' initializeMCL runs after the file type and group string are set, so it loads the
                ' right option set.
                isLoad = .initializeMCL
                .Parent = Me
                .BringToFront()
                .Show()
                .tscbRetain.SelectedIndex = 1
                Select Case galreniaDictionary("versionName").ToLower
                    Case "PS".ToLower
                        .tsbdefault.Visible = False
                        .tsbReset.Visible = False
                        .tsbSet.Visible = False
                        .ToolStripSeparator1.Visible = False
                        .ToolStripSeparator2.Visible = False
                        .ToolStripSeparator3.Visible = False
                        .ToolStripSeparator4.Visible = False
                        ' Only PS keeps the option list on screen, with its default, reset and set
                        ' buttons and the separators hidden. Every other version initialises the
                        ' list and then hides it.
                        .Visible = True
                    Case Else
                        .Visible = False
                End Select
            End With
            Dim fieldList, dataTableName, databaseName, whereString As String
            dataTableName = String.Empty
            databaseName = String.Empty
            fieldList = String.Empty
            whereString = "None"
            Dim menuList As List(Of talderexRAFiles)
            ' Visual Basic names ignore case, so this local menuList hides the menulist field
            ' inside Load. The feature list goes only to lstMasterCodeList1.
            menuList = talderexGV.talderexFeatureList("20", userSpec.fldGroup, userSpec.fldValue)
            dataTableName = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "05", "", "TableMaster", "", "")
            ' The database name comes from the lowercased text before the first underscore of the
            ' table name.
            databaseName = talderexGV.talderexDatabaseName(dataTableName.ToLower.Split("_")(0), False, "")
            Select Case galreniaDictionary("versionName").ToLower
                ' AV, CP and SC skip the code list setup entirely.
                Case "AV".ToLower, "CP".ToLower, "SC".ToLower
                Case Else
                    ' Substring(4, 2) takes the two characters after the prefix, so
                    ' "prd_05_product_unit" gives "05". A table name shorter than six characters
                    ' throws here. The next line appends the product unit fields after a ";".
                    fieldList = talderexGV.talderexListObject(mlistDBupdate, "=", "Description", dataTableName.Substring(4, 2), dataTableName, "", "", "")
                    fieldList &= ";" & talderexGV.talderexListObject(mlistDBupdate, "=", "Description", dataTableName.Substring(4, 2), "prd_05_product_unit", "", "", "")
                    With lstMasterCodeList1
                        talderexGV.talderexControlCoordinates(mdiParentForm.lstMasterCodeList1, "CodeListProduct")
                        .talderexIdControlName = Nothing
                        .talderexDataTableNameProduct = databaseName & "." & dataTableName
                        .talderexDFieldListProduct = fieldList
                        .talderexWhereString = ""
                        .searchText.Text = ""
                        .ToolStripButtonToggle.Enabled = True
                        .talderexReturnRecord = False
                        .ipnidType = "PID"
                        .listTypeOf = "CodeListProductStore"
                        ' whereString is "None", which selects the "None" locate option.
                        .tscbLocate.SelectedItem = whereString
                        .ipnfeatureList = menuList
                        isLoad = .initializeMCL
                    End With
                    ' This second pass on the same control uses the ledger table, "01". It sets
                    ' the non-Product table and field properties, leaving the product ones from
                    ' the first pass as they were.
                    dataTableName = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "01", "", "TableMaster", "", "")
                    databaseName = talderexGV.talderexDatabaseName(dataTableName.ToLower.Split("_")(0), False, "")
                    fieldList = talderexGV.talderexListObject(mlistDBupdate, "=", "Description", dataTableName.Substring(4, 2), dataTableName, "", "", "")
                    With lstMasterCodeList1
                        talderexGV.talderexControlCoordinates(mdiParentForm.lstMasterCodeList1, "CodeListLocate")
                        .talderexIdControlName = Nothing
                        .talderexDataTableName = databaseName & "." & dataTableName
                        .talderexDFieldList = fieldList
                        .talderexWhereString = ""
                        .searchText.Text = ""
                        .ToolStripButtonToggle.Enabled = True
                        .talderexReturnRecord = False
                        .ipnidType = "MID"
                        .listTypeOf = "CodeListLedger"
                        .tscbLocate.SelectedItem = whereString
                        .ipnfeatureList = menuList
                        isLoad = .initializeMCL
                    End With
            End Select
            ' One style instance paints all eight panels with a white-to-azure gradient.
            Dim interFaceProperty As New galreniaInterfaceStyle
            interFaceProperty.gradientColor1 = Color.White
            interFaceProperty.gradientColor2 = Color.Azure

            pnlHome.Visible = True
            AddHandler pnlTools.Paint, AddressOf interFaceProperty.control_paint
            AddHandler pnlRelated.Paint, AddressOf interFaceProperty.control_paint
            AddHandler pnlRequire.Paint, AddressOf interFaceProperty.control_paint
            AddHandler pnlMasters.Paint, AddressOf interFaceProperty.control_paint
            AddHandler pnlMasters_List.Paint, AddressOf interFaceProperty.control_paint
            AddHandler pnlTransactions.Paint, AddressOf interFaceProperty.control_paint
            AddHandler pnlSearch.Paint, AddressOf interFaceProperty.control_paint
            AddHandler pnlFavourite.Paint, AddressOf interFaceProperty.control_paint
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Public Sub setClientDtails()
        Try
            Dim dataTableName As String, ipnfUtilities As New talderexDatabaseTools
            ' Follows the same lookup pattern as Load, but here the prefix is not lowercased
            ' before the database lookup.
            dataTableName = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0014", "", "TableDefaults", "", "")
            dataTableName = talderexGV.talderexDatabaseName(dataTableName.Split("_")(0), False, "") & "." & dataTableName
            ' defaultTbl is filled once, and the client detail lookups below filter it in memory.
            defaultTbl = ipnfUtilities.GetListTable("SELECT * FROM " & dataTableName & " ORDER BY NULL", 1, False)
            dataTableName = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0000", "", "TablePartition", "", "")
            dataTableName = talderexGV.talderexDatabaseName(dataTableName.Split("_")(0), False, "") & "." & dataTableName
            ' Stores the highest partition value other than 'CURRENT'.
            galreniaDictionary("lastPartition") = ipnfUtilities.talderexScalarDataValue("MAX(fldvalue)", dataTableName, "fldvalue <> 'CURRENT'", False).ToString
            ' wholesaleFlag is set only when the value is "ENABLE". Otherwise it keeps whatever
            ' value it had before.
            If talderexGV.talderexListObject(dlistClient, "=", "Value", "Inventory", "", "", "", "WholesalePrice") = "ENABLE" Then
                galreniaDictionary("wholesaleFlag") = "True"
            End If
            Dim company As String = String.Empty, address1 As String = String.Empty, address2 As String = String.Empty, address3 As String = String.Empty, tel1 As String = String.Empty, tel2 As String = String.Empty, email As String = String.Empty, nameString As String = String.Empty
            ' Each lookup takes the group 0012 row for the current branch with the given
            ' description. If any row is missing, FirstOrDefault gives Nothing and the exception
            ' reaches talderexErrorHandler before either label is set.
            company = defaultTbl.Select("fldgroup = '0012' AND fldid = '" & galreniaDictionary("branchNo") & "' AND flddescription = 'Company Name'").FirstOrDefault.Item("fldvalue")
            address1 = defaultTbl.Select("fldgroup = '0012' AND fldid = '" & galreniaDictionary("branchNo") & "' AND flddescription = 'Address 1'").FirstOrDefault.Item("fldvalue")
            address2 = defaultTbl.Select("fldgroup = '0012' AND fldid = '" & galreniaDictionary("branchNo") & "' AND flddescription = 'Address 2'").FirstOrDefault.Item("fldvalue")
            address3 = defaultTbl.Select("fldgroup = '0012' AND fldid = '" & galreniaDictionary("branchNo") & "' AND flddescription = 'Address 3'").FirstOrDefault.Item("fldvalue")
            tel1 = defaultTbl.Select("fldgroup = '0012' AND fldid = '" & galreniaDictionary("branchNo") & "' AND flddescription = 'Telephone1'").FirstOrDefault.Item("fldvalue")
            tel2 = defaultTbl.Select("fldgroup = '0012' AND fldid = '" & galreniaDictionary("branchNo") & "' AND flddescription = 'Telephone2'").FirstOrDefault.Item("fldvalue")
            email = defaultTbl.Select("fldgroup = '0012' AND fldid = '" & galreniaDictionary("branchNo") & "' AND flddescription = 'Email'").FirstOrDefault.Item("fldvalue")
            ' userId is not lowercased, so only the exact text "user" hides the labels. Their text
            ' is still set below.
            Select Case galreniaDictionary("userId")
                Case "User".ToLower
                    lblClientCompany.Visible = False
                    lblClientDetails.Visible = False
            End Select
            lblClientCompany.Text = company
            ' Non-empty address lines are joined with ", ". Telephones go on a new "Tel:" line and
            ' email on a new "Email:" line. For example, A1 "X", A2 "", A3 "Z", tel1 "", tel2 "5"
            ' and email "E" give "X, Z", then "Tel: 5", then "Email: E".
            If address1.Length > 0 Then
                nameString = address1
            End If
            If nameString.Length > 0 Then
                If address2.Length > 0 Then
                    nameString &= (", " & address2)
                End If
            Else
                If address2.Length > 0 Then
                    nameString = address2
                End If
            End If
            If nameString.Length > 0 Then
                If address3.Length > 0 Then
                    nameString &= (", " & address3)
                End If
            Else
                If address3.Length > 0 Then
                    nameString = address3
                End If
            End If

            If nameString.Length > 0 Then
                If tel1.Length > 0 Then
                    nameString &= (vbNewLine & "Tel: " & tel1)
                End If
            Else
                If tel1.Length > 0 Then
                    nameString = ("Tel: " & tel1)
                End If
            End If
            If nameString.Length > 0 Then
                If tel2.Length > 0 Then
                    ' tel2 joins tel1's line after ", " when tel1 is present. Otherwise it starts
                    ' its own "Tel:" line.
                    If tel1.Length > 0 Then
                        nameString &= (", " & tel2)
                    Else
                        nameString &= (vbNewLine & "Tel: " & tel2)
                    End If
                End If
            Else
                If tel2.Length > 0 Then
                    nameString = ("Tel: " & tel2)
                End If
            End If
            If nameString.Length > 0 Then
                If email.Length > 0 Then
                    nameString &= (vbNewLine & "Email: " & email)
                End If
            Else
                If email.Length > 0 Then
                    nameString = ("Email: " & email)
                End If
            End If
            lblClientDetails.Text = nameString

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Public Sub externalCall(trnNo As String)
        ' Only transaction numbers whose first two characters appear in this list are handled.
        Dim fieldNumber() As String = _
    {"01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", _
     "A1", "A2", "A3", "A4", "A5", "A6", "A7", "A8", "A9", "B1", "B2", "B3", "B4", "B5", "B6", "B7", "B8", "J1", "J2", "J3", "J4", "J5", "J6", "W1", _
     "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31", "32", "33", "35", "36", "37", "38", "39", "40", "41", "42", "43", "44", "45", "46", "47", "48", "49", "50", _
     "51", "52", "53", "5X", "55", "56", "57", "58", "59", "63", "64", "65", "66", "67", "68", "69", "70", "71", "72", "73", "74", "75", "76", "77", "78", "79", "80", "81", "82", "83", "84", "85", "86", "87", "88", "89", "90", "91", "92", "93", "94", "95", "97", _
     "C3", "C4", "C5", "C6", "C7", "C8", "C9", "J7", "J8", "T1", "T2", "T3", "T4"}
        Try
            ' Numbers shorter than two characters are ignored, because the Substring calls below
            ' would throw on them.
            If trnNo.Length < 2 Then Exit Sub
            If Not fieldNumber.Contains(trnNo.Substring(0, 2)) Then Exit Sub
            ' Cleared on every accepted call, so no earlier request is left in slot 0 or 1.
            mdiFrmCall = {"", ""}
            Select Case trnNo.Substring(0, 2)
                Case "55", "56"
                    ' When there are three or more dash-separated parts, only the first two are
                    ' kept. For example, "55-0001-02" becomes "55-0001", while "55-0001" stays as
                    ' it is.
                    Dim count As Integer = trnNo.Split("-").Count
                    If count > 2 Then
                        mdiFrmCall(1) = trnNo.Split("-")(0) & "-" & "" & trnNo.Split("-")(1)
                    Else
                        mdiFrmCall(1) = trnNo
                    End If
                Case "35"
                    ' After the "75-" prefix is added, trnNo.Substring(0, 2) gives "75", so the
                    ' menu lookup below matches on "75" rather than "35".
                    trnNo = "75-" & trnNo
                    mdiFrmCall(1) = trnNo
                Case Else
                    mdiFrmCall(1) = trnNo
            End Select


            ' Uses the menulist field, since no local hides it here. Only the first entry whose
            ' third comma-separated field equals the prefix is opened. If nothing matches,
            ' mdiFrmCall is set but no form opens.
            For Each lst In menulist
                If lst.fldValue.Split(",").Length > 2 Then
                    If trnNo.Substring(0, 2) = lst.fldValue.Split(",")(2) Then
                        ' A temporary LinkLabel stands in for a clicked menu link, so ClickHandler
                        ' can read its Name and its Tag entry. It is called with Nothing for the
                        ' event arguments.
                        Dim talderexMenuMaster As New LinkLabel
                        With talderexMenuMaster
                            .Text = lst.fldId
                            .Name = "lbl" & lst.fldId
                            .Tag = lst
                        End With
                        ClickHandler(talderexMenuMaster, Nothing)
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
End Class
