' Builds the form's side menu panels from the shared menulist collection: a grid of favourite
' tiles, a list of recent links, related-item panels, group panels and the expandable main menu.
' Each talderexRAFiles item carries a comma-separated fldValue and a '#'-separated fldDescription,
' and those fields decide which panels show the item. A panel is rebuilt by disposing its
' children, adding a header button styled by setButtonStyle, and then adding labels or LinkLabels
' wired to the shared click, mouse-down and context-menu handlers. setLabelStyle places each link
' from the panel's current control count, so each link must be styled just before it is added.
' Exceptions go to renriZaVariables.talderexErrorHandler instead of propagating.
Partial Public Class talderexMdiParent
    Inherits Form

#Region "setMenuPannel"
    ''' <summary>
    ''' listName picks which panel to rebuild: "Recent" leaves the favourites panel alone,
    ''' "Favourite" leaves the recent panel alone, and any other value, including the empty default,
    ''' rebuilds both.
    ''' </summary>
    Private Sub setFavouriteMenuPnl(Optional ByVal listName As String = "")
        Try

            ' Only items whose fldValue contains at least one comma take part. The descending sort
            ' on fldDescription fixes the order of tiles and links.
            Dim favouritelist = From lst As talderexRAFiles In menulist Where lst.fldValue.Split(",").Count > 1 Order By lst.fldDescription Descending
            ' rc counts favourite tiles, rs is the current column index and ry is the current row
            ' offset in pixels.
            Dim rc As Integer = 0, rs As Integer = 0, ry As Integer = 5
            Select Case listName
                Case "Recent"
                Case Else
                    ' Disposing first releases the old labels and their handlers. Clear on its own
                    ' would only detach them.
                    disposeChildControls(pnlFavourite)
                    pnlFavourite.Controls.Clear()
                    Dim favButton As New Button
                    With favButton
                        .Text = "Favourite Files"
                        ' The header is named "btn" plus the panel name without its first three
                        ' characters, so "pnlFavourite" gives "btnFavourite". setButtonStyle
                        ' reverses this to recognise the panel and skip the expand image.
                        .Name = "btn" + pnlFavourite.Name.Substring(3)
                    End With
                    setButtonStyle(curButton:=favButton, btnExpand:=False)
                    pnlFavourite.Controls.Add(favButton)
            End Select

            Dim recentCount As Integer = 0, ro As Integer = 0, recentY As Integer = 5
            Select Case listName
                Case "Favourite"
                Case Else
                    disposeChildControls(pnlRecent)
                    pnlRecent.Controls.Clear()
                    Dim recentButton As New Button
                    With recentButton
                        .Text = "Recent Files"
                        .Name = "btn" + pnlRecent.Name.Substring(3)
                    End With
                    setButtonStyle(curButton:=recentButton, btnExpand:=False)
                    pnlRecent.Controls.Add(recentButton)
            End Select

            For Each menuItem As talderexRAFiles In favouritelist
                Select Case listName
                    Case "Recent"
                    Case Else
                        ' An item is a favourite when the part of its description before the first
                        ' '#' contains a colon. For example, "a:b#x" qualifies and "ab#x" does
                        ' not.
                        If menuItem.fldDescription.Split("#")(0).Split(":").Length > 1 Then
                            ' for favourite menu
                            If rc < 28 Then
                                ' At most 28 tiles are shown, four rows of seven. Height is reset
                                ' for each tile to ry+90, which covers the header and the current
                                ' row. For example, the 28th tile sits at ry=185, giving a height
                                ' of 275.
                                pnlFavourite.Height = ry + 90
                                Dim favLabel As New Label
                                With favLabel
                                    .Text = menuItem.fldId
                                    .Name = "lbl" + menuItem.fldId
                                    .Tag = menuItem
                                    .AutoSize = False
                                    .TextAlign = ContentAlignment.MiddleCenter
                                    .BorderStyle = BorderStyle.FixedSingle
                                    .BackColor = Color.Transparent
                                    .Size = New Size(100, 50)
                                    ' Tiles are 100 wide on a 110-pixel pitch, so column 3 starts
                                    ' at x=340. Each row sits 35 below ry to clear the 35-high
                                    ' header button.
                                    .Location = New Point(rs * 110 + 10, ry + 35)
                                    .ContextMenuStrip = cmMenuLink
                                    AddHandler .Click, AddressOf menuItem_Click
                                    AddHandler .MouseDown, AddressOf menuItem_MouseDown
                                End With
                                pnlFavourite.Controls.Add(favLabel)
                                rc += 1
                                rs += 1
                                ' After column 6, the seventh tile, the row wraps. ry grows by 60,
                                ' which is the 50-pixel tile plus a 10-pixel gap.
                                If rs > 6 Then
                                    rs = 0
                                    ry += 60
                                End If
                            End If
                        End If
                End Select

                Select Case listName
                    Case "Favourite"
                    Case Else
                        ' Recent takes any item whose description before the first '#' is longer
                        ' than one character. The same item can therefore appear in both panels.
                        If menuItem.fldDescription.Split("#")(0).Length > 1 Then
                            ' for Recent menu
                            If recentCount < 20 Then
                                ' At most 20 recent links are shown, four per row on a 210-pixel
                                ' pitch. The 20th link is on row five at recentY=105, so the
                                ' height ends at 150.
                                pnlRecent.Height = recentY + 45
                                Dim recentLabel As New Label
                                With recentLabel
                                    .Text = menuItem.fldId
                                    .Name = "lbl" + menuItem.fldId
                                    .Tag = menuItem
                                    .AutoSize = False
                                    .TextAlign = ContentAlignment.MiddleLeft
                                    .BorderStyle = BorderStyle.None
                                    .BackColor = Color.Transparent
                                    .ForeColor = Color.Blue
                                    .Size = New Size(200, 15)
                                    .Location = New Point(ro * 210 + 10, recentY + 30)
                                    .ContextMenuStrip = cmMenuLink
                                    AddHandler .Click, AddressOf menuItem_Click
                                    AddHandler .MouseDown, AddressOf menuItem_MouseDown
                                End With
                                pnlRecent.Controls.Add(recentLabel)
                                recentCount += 1
                                ro += 1
                                ' The row wraps after the fourth column, and rows are 25 pixels
                                ' apart for the 15-high labels.
                                If ro > 3 Then
                                    ro = 0
                                    recentY += 25
                                End If
                            End If
                        End If
                End Select

            Next

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Fills pnlRL and pnlMAR with items related to menuItem, and does nothing when pnlRL already
    ''' has controls. Description segment 1 after the first '#' lists the types for pnlRL, and
    ''' segment 2 lists those for pnlMAR. Each type is compared with the third comma field of every
    ''' menulist item's fldValue. For example, "x#A,B#C" sends items typed A or B to pnlRL and items
    ''' typed C to pnlMAR.
    ''' </summary>
    Public Sub setActiveMenuPnl(ByRef menuItem As talderexRAFiles, ByVal pnlRL As Panel, ByVal pnlMAR As Panel)
        Try
            Dim tmpFType() As String
            If pnlRL.Controls.Count = 0 Then
                '-- Set Recent
                If menuItem.fldDescription.Split("#").Count > 1 Then
                    tmpFType = menuItem.fldDescription.Split("#")(1).Split(",")
                    If tmpFType.Count > 0 Then
                        For Each lst As talderexRAFiles In menulist
                            If lst.fldValue.Split(",").Count > 2 Then
                                For Each itm As String In tmpFType
                                    ' An item is added once for each matching entry, so a type
                                    ' repeated in the description adds its items more than once.
                                    If itm = lst.fldValue.Split(",")(2) Then setRRMenuPnl(menuItem:=lst, dispPanel:=pnlRL)

                                Next
                            End If
                        Next

                    End If

                End If

                '-- MAR
                If pnlMAR.Controls.Count = 0 Then
                    ' pnlMAR is only filled inside the pnlRL-empty branch, so a populated pnlRL
                    ' also leaves pnlMAR untouched.
                    If menuItem.fldDescription.Split("#").Length > 2 Then
                        tmpFType = menuItem.fldDescription.Split("#")(2).Split(",")
                        If tmpFType.Count > 0 Then
                            For Each lst As talderexRAFiles In menulist
                                If lst.fldValue.Split(",").Count > 2 Then
                                    For Each itm As String In tmpFType
                                        If itm = lst.fldValue.Split(",")(2) Then setRRMenuPnl(menuItem:=lst, dispPanel:=pnlMAR)

                                    Next
                                End If
                            Next

                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adds one LinkLabel for menuItem to dispPanel when the item is enabled. Items in the Support
    ''' or Develop group are always enabled, compared case-insensitively. Other items are enabled
    ''' only when the second comma field of fldValue is "Enable".
    ''' </summary>
    Private Sub setRRMenuPnl(ByRef menuItem As talderexRAFiles, ByRef dispPanel As Panel)
        Try
            Dim isAddMenuLink As Boolean = False
            Select Case menuItem.fldGroup.ToLower
                Case "Support".ToLower, "Develop".ToLower
                    isAddMenuLink = True
                Case Else
                    If menuItem.fldValue.Split(",").Length > 1 AndAlso menuItem.fldValue.Split(",")(1).ToLower = "Enable".ToLower Then
                        isAddMenuLink = True
                    End If
            End Select

            If isAddMenuLink = True Then
                ' A header is only added to an empty panel, and only for pnlSearch or
                ' pnlFavourite. Other panels receive bare links. The search header shows the text
                ' of txtSearch at the moment of the call.
                If dispPanel.Controls.Count = 0 Then
                    Select Case dispPanel.Name
                        Case "pnlSearch", "pnlFavourite"
                            Dim headButton As New Button
                            With headButton
                                Select Case dispPanel.Name
                                    Case "pnlSearch"
                                        .Text = "Matching '" + txtSearch.Text + "'"
                                    Case "pnlFavourite"
                                        .Text = "Favourite Files"
                                End Select
                                .Name = "btn" + dispPanel.Name.Substring(3)
                            End With
                            setButtonStyle(curButton:=headButton, btnExpand:=False)
                            dispPanel.Controls.Add(headButton)
                    End Select
                End If

                Dim menuLink As New LinkLabel
                With menuLink
                    .Text = menuItem.fldId
                    .Name = "lbl" + menuItem.fldId
                    .Tag = menuItem
                End With
                setLabelStyle(curlabel:=menuLink, curPanel:=dispPanel)
                dispPanel.Controls.Add(menuLink)
                ' Height grows by 20 per control plus 20. For example, a header and three links
                ' make four controls and a height of 100.
                dispPanel.Height = dispPanel.Controls.Count * 20 + 20
            End If
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' The fourth comma field of fldValue names a group, and "pnl" plus that name is searched for
    ''' through the whole control tree. Items with fewer than four fields, an empty group name or no
    ''' such panel are skipped without notice.
    ''' </summary>
    Private Sub setGroupMenuPnl(ByRef menuItem As talderexRAFiles)
        Try
            Dim defPnlGroup As String
            If menuItem.fldValue.Split(",").Count > 3 Then
                defPnlGroup = menuItem.fldValue.Split(",")(3)

                If defPnlGroup.Length > 0 Then
                    If Me.Controls.Find("pnl" + defPnlGroup, True).Count > 0 Then
                        Dim defGroupPnl As Panel = CType(Me.Controls.Find("pnl" + defPnlGroup, True)(0), Panel)
                        If defGroupPnl.Controls.Count = 0 Then
                            Dim groupButton As New Button
                            With groupButton
                                ' Underscores in the group name become spaces for display, so
                                ' "My_Group" is shown as "My Group".
                                .Text = defPnlGroup.Replace("_", " ")
                                .Name = "btn" + defPnlGroup
                            End With
                            setButtonStyle(curButton:=groupButton, btnExpand:=False)
                            defGroupPnl.Controls.Add(groupButton)

                        End If
                        Dim groupLink As New LinkLabel
                        With groupLink
                            .Text = menuItem.fldId
                            .Name = "lbl" + menuItem.fldId
                            .Tag = menuItem
                        End With
                        setLabelStyle(curlabel:=groupLink, curPanel:=defGroupPnl)
                        defGroupPnl.Controls.Add(groupLink)
                        ' The final height is 35, the header button's height, so the panel is left
                        ' showing only its header.
                        defGroupPnl.Height = defGroupPnl.Controls.Count * 20 + 25
                        defGroupPnl.Height = 35
                    End If

                End If

            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Caches the expand icon so that the file is read only on the first styled button that needs
    ''' it.
    ''' </summary>
    Private expandImage As Image
    Private Sub disposeChildControls(ByVal parentCtl As Control)
        ' The loop runs backwards because disposing a child removes it from the parent's Controls,
        ' which shifts the indices of the children after it.
        For i As Integer = parentCtl.Controls.Count - 1 To 0 Step -1
            parentCtl.Controls(i).Dispose()
        Next
    End Sub
    ''' <summary>
    ''' The panel name is derived by swapping the "btn" prefix for "pnl". No expand image is set
    ''' when versionName is "SC" or for the Favourite and Recent headers. btnExpand chooses between
    ''' the expand and menu-head click handlers.
    ''' </summary>
    Private Sub setButtonStyle(ByRef curButton As Button, ByVal btnExpand As Boolean)
        Try
            With curButton
                .Height = 35
                .FlatStyle = FlatStyle.Flat
                Dim panelname As String = "pnl" + curButton.Name.Substring(3)

                Select Case renriZaVariables.galreniaDictionary("versionName").ToLower
                    Case "SC".ToLower

                    Case Else
                        Select Case panelname.ToLower
                            Case "pnlFavourite".ToLower, "pnlRecent".ToLower

                            Case Else
                                If expandImage Is Nothing Then
                                    ' The image is copied into a new Bitmap because an image read
                                    ' by Image.FromStream needs its stream for its whole life. The
                                    ' copy lets the file be closed at once.
                                    Using fs As New System.IO.FileStream(talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath") & "\expand.gif", System.IO.FileMode.Open, System.IO.FileAccess.Read)
                                        Using loadedImage As Image = Image.FromStream(fs)
                                            expandImage = New Bitmap(loadedImage)
                                        End Using
                                    End Using
                                End If
                                .Image = expandImage
                                .ImageAlign = ContentAlignment.MiddleLeft
                        End Select

                End Select

                .Dock = DockStyle.Top
                ' A new Font is created for every button styled.
                .Font = New Font("Segoe UI Semibold", 10, FontStyle.Regular)
                .ForeColor = Color.White
                .BackColor = Color.SteelBlue

                If btnExpand Then
                    AddHandler .Click, AddressOf expandButtonClick_Click
                Else
                    AddHandler .Click, AddressOf menuHeadClick_Click
                End If
            End With
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' The y position is the panel's control count times 20, plus 25, taken before the label is
    ''' added. With only a header present, the count is 1, so the link lands at y=45. Callers must
    ''' therefore style a link right before adding it.
    ''' </summary>
    Public Sub setLabelStyle(ByRef curlabel As LinkLabel, ByRef curPanel As Panel)
        Try
            With curlabel
                .AutoSize = True
                .LinkBehavior = LinkBehavior.NeverUnderline
                .Location = New Point(0, curPanel.Controls.Count * 20 + 25)
                .BackColor = Color.Transparent
                .LinkColor = Color.Black
                .ActiveLinkColor = Color.Red
                .VisitedLinkColor = Color.Purple


                .ContextMenuStrip = cmMenuLink
                ' Both Click and LinkClicked are wired, so one click on the link text can reach
                ' both handlers.
                AddHandler .Click, AddressOf menuItem_Click
                AddHandler .LinkClicked, AddressOf menuItem_Clicked
                AddHandler .MouseDown, AddressOf menuItem_MouseDown
            End With
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds pnlExpandMainMenu. For each enabled menulist item it adds a top-docked panel
    ''' holding a header button and that item's enabled sub-links, as returned by talderexListObject
    ''' for the item's fldId. The three fixed expand buttons are also given the expand click
    ''' handler.
    ''' </summary>
    Private Sub setMainMenuPnl()
        Dim gdiStyle As galreniaInterfaceStyle
        Dim isAddMenuLink As Boolean
        Dim isAddSubLink As Boolean

        Try
            gdiStyle = New galreniaInterfaceStyle
            gdiStyle.gradientColor1 = Color.White
            gdiStyle.gradientColor2 = Color.Azure

            '-- Set MainMenu
            'https://www.codeproject.com/Tips/571617/Create-Pretty-Gradient-Panels

            setButtonStyle(curButton:=btnExpandGroupMenu, btnExpand:=True)
            setButtonStyle(curButton:=btnExpandMainMenu, btnExpand:=True)
            setButtonStyle(curButton:=btnExpandMenuSide, btnExpand:=True)
            disposeChildControls(pnlExpandMainMenu)
            pnlExpandMainMenu.Controls.Clear()
            ' Items are taken in descending order of fldValue.
            Dim mainmenulist = From lst In menulist Order By lst.fldValue Descending
            For Each menuItem As talderexRAFiles In mainmenulist

                ' Get Menu link
                Dim tmpmenulist As List(Of talderexRAFiles)

                isAddMenuLink = False
                Select Case menuItem.fldGroup.ToLower
                    Case "Support".ToLower, "Develop".ToLower
                        isAddMenuLink = True
                    Case Else
                        If menuItem.fldValue.Split(",").Length > 1 AndAlso menuItem.fldValue.Split(",")(1).ToLower = "Enable".ToLower Then
                            isAddMenuLink = True
                        End If
                End Select
                If isAddMenuLink = True Then
                    Dim dispPanel As New Panel
                    With dispPanel
                        .BorderStyle = BorderStyle.None
                        .Name = "pnl" + menuItem.fldId
                        .Dock = DockStyle.Top
                        ' A single galreniaInterfaceStyle instance paints the white-to-azure
                        ' gradient for every panel created here.
                        AddHandler .Paint, AddressOf gdiStyle.control_paint
                    End With
                    pnlExpandMainMenu.Controls.Add(dispPanel)
                    Dim menuButton As New Button
                    With menuButton
                        .Text = menuItem.fldId
                        .Name = "btn" + menuItem.fldId
                    End With
                    setButtonStyle(curButton:=menuButton, btnExpand:=False)
                    dispPanel.Controls.Add(menuButton)

                    tmpmenulist = talderexGV.talderexListObject(menulist, "=", "List", "", "", "", "", menuItem.fldId)
                    ' Sub-items with no group are dropped here because the ToLower call below
                    ' needs a value.
                    Dim filmenu = From lst As talderexRAFiles In tmpmenulist Where lst.fldGroup IsNot Nothing

                    For Each menulink As talderexRAFiles In filmenu
                        isAddSubLink = False
                        ' Sub-links use the same enabled rule as their parent: the Support or
                        ' Develop group, or "Enable" as the second field of fldValue.
                        Select Case menulink.fldGroup.ToLower
                            Case "Support".ToLower, "Develop".ToLower
                                isAddSubLink = True
                            Case Else
                                If menulink.fldValue.Split(",").Length > 1 AndAlso menulink.fldValue.Split(",")(1).ToLower = "Enable".ToLower Then
                                    isAddSubLink = True
                                End If

                        End Select
                        If isAddSubLink = True Then
                            Dim subLink As New LinkLabel
                            With subLink
                                .Text = menulink.fldId
                                .Name = "lbl" + menulink.fldValue
                                .Tag = menulink
                            End With
                            ' Styling before Add keeps each link 20 pixels below the previous
                            ' control.
                            setLabelStyle(curlabel:=subLink, curPanel:=dispPanel)
                            dispPanel.Controls.Add(subLink)

                        End If
                    Next

                    With dispPanel
                        .Dock = DockStyle.Top
                        ' The final height is 35, so each menu panel starts collapsed to its
                        ' header button.
                        .Height = dispPanel.Controls.Count * 20 + 25 ' adjust .height based on control count
                        .Height = 35
                    End With


                End If


            Next
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
#End Region
End Class
