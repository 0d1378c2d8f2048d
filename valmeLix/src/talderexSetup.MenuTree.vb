' Builds the form's checkbox tree of menus from list rows read from stream files. setMenuList
' loads the shared masterList (and detailList for some categories) from trnType and the chosen
' category, then adds one green root per menu-bar row. ExpandSub fills each root with blue
' submenus, ExpandMenu adds red items under those, and ExpandMenuOptions adds option leaves from a
' separate list file. Each level filters rows on the comma-separated fldValue and on the
' versionName and clientName entries of galreniaDictionary. Each method reports its own exceptions
' to talderexErrorHandler, so one failing branch does not stop the loop of its caller.
Imports renriZa.renriZaVariables
Imports renriZa.talderexRAFiles
Imports renriZa.talderexListItem
Imports renriZa.talderexIniVariables
Imports renriZa.talderexIniFileVariables
Imports renriZa.talderexRegistryVariables
Imports MySql.Data.MySqlClient
Imports MySqlBackup


Partial Public Class talderexSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds menuTree from masterList, which every Expand method below also queries, so it must
    ''' be loaded here first. Only trnType "60" and "61" load a list; for any other value the
    ''' masterList already held is used.
    ''' </summary>
    Private Sub setMenuList(ByVal menuPriv As String)
        Try

            Select Case trnType
                Case "60" '-- Master List
                    Dim mfileName As String = String.Empty

                    ' Categories 0 to 2 read a master (index 1) and a detail (index 2) file named
                    ' from menuPriv. With a clientPath, the name gets the "tml" suffix and the XML
                    ' format from that folder. menuPriv is ByVal, so the suffix stays local.
                    Select Case cmbCategory.SelectedIndex
                        Case 0, 1, 2
                            If clientPath.Length > 0 Then
                                menuPriv = menuPriv & "tml"
                                mfileName = talderexGV.talderexFileName(menuPriv, 1, 2, "XML", clientPath)
                                masterList = talderexStreamRead(mfileName)
                                mfileName = talderexGV.talderexFileName(menuPriv, 2, 2, "XML", clientPath)
                                detailList = talderexStreamRead(mfileName)
                            Else
                                masterList = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName(menuPriv, 1, 2, "", ""))
                                detailList = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName(menuPriv, 2, 2, "", ""))
                            End If
                        Case Else

                            ' Other categories map the category text to a file stem through
                            ' categoryList and read only the master list from the 02660 folder
                            ' under the client path. detailList keeps whatever it held before.
                            Dim ipath As String = talderexGV.talderexListObject(categoryList, "=", "Value", cmbCategory.Text, "", "", "", "")
                            Dim initializePath As String = String.Empty

                            initializePath = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath", "", "", "") & _
                                    "\02660\" & ipath & "_1.TALDEREX"

                            ' When the stream format is XML, the same file is read with an XML
                            ' extension, so "\02660\X_1.TALDEREX" becomes "\02660\X_1.XML".
                            If renriZa.renriZaVariables.galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                                initializePath = initializePath.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                            End If

                            masterList = talderexStreamRead(initializePath)
                    End Select

                    Dim vName As String = renriZa.renriZaVariables.galreniaDictionary("versionName")
                    Dim cName As String = renriZa.renriZaVariables.galreniaDictionary("clientName")
                    '-- Remove header
                    Dim qr = From m As talderexRAFiles In masterList _
                             Where m.fldId <> "talderexObjectName" _
                             Order By m.fldGroup

                    Dim pBoolean As Boolean = True

                    ' Each non-header row is checked in fldGroup order. A row stays untouched when
                    ' one of its description tags equals the version or client name
                    ' (case-insensitive) and its value's second field is "Enable": with version
                    ' CQ, description "CQ, X" and value "80040000,Enable" is skipped. Every other
                    ' row is passed to talderexListObject with the "-" operator on the List field,
                    ' and the returned value is not used.
                    For Each m As talderexRAFiles In qr
                        '-- Check item must not be versionName
                        pBoolean = True
                        If m.fldDescription.Split(",").Length > 0 Then
                            For Each q As String In m.fldDescription.Split(",")
                                Select Case q.Trim.ToLower
                                    Case vName.ToLower, cName.ToLower
                                        If m.fldValue.Split(",").Length > 1 Then
                                            If m.fldValue.Split(",")(1).ToLower = "Enable".ToLower Then
                                                pBoolean = False
                                                ' Exit For leaves only the inner tag loop; the outer
                                                ' row loop goes on to the next row.
                                                Exit For
                                            End If
                                        End If
                                End Select
                            Next
                        End If
                        If pBoolean = True Then
                            Dim otemp = talderexGV.talderexListObject(masterList, "-", "List", m.fldGroup, m.fldId, m.fldDescription, m.fldValue, m.fldType)
                        End If
                    Next

                Case "61" '-- Cross per walkthrough
                    masterList = talderexStreamRead(talderexGV.talderexFileName("menulist", 1, 2, "", ""))
            End Select

            ' Roots are rows of type "D" whose trimmed id is longer than two characters, so short
            ' or blank ids never become menu bars.
            Dim qMaster = From m As talderexRAFiles In masterList _
                         Where m.fldType = "D" And m.fldId.Trim.Length > 2

            ' Clearing first makes a repeated call rebuild the tree instead of appending to it.
            menuTree.Nodes.Clear()
            menuTree.CheckBoxes = True
            '-- Parent
            For Each q As talderexRAFiles In qMaster

                Dim nNode As New TreeNode
                nNode.Name = q.fldValue
                nNode.Text = q.fldId
                ' Every node level stores its row with this same five-field, ';'-separated Tag
                ' layout.
                nNode.Tag = q.fldGroup & ";" & q.fldType & ";" & q.fldId & ";" & q.fldDescription & ";" & q.fldValue
                nNode.ForeColor = Color.DarkGreen
                menuTree.Nodes.Add(nNode)

            Next

            ' Expansion runs after all roots exist; ExpandSub only adds nodes beneath a root, so
            ' the root collection being looped over is not changed.
            For Each n As TreeNode In menuTree.Nodes
                ExpandSub(n)
            Next
            menuTree.ExpandAll()

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Adds a submenu node only when the row's value has a second field equal to "Enable", then
    ''' checks the version rules below.
    ''' </summary>
    Private Sub ExpandSub(ByVal n As TreeNode)
        Try
            ' Submenus are the rows whose List field equals the parent's text; the header row and
            ' the menu bar rows (the parents themselves) are skipped.
            Dim qsubList As List(Of talderexRAFiles) = talderexGV.talderexListObject(masterList, "=", "List", n.Text, "", "", "", "")
            Dim qSub = From m As talderexRAFiles In qsubList _
                             Where m.fldId <> "talderexObjectName" And m.fldType <> "D"


            For Each q As talderexRAFiles In qSub

                Dim pBoolean As Boolean = False
                If q.fldValue.Split(",").Length > 1 Then
                    If q.fldValue.Split(",")(1).ToLower = "Enable".ToLower Then
                        pBoolean = True
                        Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                            ' These versions skip the description check: every enabled row is
                            ' shown except those whose first value field is 80040000 or 80050000.
                            Case "CQ", "DC", "MC", "IT", "TL", "TS" '-- Let menu to be displayed
                                Select Case q.fldValue.Split(",")(0)
                                    Case "80040000", "80050000" '-- Client and version may not be displayed 
                                        pBoolean = False
                                End Select

                            Case Else
                                ' For other versions, non-empty description tags act as an
                                ' allow-list. Tags "AB, CD" show the row only when the version or
                                ' client name is AB or CD. If no tag is non-empty, the row stays
                                ' visible.
                                For Each sTag As String In q.fldDescription.Split(",")
                                    If sTag.Length > 0 Then
                                        pBoolean = False

                                        Select Case sTag.Trim.ToLower
                                            Case renriZa.renriZaVariables.galreniaDictionary("versionName").ToLower, _
                                                renriZa.renriZaVariables.galreniaDictionary("clientName").ToLower
                                                pBoolean = True
                                                Exit For
                                        End Select
                                    End If

                                Next

                        End Select

                    End If

                End If
                If pBoolean = True Then
                    Dim nMenu As New TreeNode
                    '-- Display only if Value = Enable
                    nMenu.Name = q.fldValue
                    nMenu.Text = q.fldId
                    nMenu.Tag = q.fldGroup & ";" & q.fldType & ";" & q.fldId & ";" & q.fldDescription & ";" & q.fldValue
                    nMenu.ForeColor = Color.DarkBlue
                    n.Nodes.Add(nMenu)
                End If

            Next

            ' Each submenu that was added then receives its own menu items.
            For Each nn As TreeNode In n.Nodes
                ExpandMenu(nn)
            Next

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Items are the masterList rows that match this submenu's text through the last
    ''' talderexListObject argument, minus the header row. An enabled item can still be hidden by
    ''' the code in its third value field. IT, MC, TL and TS hide 0016, 0017 and 0031. DC and CQ
    ''' also hide 0014, 0022, 0030 and 0035. Other versions show every enabled item.
    ''' </summary>
    Private Sub ExpandMenu(ByVal nSub As TreeNode)
        Try
            Dim qmenuList As List(Of talderexRAFiles) = talderexGV.talderexListObject(masterList, "=", "List", "", "", "", "", nSub.Text)
            Dim qMenu = From m As talderexRAFiles In qmenuList _
                             Where m.fldId <> "talderexObjectName"

            For Each q As talderexRAFiles In qMenu

                Dim pBoolean As Boolean = False

                If q.fldValue.Split(",").Length > 1 AndAlso q.fldValue.Split(",")(1).ToLower = "Enable".ToLower Then
                    pBoolean = True
                    Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                        Case "IT", "MC", "TL", "TS" '-- Let menu to be displayed
                            ' Appending a comma makes sure a third element exists.
                            ' "80040000,Enable" becomes "80040000,Enable,", whose third field is
                            ' empty, so a two-field value matches no hidden code instead of
                            ' raising an index error.
                            Select Case (q.fldValue & ",").Split(",")(2)
                                Case "0016", "0017", "0031" '-- Client and version may not be displayed 
                                    pBoolean = False
                            End Select

                        Case "DC"
                            Select Case (q.fldValue & ",").Split(",")(2)
                                Case "0014", "0016", "0017", "0022", "0030", "0031", "0035"
                                    pBoolean = False
                            End Select
                        Case "CQ"
                            Select Case (q.fldValue & ",").Split(",")(2)
                                Case "0014", "0016", "0017", "0022", "0030", "0031", "0035"
                                    pBoolean = False
                            End Select
                    End Select

                End If

                If pBoolean = True Then
                    Dim nMenu As New TreeNode
                    '-- Display only if Value = Enable
                    nMenu.Name = q.fldValue
                    nMenu.Text = q.fldId
                    nMenu.Tag = q.fldGroup & ";" & q.fldType & ";" & q.fldId & ";" & q.fldDescription & ";" & q.fldValue
                    nMenu.ForeColor = Color.DarkRed
                    nSub.Nodes.Add(nMenu)
                End If

            Next

            ' Every item added at this level then gets its option leaves.
            For Each n As TreeNode In nSub.Nodes
                ExpandMenuOptions(n)
            Next

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Option leaves come from list 2 of menulist, or of menulisttml in XML form under clientPath
    ''' when one is set. The file is read again on every call, so once per menu item node. Every row
    ''' whose id equals the item text is added, with no Enable or version filter, and its
    ''' description becomes the label.
    ''' </summary>
    Private Sub ExpandMenuOptions(ByVal nOptions As TreeNode)
        Try
            Dim mList As List(Of talderexRAFiles) = Nothing
            If clientPath.Length > 0 Then
                mList = talderexStreamRead(talderexGV.talderexFileName("menulisttml", 2, 2, "XML", clientPath))
            Else
                mList = talderexStreamRead(talderexGV.talderexFileName("menulist", 2, 2, "", ""))
            End If

            Dim qOptions = From m As talderexRAFiles In mList _
                             Where m.fldId = nOptions.Text

            For Each q As talderexRAFiles In qOptions
                Dim nMenu As New TreeNode
                nMenu.NodeFont = New Font("Segoe UI", 8, FontStyle.Regular)
                nMenu.Name = q.fldValue
                nMenu.Text = q.fldDescription
                nMenu.Tag = q.fldGroup & ";" & q.fldType & ";" & q.fldId & ";" & q.fldDescription & ";" & q.fldValue
                nOptions.Nodes.Add(nMenu)
            Next


        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try


    End Sub

End Class
