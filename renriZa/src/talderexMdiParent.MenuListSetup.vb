' Keeps a tab strip in step with the form's MDI children and builds the main menu from a stored
' menu file. The first time a child becomes active, a TabPage is created and linked to it through
' both Tag properties. Closing the child disposes that page, and clicking a page brings its form
' back, maximized. setMenuList reads the menu records for the current user group, filters them by
' version name, client name and run mode, and fills MenuStrip1 with top, group and leaf levels,
' where only leaves get ClickHandler. A loading panel covers the form while the menu is built and
' is hidden again in the Finally block.
Imports System.Deployment.Application
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms.NumericUpDown
Imports renriZa.renriZaVariables
Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With no active child, the home panel shows and both side panels are emptied. Otherwise the
    ''' child is styled to look like tab content and, on its first activation only, gets its own tab
    ''' page.
    ''' </summary>
    Private Sub talderexMdiParent_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        Try
            If ActiveMdiChild Is Nothing Then
                pnlHome.Visible = True
                pnlRelated.Controls.Clear()
                pnlRequire.Controls.Clear()
            Else
                pnlHome.Visible = False

                ' These settings leave the active child, opened maximized, without its own title
                ' buttons, so it looks like the content of a tab rather than a separate window.
                ' It stays a top-level MDI child without Dock: under Mono a child that is not
                ' top-level is hidden, and Dock on a maximized child makes the layout loop.
                ActiveMdiChild.MinimizeBox = False
                ActiveMdiChild.MaximizeBox = False
                ActiveMdiChild.ControlBox = False

                ' A Nothing Tag marks a child that has no tab yet. Once the Tag holds its page,
                ' later activations of the same child skip this block, so a child that is
                ' activated again gets no second tab and no second FormClosed handler.
                If ActiveMdiChild.Tag Is Nothing Then
                    Dim cItem As New TabPage(ActiveMdiChild.Text)
                    cItem.Tag = ActiveMdiChild
                    ' Setting Parent adds the page to TabForms. The tab caption is the child's
                    ' Text at the moment of first activation and does not follow later title
                    ' changes.
                    cItem.Parent = TabForms
                    TabForms.SelectedTab = cItem
                    ActiveMdiChild.Tag = cItem

                    ' A hidden label stores the current menuSpec in its Tag, so each tab keeps the
                    ' menu record it was opened from. Both the lookups below find it by the name
                    ' "lblmSpeck".
                    Dim mlbl As Label = New Label
                    With mlbl
                        .Name = "lblmSpeck"
                        .Visible = False
                        .Tag = menuSpec
                    End With
                    cItem.Controls.Add(mlbl)

                    AddHandler ActiveMdiChild.FormClosed, AddressOf ActiveMdiChild_FormClosed

                    ' Find(...)(0) would throw if no match existed. It succeeds here because
                    ' SelectedTab was set to the new page, which received the label just above.
                    Dim lbl2 As Label = TabForms.SelectedTab.Controls.Find("lblmSpeck", True)(0)
                    pnlRelated.Controls.Clear()
                    pnlRequire.Controls.Clear()
                End If

                If Not (TabForms.Visible) Then
                    TabForms.Visible = True
                End If
            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The sender is the closing child, and its Tag is the TabPage stored on first activation.
    ''' Disposing that page removes it from TabForms.
    ''' </summary>
    Private Sub ActiveMdiChild_FormClosed(sender As Object, e As FormClosedEventArgs)
        Try
            Dim ov_frmOwner As Form = sender
            Dim ov_tb_OWNER As TabPage = ov_frmOwner.Tag
            ov_tb_OWNER.Dispose()
            ' Mono raises no MdiChildActivate when the last MDI child closes or is disposed (Windows
            ' does), so it is raised here and the home panel shows.
            If MdiChildren.Length = 0 Then ActivateMdiChild(Nothing)

            ' With no pages left there is nothing to select. Otherwise the last page, at index
            ' TabCount - 1, becomes selected; for example, with three pages left, index 2 is
            ' selected.
            If TabForms.HasChildren = False Then
                Exit Sub
            Else
                TabForms.SelectedIndex = TabForms.TabCount - 1
            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Each tab's Tag holds its child form. A tab without a Tag, or no selected tab at all, falls
    ''' back to showing the home panel.
    ''' </summary>
    Private Sub tabForms_Click(sender As Object, e As System.EventArgs) Handles TabForms.Click
        Try
            If Not (TabForms.SelectedTab Is Nothing) AndAlso Not (TabForms.SelectedTab.Tag Is Nothing) Then
                pnlHome.Visible = False

                Dim frmChild As Form = TabForms.SelectedTab.Tag
                frmChild.Select()
                ' Maximized is set again so the child keeps filling the MDI area, which it needs
                ' to look like tab content.
                frmChild.WindowState = FormWindowState.Maximized
                frmChild.Refresh()
                frmChild.BringToFront()

                Dim lbl2 As Label = TabForms.SelectedTab.Controls.Find("lblmSpeck", True)(0)
                pnlRelated.Controls.Clear()
                pnlRequire.Controls.Clear()
            Else
                pnlHome.Visible = True
                pnlRelated.Controls.Clear()
                pnlRequire.Controls.Clear()
            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub setMenuList(ByVal userMenuFile As String)
        Try
            ' Only Panel controls directly on the form are toggled. The name check ignores case,
            ' so pnlLoading is the one panel shown and all the others are hidden.
            For Each UserControl As Control In Me.Controls
                If TypeOf UserControl Is Panel Then
                    If UserControl.Name.ToLower() = "pnlLoading".ToLower() Then
                        UserControl.BringToFront()
                        UserControl.Visible = True
                    Else
                        UserControl.Visible = False
                    End If
                End If
            Next
            ' Refresh paints the loading panel now, before the long menu build blocks the UI
            ' thread.
            Me.Refresh()

            ' Everything the previous build added is cleared first, so calling this again rebuilds
            ' the menu without duplicate items.
            editList.Clear()

            pnlTools.Controls.Clear()
            MenuStrip1.Items.Clear()
            pnlMasters.Controls.Clear()
            pnlMasters_List.Controls.Clear()
            pnlTransactions.Controls.Clear()
            pnlTransactions_List.Controls.Clear()
            pnlDocuments.Controls.Clear()
            pnlDocuments_List.Controls.Clear()
            pnlFinancial.Controls.Clear()
            pnlFeatures.Controls.Clear()

            Dim distList As New List(Of talderexRAFiles)
            ' The three built-in groups read a file named from "User" plus the group text in its
            ' original case. Any other group uses the clientpath entry of mlistInitialize, for
            ' example "<clientpath>\01660\Sales_1.TALDEREX" for userMenuFile "Sales".
            Select Case userSpec.fldGroup.ToLower
                Case "administrator", "supervisor", "user"
                    menuFile = talderexGV.talderexFileName("User" & userSpec.fldGroup, 1, 2, "", "")
                Case Else
                    menuFile = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "clientpath", "", "", "") & "\01660\" & userMenuFile & "_1.TALDEREX"
                    ' In XML stream mode, "TALDEREX" and "talderex" are replaced anywhere in the
                    ' path, so the example becomes "<clientpath>\01660\Sales_1.XML".
                    If galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                        menuFile = menuFile.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                    End If
            End Select

            menulist = talderexRAFiles.talderexStreamRead(menuFile)

            Dim exVersionName As String = galreniaDictionary("versionName")
            Dim exClientName As String = galreniaDictionary("clientName")
            Dim clientMenuBar As String = galreniaDictionary("galreniaRun")
            ' Run mode "develop" is turned into the token "DV", so description lists can match it
            ' like a version or client name.
            If clientMenuBar.ToLower = "develop".ToLower Then
                clientMenuBar = "DV"
            End If


            Select Case exVersionName
                Case "AV", "CP", "SC"
                    btnExpandGroupMenu.Visible = False
                    btnExpandMainMenu.Visible = False
                    btnExpandMenuSide.Visible = False
                    pnlFavourite.Visible = False
            End Select
            ' Menu-bar records are those whose first comma field is "menuBar", excluding group
            ' "mpTab". A record's tabsFound is cleared by a description token that matches the
            ' version or client name while the second value field is "Enable", or by a token that
            ' matches the run mode. Only records still flagged call talderexListObject with "-".
            Dim mList = From m In menulist
              Where m.fldValue.Split(",")(0) = "menuBar" And Not (m.fldGroup = "mpTab")
              Order By m.fldDescription
            For Each tabObj As talderexRAFiles In mList
                Dim tabsSplit() As String
                Dim tabsFound As Boolean = True
                If tabObj.fldDescription.Split(",").Length > 0 Then
                    tabsSplit = tabObj.fldDescription.Split(",")
                    For i As Integer = 0 To tabsSplit.Length - 1
                        Dim tabLoop As String
                        tabLoop = tabsSplit(i)
                        Select Case tabLoop.Trim.ToLower
                            Case exVersionName.ToLower, exClientName.ToLower
                                If tabObj.fldValue.Split(",").Length > 1 AndAlso tabObj.fldValue.Split(",")(1).ToLower = "Enable".ToLower Then
                                    tabsFound = False
                                    Exit For
                                End If
                            Case clientMenuBar.ToLower
                                tabsFound = False
                                Exit For
                        End Select
                    Next
                End If

                If tabsFound = True Then
                    Dim tabjson As Object = talderexGV.talderexListObject(menulist, "-", "List", tabObj.fldGroup, "", "", "", "")
                    Continue For
                End If
            Next

            ' The same menu-bar filter is run again. Each record becomes one top-level item
            ' captioned with its fldId, in description order.
            Dim menuBar = From m In menulist
               Where m.fldValue.Split(",")(0) = "menuBar" And Not (m.fldGroup = "mpTab")
               Order By m.fldDescription

            For Each menuObj As talderexRAFiles In menuBar
                Dim topMenuItem As New ToolStripMenuItem(menuObj.fldId)
                ' Group headers are the menuItem records returned for this top id whose group
                ' equals their description. Leaves, selected further down, have a group that
                ' differs from their description.
                distList = talderexGV.talderexListObject(menulist, "=", "List", menuObj.fldId, "", "", "", "")
                Dim parentItems = From d In distList
                  Where d.fldValue.Split(",")(0) = "menuItem" And d.fldGroup = d.fldDescription
                  Order By d.fldDescription

                For Each subObj In parentItems
                    Dim itemShow As Boolean = False

                    ' Groups "Support" and "Develop" always show, whatever their flags. Any other
                    ' header needs "Enable" as its second value field, and the version name then
                    ' decides further.
                    Select Case subObj.fldGroup.ToLower
                        Case "Support".ToLower, "Develop".ToLower
                            itemShow = True
                        Case Else
                            If subObj.fldValue.Split(",").Length > 1 AndAlso subObj.fldValue.Split(",")(1).ToLower = "Enable".ToLower Then
                                itemShow = True

                                Select Case galreniaDictionary("versionName")

                                    Case "CQ"
                                        Select Case subObj.fldValue.Split(",")(0)
                                            Case "00020000", "00030000", "00040000", "00050000", "80040000", "80050000"
                                                itemShow = False
                                        End Select

                                    Case "DC", "DN", "IT", "MC", "TL", "TS"
                                        Select Case subObj.fldValue.Split(",")(0)
                                            Case "80040000", "80050000"
                                                itemShow = False
                                        End Select

                                    Case Else
                                        Dim tabsSplit() As String
                                        tabsSplit = subObj.fldDescription.Split(",")
                                        ' Each non-empty token first hides the header, and the
                                        ' first token that matches the version, client or run mode
                                        ' shows it again. For example, description "QQ,DV" under
                                        ' run mode develop shows the header, because " DV" trims
                                        ' to "dv". A header whose tokens are all empty stays
                                        ' shown.
                                        For i As Integer = 0 To tabsSplit.Length - 1
                                            Dim tabLoop As String = tabsSplit(i)
                                            If tabLoop.Length > 0 Then
                                                itemShow = False
                                                Select Case tabLoop.Trim.ToLower
                                                    Case exVersionName.ToLower, exClientName.ToLower
                                                        itemShow = True
                                                        Exit For
                                                    Case clientMenuBar.ToLower
                                                        itemShow = True
                                                        Exit For
                                                End Select
                                            End If
                                        Next

                                End Select
                            End If
                    End Select

                    If itemShow = True Then
                        Dim parentMenuItem As New ToolStripMenuItem(subObj.fldId)
                        ' The leaves are fetched by the header's group and its fldId.
                        distList = talderexGV.talderexListObject(menulist, "=", "List", subObj.fldGroup, "", "", "", subObj.fldId)
                        Dim childItem = From c In distList
                          Where c.fldValue.Split(",")(0) = "menuItem" And Not (c.fldGroup = c.fldDescription)
                          Order By c.fldDescription

                        For Each cmenuObj In childItem
                            Dim cmenuShow As Boolean = False

                            Select Case cmenuObj.fldGroup.ToLower
                                Case "Support".ToLower, "Develop".ToLower
                                    cmenuShow = True
                                Case Else
                                    ' A leaf outside Support and Develop needs "Enable" as its
                                    ' second field. For the listed versions, its third field is
                                    ' checked against an exclusion list. A record with only two
                                    ' fields that reaches these checks throws an exception, which
                                    ' ends the whole build in the outer Catch.
                                    If cmenuObj.fldValue.Split(",").Length > 1 AndAlso cmenuObj.fldValue.Split(",")(1).ToLower = "Enable".ToLower Then
                                        cmenuShow = True

                                        Select Case galreniaDictionary("versionName")
                                            Case "IT", "MC", "TL", "TS"
                                                Select Case cmenuObj.fldValue.Split(",")(2)
                                                    Case "0016", "0017", "0031"
                                                        cmenuShow = False
                                                End Select

                                            Case "DC", "DN"
                                                Select Case cmenuObj.fldValue.Split(",")(2)
                                                    Case "0014", "0015", "0016", "0017", "0022", "0030", "0031", "0035"
                                                        cmenuShow = False
                                                End Select

                                            Case "CQ"
                                                Select Case cmenuObj.fldValue.Split(",")(2)
                                                    Case "0014", "0016", "0017", "0022", "0030", "0031", "0035", "0042"
                                                        cmenuShow = False
                                                End Select
                                        End Select
                                    End If
                            End Select

                            If cmenuShow = True Then
                                ' The leaf's Name holds the full value string and its Tag holds
                                ' the record, for ClickHandler to use. setGroupMenuPnl receives
                                ' every leaf that is shown.
                                Dim cmenuItem As New ToolStripMenuItem(cmenuObj.fldId, Nothing, AddressOf ClickHandler)
                                cmenuItem.Name = cmenuObj.fldValue
                                cmenuItem.Tag = cmenuObj
                                parentMenuItem.DropDownItems.Add(cmenuItem)
                                setGroupMenuPnl(cmenuObj)
                            End If
                        Next
                        ' A header that passed its own checks is added even when none of its
                        ' leaves did, which leaves it with an empty drop-down.
                        topMenuItem.DropDownItems.Add(parentMenuItem)
                    End If
                Next
                MenuStrip1.Items.Add(topMenuItem)
            Next

            ' The main and favourite side panels are filled only after the menu strip is complete.
            ' The favourites call passes an empty filter.
            setMainMenuPnl()
            setFavouriteMenuPnl("")

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
            ' Finally runs even after an error, so every direct Panel child of the form becomes
            ' visible again and the loading panel is pushed back and hidden.
            For Each UserControl As Control In Me.Controls
                If TypeOf UserControl Is Panel Then
                    UserControl.Visible = True
                End If
            Next
            pnlLoading.SendToBack()
            pnlLoading.Visible = False
        End Try
    End Sub

End Class
