' Loads Crystal Reports files and either shows them in a viewer on a given form or prints them
' straight away. It also handles the side menu: expanding and collapsing menu panels, searching
' menus, and marking menu entries as favourite or recent. Company changes and tab close requests
' are handled here too. The crViewer and myReport fields hold only the latest report, so each
' display call releases the previous pair before building new ones. Favourite and recent marks are
' written into editList descriptions, and markEditMenu and removeEditMenu share one
' "title:tag#tree" layout.
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms

Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works as a method with side effects. It loads ReportFile, binds reportDataSource and picks a
    ''' printer, then shows the report or prints it. printerName is only the default: a matching
    ''' entry in the repPrinter file overrides it. Returns True on success. Returns False after
    ''' passing any exception to talderexErrorHandler.
    ''' </summary>
    Public ReadOnly Property talderexReportDisplay(ReportFile As String, reportDataSource As DataSet, pForm As Form, Optional ByVal printerName As String = Nothing, Optional crViewFlag As Boolean = True) As Boolean
        Get
            Try
                'If the dispose Object exists, then dispose it
                If Not (crViewer Is Nothing) Then
                    ' The viewer and report live in shared fields, so the old pair must be
                    ' released before it is replaced here.
                    crViewer.Dispose()
                End If
                If Not (myReport Is Nothing) Then
                    ' Close comes before Dispose so the report file loaded for the previous call
                    ' is released.
                    myReport.Close()
                    myReport.Dispose()
                End If
                'Then create it again
                crViewer = New CrystalReportViewer()
                myReport = New CrystalDecisions.CrystalReports.Engine.ReportDocument()
                ' SetDataSource below needs a loaded report, so Load must come first.
                myReport.Load(ReportFile)

                myReport.SetDataSource(reportDataSource)

                ' Path of the per-report printer assignment file; the whole file step is skipped
                ' when it does not exist.
                Dim fileName As String = talderexGV.talderexFileName("repPrinter", 1, 2, "", "")
                Dim printerLines As Array = {}
                Dim printer As String = Nothing
                Dim printing As String = printerName
                If My.Computer.FileSystem.FileExists(fileName) Then
                    'Read the printer assignment to forms
                    printerLines = File.ReadAllText(fileName).Split("|")
                    For iLine = 0 To printerLines.Length - 1
                        If (printerLines(iLine).ToString.Split(";")(0).Trim.ToLower = "PrinterName".ToLower) Then
                            printer = printerLines(iLine)
                            For Each printerDetail As String In printer.ToString.Split(";")
                                Dim reportName As String = Path.GetFileNameWithoutExtension(ReportFile).ToLower
                                If reportName = printerDetail.Split(":")(0).Trim.ToLower Then
                                    ' Only the report-name side of the pair is trimmed; the
                                    ' printer text is taken exactly as written.
                                    printing = printerDetail.Split(":")(1)
                                    Exit For
                                End If
                            Next
                            ' Only the first PrinterName record is used; any later one is ignored.
                            Exit For
                        End If
                    Next
                End If
                'Assign the printer name of the reports
                If Not printing Is Nothing Then
                    ' Each installed printer name is split on "_" and every segment is compared,
                    ' ignoring case, with the wanted name. So "Office_HP01" matches "hp01". The
                    ' Exit For below only leaves the segment loop, so if several printers match,
                    ' the last one wins.
                    For Each printingS As Object In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                        ' Split always returns at least one element, so a name with no "_" is
                        ' compared whole.
                        If printingS.ToString.Split("_").Length > 0 Then
                            For Each printingSplit As String In printingS.ToString.Split("_")
                                If printingSplit.ToLower = printing.ToLower Then
                                    ' The full installed name is assigned, not the segment that
                                    ' matched.
                                    myReport.PrintOptions.PrinterName = printingS
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If

                ' crViewFlag chooses between on-screen viewing and immediate printing.
                If crViewFlag Then
                    'Close Button for CrystalReport View
                    For Each crViewButton As Control In crViewer.Controls
                        ' Adds a Close button to the viewer toolbar. Its handler, Close_Click,
                        ' disposes viewers on the active MDI child.
                        If TypeOf crViewButton Is ToolStrip Then
                            Dim closeButton As New ToolStripButton
                            closeButton.Text = "Close"
                            CType(crViewButton, ToolStrip).Items.Add(closeButton)
                            AddHandler closeButton.Click, AddressOf Close_Click
                        End If
                    Next
                    'call CrystalReports
                    crViewer.ReportSource = myReport
                    crViewer.DisplayStatusBar = False
                    crViewer.ShowLogo = False
                    crViewer.ShowExportButton = True
                    crViewer.ShowParameterPanelButton = False
                    crViewer.ShowGroupTreeButton = False
                    crViewer.ShowRefreshButton = False
                    crViewer.ShowZoomButton = True
                    crViewer.EnableDrillDown = False
                    crViewer.ShowCloseButton = False
                    crViewer.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
                    crViewer.ShowCopyButton = False
                    ' The size is copied once from pForm when the viewer is shown.
                    crViewer.Size = pForm.Size
                    ' Setting Parent puts the viewer into pForm.Controls, which is where
                    ' Close_Click looks for it when pForm is the active MDI child.
                    crViewer.Parent = pForm
                    crViewer.Show()
                    crViewer.BringToFront()
                Else
                    'Print Immediate without showing the Report Screen
                    myReport.PrintToPrinter(1, False, 0, 0)
                    ' In print mode the report is released at once, as no viewer keeps using it.
                    myReport.Close()
                    myReport.Dispose()
                End If
                Return True

            Catch ex As Exception
                ' Error Handler routine initialization. 
                Call renriZaVariables.talderexErrorHandler(ex)
                ' Callers get False instead of the exception.
                Return False
            Finally
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Has no parameters; VB relaxed delegate conversion lets it be used as the toolbar Click
    ''' handler.
    ''' </summary>
    Private Sub Close_Click()
        Try
            ' If no MDI child is active, ActiveMdiChild is Nothing and the exception goes to the
            ' error handler.
            For Each ctlRpt As Object In ActiveMdiChild.Controls
                If TypeOf ctlRpt Is CrystalReportViewer Then
                    ctlRpt.Dispose()
                End If
            Next
        Catch ex As Exception
            ' Error Handler routine initialization. 
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Only code "0010" in mdiFrmCall(0) switches the working database. Codes "0011" and "0012"
    ''' only refresh the title bar.
    ''' </summary>
    Private Sub optionlist1_VariableChanged(varValue As Boolean) Handles optionlist1.VariableChanged
        Try
            'Change of Company change the value of Curren/Financial Year
            Select Case mdiFrmCall(0)
                Case "0010", "0011", "0012"
                    With talderexGV
                        'Change of Company change the value of Curren/Financial year
                        Select Case mdiFrmCall(0)
                            Case "0010"
                                'Assign finanacial Year Database
                                renriZaVariables.galreniaDictionary("financialYear") = talderexGV.talderexListObject(renriZaVariables.mlistCustom, "=", "Value", "0011", renriZaVariables.galreniaDictionary("companyId"), "", "", "")
                                ' "Current Year" maps to the fixed database name. Any other value
                                ' becomes the first three letters in lower case, "_", then its
                                ' second word. For example, "Prev Y1" gives "pre_Y1".
                                If renriZaVariables.galreniaDictionary("financialYear").ToLower = "Current Year".ToLower Then
                                    renriZaVariables.galreniaDictionary("databaseYear") = "talderex_curr"
                                Else
                                    renriZaVariables.galreniaDictionary("databaseYear") = renriZaVariables.galreniaDictionary("financialYear").Substring(0, 3).ToLower & "_" & renriZaVariables.galreniaDictionary("financialYear").Split(" ")(1).Trim
                                End If
                                ' Order matters: client details are reloaded, then every child
                                ' form is closed, then the menus are rebuilt for the user.
                                Call setClientDtails()
                                CloseAllToolStripMenuItem.PerformClick()
                                setMenuList(userSpec.fldValue)
                        End Select
                        ' The title shows terminal, company, financial year, user group and
                        ' today's date, separated by "║" with five spaces on each side.
                        Me.Text = "InfoPlus" & Space(5) & "║" & Space(5) & "Terminal: " & renriZaVariables.galreniaDictionary("counterNo") & Space(5) & "║" & Space(5) & renriZaVariables.galreniaDictionary("companyName") & Space(5) & "║" & Space(5) & renriZaVariables.galreniaDictionary("financialYear") & Space(5) & "║" & Space(5) & userSpec.fldGroup & Space(5) & "║" & Space(5) & Now.Date
                    End With
                Case Else
            End Select
        Catch ex As Exception
            ' Error Handler routine initialization. 
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' The close is cancelled for the "Home Page" tab and when the sending button is not
    ''' DeepSkyBlue. It is also cancelled when the tab's form (kept in Tag) has
    ''' AccessibleDefaultActionDescription set to "false" in any case. Otherwise the form is closed.
    ''' </summary>
    Private Sub TabForms_CloseButtonClick(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TabForms.CloseButtonClick
        Try
            Dim childFrm As Form
            If TabForms.SelectedTab.Text.Trim <> "Home Page" Then
                If CType(sender, Button).BackColor = Color.DeepSkyBlue Then
                    childFrm = CType(TabForms.SelectedTab.Tag, Form)
                    If Not childFrm.AccessibleDefaultActionDescription.ToLower = "False".ToLower Then
                        childFrm.Close()
                    Else
                        e.Cancel = True
                    End If
                Else
                    e.Cancel = True
                End If
            Else
                e.Cancel = True
            End If
        Catch ex As Exception
            ' Error Handler routine initialization. 
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Toggles every sub-menu panel in a group between collapsed and expanded, and swaps the icons
    ''' to match.
    ''' </summary>
    Private Sub expandButtonClick_Click(sender As Object, e As System.EventArgs)
        Try
            Dim sourceButton As Button = CType(sender, Button)
            Dim parentFrom As Form = sourceButton.FindForm
            ' The panel name is the button name with its first three characters replaced by "pnl",
            ' so "btnSales" finds "pnlSales". If nothing is found, (0) throws and the error
            ' handler takes over.
            Dim groupPAnel As Panel = CType(parentFrom.Controls.Find("pnl" + CType(sender, Button).Name.Substring(3), True)(0), Panel)
            ' The button text holds the state; any text other than "Expand All" leads to
            ' collapsing.
            Select Case sourceButton.Text
                Case "Expand All"
                    sourceButton.Text = "Collapse All"
                    sourceButton.Image = Image.FromFile(talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\collapse.gif")
                    'All the (sub) menus
                    For Each subMenu As Control In groupPAnel.Controls
                        If TypeOf subMenu Is Panel Then
                            Dim subMenuPnl As Panel = CType(subMenu, Panel)
                            Select Case subMenuPnl.Name.ToLower
                                Case "pnlFavourite".ToLower, "pnlRecent".ToLower
                                    'Do Nothing for pnlFavourite and pnlRecentUse
                                Case Else
                                    ' Expanded height allows 20 pixels per child plus 20. For
                                    ' example, 5 children give 120.
                                    subMenuPnl.Height = subMenu.Controls.Count * 20 + 20
                            End Select
                        Else
                            ' Non-panel children are treated as Buttons; any other control type
                            ' fails the cast and goes to the error handler.
                            CType(subMenu, Button).Image = Image.FromFile(talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\collapse.gif")
                        End If
                    Next
                Case Else
                    sourceButton.Text = "Expand All"
                    sourceButton.Image = Image.FromFile(talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\expand.gif")
                    'All the (sub) menus
                    For Each subMenu As Control In groupPAnel.Controls
                        If TypeOf subMenu Is Panel Then
                            Dim subMenuPnl As Panel = CType(subMenu, Panel)
                            Select Case subMenuPnl.Name.ToLower
                                Case "pnlFavourite".ToLower, "pnlRecent".ToLower
                                    'Do Nothing for pnlFavourite and pnlRecentUse
                                Case Else
                                    ' 35 is the collapsed height; menuHeadClick_Click also uses it
                                    ' to tell whether a panel is collapsed.
                                    subMenuPnl.Height = 35
                            End Select
                        Else
                            CType(subMenu, Button).Image = Image.FromFile(talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\expand.gif")
                        End If
                    Next
            End Select

        Catch ex As Exception
            ' Error Handler routine initialization. 
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    'This is a single Menu Heading e.g Project Management
    Private Sub menuHeadClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' When versionName is "SC" in any case, headings do not toggle at all.
            If (renriZaVariables.galreniaDictionary("versionName").ToLower = "SC".ToLower) Then
                'Suppress single Click Option for the Small Company Version
                Exit Sub
            End If
            ' Unlike expandButtonClick_Click, this searches this form's own controls rather than
            ' the sender's form.
            Dim groupPAnel As Panel = CType(Me.Controls.Find("pnl" + CType(sender, Button).Name.Substring(3), True)(0), Panel)
            Select Case groupPAnel.Name.ToLower
                Case "pnlFavourite".ToLower, "pnlRecent".ToLower
                    'Do Nothing for pnlFavourite and pnlRecentUse
                Case Else
                    ' Only an exact height of 35 counts as collapsed; any other height makes this
                    ' click collapse the panel.
                    If groupPAnel.Height = 35 Then
                        groupPAnel.Height = groupPAnel.Controls.Count * 20 + 20
                        CType(sender, Button).Image = Image.FromFile(talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\collapse.gif")
                    Else
                        groupPAnel.Height = 35
                        CType(sender, Button).Image = Image.FromFile(talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\expand.gif")
                    End If
            End Select
        Catch ex As Exception
            ' Error Handler routine initialization. 
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    'This is a single Menu Heading 
    Private Sub menuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' All menu entry clicks go through ClickHandler; this wrapper only adds error
            ' handling.
            ClickHandler(sender, e)
        Catch ex As Exception
            ' Error Handler routine initialization. 
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    'Record the Favourite menu by the m.MouseDown => menuItem_MouseDown
    Private Sub menuItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A right-click prepares the first item text and the Tag of cmMenuLink for the entry under
        ' the mouse. The Tag carries the entry's own Tag so the context menu action knows which
        ' menu to add or remove.
        Try
            Select Case e.Button
                Case MouseButtons.Right
                    ' LinkLabel inherits from Label, so it must be tested first or link entries
                    ' would take the Label branch.
                    If TypeOf sender Is LinkLabel Then
                        Dim m As LinkLabel = CType(sender, LinkLabel)
                        cmMenuLink.Items(0).Text = "Add " & m.Text & " to favourite"
                        cmMenuLink.Tag = m.Tag
                    ElseIf TypeOf sender Is Label Then
                        Dim m As Label = CType(sender, Label)
                        ' Labels inside the favourites panel offer removal; labels anywhere else
                        ' offer adding.
                        If m.Parent.Name.ToLower = "pnlFavourite".ToLower Then
                            cmMenuLink.Items(0).Text = "Remove " & m.Text
                        Else
                            cmMenuLink.Items(0).Text = "Add " & m.Text & " to favourite"
                        End If
                        cmMenuLink.Tag = m.Tag
                    End If
                Case Else
            End Select
        Catch ex As Exception
            ' Error Handler routine initialization. 
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub menuItem_Clicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
            ' Marks the link as visited so it shows in the visited colour.
            e.Link.Visited = True
        Catch ex As Exception
            ' Error Handler routine initialization. 
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Enter rebuilds pnlSearch from menulist. The old children are disposed and cleared first, so
    ''' results from an earlier search never stay.
    ''' </summary>
    Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    'Search Keyword for Menu by TextBox
                    disposeChildControls(pnlSearch)
                    pnlSearch.Controls.Clear()
                    For Each menu As talderexRAFiles In menulist
                        ' Entries whose fldId equals their fldType or fldGroup are skipped, so
                        ' only entries that differ from both are searched.
                        If Not menu.fldId = menu.fldType And Not menu.fldId = menu.fldGroup Then
                            ' InStr with CompareMethod.Text ignores case and returns the match
                            ' position, which is nonzero on a hit. An empty search text matches
                            ' every entry.
                            If InStr(1, menu.fldId, txtSearch.Text, CompareMethod.Text) Then
                                setRRMenuPnl(menu, pnlSearch)
                            End If
                        End If
                    Next
                    ' With no matches, a single label is placed at y = 0 * 20 + 10 = 10.
                    If pnlSearch.Controls.Count = 0 Then
                        Dim searchlbl As New Label
                        With searchlbl
                            .AutoSize = True
                            .Text = "No matching Menus"
                            .BackColor = Color.Transparent
                            .Location = New Point(0, pnlSearch.Controls.Count * 20 + 10)
                        End With
                        pnlSearch.Controls.Add(searchlbl)
                    End If
                Case Else
            End Select
        Catch ex As Exception
            ' Error Handler routine initialization. 
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Rewrites the description of a menu entry in editList to mark it. A recent mark uses a
    ''' yyyyMMddHHmmss timestamp; a favourite mark uses "FAV". If editList already holds a
    ''' description for the entry, that one is used instead of the entry's own.
    ''' </summary>
    Private Sub markEditMenu(ByRef editItem As talderexRAFiles, ByVal recentM As Boolean)
        Try
            Dim acDesc() As String
            Dim acTitleId() As String ' For the routinue is included ':' as "Financial Chart of Account"
            Dim accessFav As String = String.Empty
            Dim accessTitle As String = String.Empty
            Dim accessDesc As String = String.Empty
            Dim accessId As String = String.Empty

            Dim i As Integer

            If recentM Then
                accessFav = Now.ToString("yyyyMMddHHmmss")
            Else
                accessFav = "FAV"
            End If

            accessDesc = editItem.fldDescription
            accessId = talderexGV.talderexListObject(editList, "=", "Description", "", editItem.fldId, "", "", "")

            If accessId.Length > 0 Then accessDesc = accessId

            'Check reporting tree structure
            'Looking for this form has descriptions with '#', which aryDiscription(1... onwards)
            acDesc = accessDesc.Split("#")
            'Identify the Title based on Filename ':' and it is the first string on the accDesc
            acTitleId = acDesc(0).Split(":")
            ' For a favourite, "Sales:Invoice#Monthly" becomes "Sales:FAV#Monthly". For a recent
            ' mark it becomes "<timestamp>:Invoice#Monthly".
            If acTitleId.Length > 1 Then
                'Process the ':' logic
                If recentM Then
                    'For Recent Menu has three slot in the format 'accessTitle':'accessFav' #(Optional) Report Heading
                    accessFav &= ":" & acTitleId(1)
                Else
                    'For Favourite Menu has three slot in the format 'accessFav':'accessTitle'  #(Optional) Report Heading
                    accessFav = acTitleId(0) & ":" & accessFav
                End If
            Else
                ' Without ":" a favourite still gets "title:FAV", while a recent mark keeps only
                ' the timestamp.
                If Not recentM Then accessFav = acTitleId(0) & ":" & accessFav
            End If

            'Copy the Reporting tree structure accDesc(1..)
            If acDesc.Length > 1 Then
                ' The "#" segments after the first are appended in their original order.
                For i = 1 To acDesc.Length - 1
                    accessFav = accessFav & "#" & acDesc(i)
                Next
            End If

            ' When no entry exists in editList, editItem itself is changed (it is passed ByRef)
            ' and added. Otherwise the new description is handed to talderexListObject with "+" to
            ' update the existing entry.
            If accessId.Length = 0 Then
                editItem.fldDescription = accessFav
                editList.Add(editItem)
            Else
                accessTitle = talderexGV.talderexListObject(editList, "+", "Description;" & accessFav, editItem.fldGroup, editItem.fldId, "", "", editItem.fldType)
            End If

        Catch ex As Exception
            ' Error Handler routine initialization. 
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    'This for cleaning up the Favourite/Recent in List after the iMenu is removed out of the favourite list
    Private Sub removeEditMenu(ByRef editItem As talderexRAFiles)
        Try
            Dim acDesc() As String
            Dim acTitleId() As String ' For the routinue is included ':' as "Financial Chart of Account"
            Dim accessTitle As String = String.Empty
            Dim accessDesc As String = String.Empty
            Dim accessId As String = String.Empty

            Dim i As Integer

            ' The description comes from editItem, not from editList. The editList lookup only
            ' decides between adding and updating.
            accessDesc = editItem.fldDescription
            accessId = talderexGV.talderexListObject(editList, "=", "Description", "", editItem.fldId, "", "", "")

            'Check reporting tree structure
            'Looking for this form has descriptions with '#', which aryDiscription(1... onwards)
            acDesc = accessDesc.Split("#")
            'Identify the Title based on Filename ':' and it is the first string on the accDesc
            acTitleId = acDesc(0).Split(":")
            ' A first segment without ":" is kept whole.
            accessDesc = acDesc(0)
            If acTitleId.Length > 1 Then
                'Process the ':' logic
                accessDesc = acTitleId(0)

            End If

            'Copy the Reporting tree structure accDesc(1..)
            If acDesc.Length > 1 Then
                For i = 1 To acDesc.Length - 1
                    accessDesc = accessDesc & "#" & acDesc(i)
                Next
            End If

            If accessId.Length = 0 Then
                'Clean all traffice in EditList
                editItem.fldDescription = accessDesc
                editList.Add(editItem)
            Else
                accessTitle = talderexGV.talderexListObject(editList, "+", "Description;" & accessDesc, editItem.fldGroup, editItem.fldId, "", "", editItem.fldType)
            End If
        Catch ex As Exception
            ' Error Handler routine initialization. 
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
