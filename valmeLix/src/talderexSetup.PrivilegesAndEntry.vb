' Validates the user or role ID typed into the setup form, fills the form from the stored record,
' and checks the menu tree boxes from saved privilege lists. The trnType values "60", "61" and
' "62" choose the data source: an encrypted user table for 60 and 62, the in-memory fileList for
' 61. userValidate sets the shared userExists field and calls showUser for edit and cancel.
' markCheckedMenu must fill the shared masterList and detailList before markMenuRecursive reads
' them, and it unchecks the whole tree first. Key handlers move focus along the input fields, and
' the role radio buttons run rbCheckedStatus when creating.
Imports System
Imports System.Xml.Linq
Imports renriZa.renriZaVariables
Imports renriZa.talderexReportLibrary
Imports vallaDex

Imports MySql.Data.MySqlClient
Imports MySqlBackup.MySqlBackup

Partial Public Class talderexSetup
    Inherits System.Windows.Forms.Form

#Region "Variables"

    'Properties


#End Region

#Region "Menu Checking"

    ''' <summary>
    ''' Unchecks the tree, reloads masterList and detailList, then walks every root node to check
    ''' the saved entries. If any read throws, the error handler runs after the tree is already
    ''' unchecked and the lists are empty, so no box is left checked from an earlier selection.
    ''' </summary>
    Private Sub markCheckedMenu(ByVal menuPriv As String)

        Try

            'Clear checked menu here
            clearCheckedMenu()

            masterList.Clear()
            detailList.Clear()

            Dim fileName As String = String.Empty

            ' Create reads template files named from menuPriv or the category. Every other action
            ' reads the files saved under the typed ID. linkAction is compared in lower case.
            If linkAction.ToLower = "create" Then

                Select Case trnType
                    Case "60"
                        Select Case cmbCategory.SelectedIndex

                            ' Category indexes 0 to 2 build file names from menuPriv. Any other
                            ' index looks up a form code for the chosen category text.
                            Case 0, 1, 2

                                If clientPath.Length > 0 Then

                                    ' With a client path the base name gets "tml" appended: "abc"
                                    ' becomes "abctml". Part 1 of that name is read into
                                    ' masterList and part 2 into detailList.
                                    menuPriv = menuPriv & "tml"
                                    fileName = talderexGV.talderexFileName(menuPriv, 1, 2, "XML", clientPath)
                                    masterList = renriZa.talderexRAFiles.talderexStreamRead(fileName)

                                    fileName = talderexGV.talderexFileName(menuPriv, 2, 2, "XML", clientPath)
                                    detailList = renriZa.talderexRAFiles.talderexStreamRead(fileName)

                                Else
                                    masterList = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName(menuPriv, 1, 2))
                                    detailList = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName(menuPriv, 2, 2))
                                End If

                            Case Else

                                ' formCode comes from categoryList by the combo text. The path is
                                ' the initialised client path plus "\02660\" plus formCode plus
                                ' "_1.TALDEREX".
                                Dim formCode As String = talderexGV.talderexListObject(categoryList, "=", "Value", cmbCategory.Text)

                                Dim fullPath As String = String.Empty
                                fullPath = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath") & "\02660\" & formCode & "_1.TALDEREX"

                                ' When the stream setting is XML, "F01_1.TALDEREX" becomes
                                ' "F01_1.XML". Replace works on the whole path, so any other
                                ' "TALDEREX" or "talderex" in the folder names changes too.
                                If galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                                    fullPath = fullPath.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                                End If

                                masterList = renriZa.talderexRAFiles.talderexStreamRead(fullPath)

                                fullPath = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath") & "\02660\" & formCode & "_2.TALDEREX"

                                If galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                                    fullPath = fullPath.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                                End If

                                detailList = renriZa.talderexRAFiles.talderexStreamRead(fullPath)

                        End Select

                    ' Type 61 create always uses the default names from talderexFileName, whatever
                    ' clientPath holds.
                    Case "61"

                        masterList = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName(menuPriv, 1, 2))
                        detailList = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName(menuPriv, 2, 2))

                End Select

            Else
                'Edit/Cancel

                If userID.Text.Length > 0 Then

                    ' For a trnType other than 60 or 61, neither case runs, so eventToShow and
                    ' pathElement stay empty and the paths become just "_1" and "_2" names.
                    Dim eventToShow As String = String.Empty
                    Dim fullPath As String = String.Empty
                    Dim pathElement As String = String.Empty

                    Select Case trnType
                        Case "60"

                            ' Finds the user row by the encrypted ID. If no row matches,
                            ' FirstOrDefault gives Nothing, .Item throws, and the error handler
                            ' runs with both lists still empty.
                            eventToShow = tableUser.Select("fldGroup = '" & _talderexCrypt.EncryptData(userID.Text) & "'").FirstOrDefault().Item("fldValue").ToString
                            pathElement = "\01660\"

                        Case "61"

                            eventToShow = talderexGV.talderexListObject(fileList, "=", "Value", userID.Text)
                            pathElement = "\02660\"

                    End Select

                    ' The user row holds the file name encrypted; the role list holds it plain
                    ' (categoryUpdate writes it so).
                    If trnType = "60" Then eventToShow = _talderexCrypt.DecryptData(eventToShow)

                    ' With a client path the files are always read as XML straight from that
                    ' folder, without pathElement or the stream setting.
                    If clientPath.Length > 0 Then

                        fullPath = clientPath & "\" & eventToShow & "_1.XML"
                    Else

                        fullPath = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath") & pathElement & eventToShow & "_1.TALDEREX"
                        If galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                            fullPath = fullPath.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                        End If

                    End If

                    masterList = renriZa.talderexRAFiles.talderexStreamRead(fullPath)

                    If clientPath.Length > 0 Then
                        fullPath = clientPath & "\" & eventToShow & "_2.XML"

                    Else
                        fullPath = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath") & pathElement & eventToShow & "_2.TALDEREX"
                        If galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                            fullPath = fullPath.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                        End If

                    End If

                    detailList = renriZa.talderexRAFiles.talderexStreamRead(fullPath)

                End If

            End If


            ' Marking runs only after both lists are loaded, because markMenuRecursive reads them
            ' for each node.
            If menuTree.Nodes.Count > 0 Then

                For Each Root As TreeNode In menuTree.Nodes

                    markMenuRecursive(Root)

                Next

            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Unchecks every node at every depth. markMenuRecursive only ever sets boxes to checked, so it
    ''' relies on this reset.
    ''' </summary>
    Private Sub clearCheckedMenu()

        Try


            If menuTree.Nodes.Count > 0 Then

                For Each Root As TreeNode In menuTree.Nodes

                    RemoveMarkRecursive(Root)

                Next

            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Each call catches its own error, so a failure on one node stops only that node's children;
    ''' the parent's loop goes on with the siblings.
    ''' </summary>
    Private Sub RemoveMarkRecursive(ByVal sNode As TreeNode)

        Try


            sNode.Checked = False
            For Each ChildNode As TreeNode In sNode.Nodes

                RemoveMarkRecursive(ChildNode)

            Next

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The tag is a semicolon list. Fields 0, 2, 3 and 1 are passed as lookup keys, and field 4
    ''' holds the privilege codes.
    ''' </summary>
    Private Sub markMenuRecursive(ByVal sNode As TreeNode)

        Try

            Dim mapping() As String = Nothing
            Dim menuPriv() As String = Nothing

            ' A tag with fewer than five fields makes mapping(4) throw, so the node and everything
            ' below it stay unchecked.
            mapping = sNode.Tag.Split(";")
            menuPriv = mapping(4).ToString.Split(",")

            ' Field 4 of the tag is a comma list. Its first item, trimmed, must be at least 6
            ' characters long, or Substring throws and the nodes below this one are left unmarked.
            ' A number above zero after the sixth character reads the node from the detail list,
            ' as the save splits them; zero or no number reads it from the master list.
            If Val(Trim(menuPriv(0).ToString).Substring(6)) > 0 Then

                ' The stored value is a comma list. Its second item, trimmed and in any case, must
                ' be "enable" to check the box. A value with no comma makes values(1) throw.
                Dim isSaved As String = talderexGV.talderexListObject(detailList, "=", "Value", mapping(0), mapping(2), mapping(3), , mapping(1))
                If isSaved <> String.Empty Then

                    Dim values() As String = isSaved.Split(",")

                    If Trim(values(1).ToLower) = "enable" Then sNode.Checked = True

                End If

            Else

                Dim isSaved As String = talderexGV.talderexListObject(masterList, "=", "Value", mapping(0), mapping(2), mapping(3), , mapping(1))
                If isSaved <> String.Empty Then

                    Dim values() As String = isSaved.Split(",")

                    If Trim(values(1).ToLower) = "enable" Then sNode.Checked = True
                End If

            End If

            For Each ChildNode As TreeNode In sNode.Nodes

                markMenuRecursive(ChildNode)

            Next

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

    End Sub


#End Region

#Region "User Submission"

    ''' <summary>
    ''' On Enter, a valid ID moves focus to the first field for the mode: the category for 60, the
    ''' checked role button for 61, and the old password box for 62.
    ''' </summary>
    Private Sub userID_KeyDown(sender As Object, e As KeyEventArgs) Handles userID.KeyDown

        Try
            If e.KeyCode = Keys.Enter Then
                If userValidate() Then

                    Select Case trnType

                        Case "60"
                            cmbCategory.Focus()

                        Case "61"
                            Dim rb As RadioButton = pnlUserprivilege.Controls.OfType(Of RadioButton).FirstOrDefault(Function(ctrl) ctrl.Checked)
                            If rb IsNot Nothing Then
                                rb.Focus()
                            End If

                        Case "62"
                            userOPW.Focus()

                    End Select

                End If

            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only for a non-empty ID whose existence fits the action. Create needs a new ID;
    ''' edit and cancel need an existing one. On failure the ID box is focused and its text
    ''' selected.
    ''' </summary>
    Public Function userValidate() As Boolean

        Dim validate As Boolean = False
        Try

            If userID.Text.Length > 0 Then


                ' userExists is a form field, reset on each call so an earlier lookup cannot carry
                ' over.
                userExists = False
                Dim controlID As String = String.Empty

                Select Case trnType
                    Case "60", "62"

                        ' Looks up the encrypted ID in the table named in dlistInfoplus, with
                        ' single quotes doubled for the filter. The user exists only if the
                        ' decrypted result equals the typed text exactly, case included.
                        controlID = talderexDbsTool.talderexScalarDataValue("fldgroup", talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0043", "UserManage", "TableUser"), "fldgroup = '" & Replace(_talderexCrypt.EncryptData(userID.Text), "'", "''") & "'")
                        If Not controlID Is Nothing Then

                            If userID.Text = _talderexCrypt.DecryptData(controlID) Then
                                userExists = True
                            End If

                        End If

                    Case "61"

                        ' For roles, the Group entry of fileList must equal the typed ID.
                        controlID = talderexGV.talderexListObject(fileList, "=", "Group", userID.Text)
                        If controlID = userID.Text Then

                            userExists = True
                        End If

                End Select

                Select Case linkAction.ToLower

                    Case "create"
                        If userExists = False Then

                            validate = True
                            ep1.SetError(userID, "")

                        Else

                            ep1.SetError(userID, "Existing User!")

                        End If

                    Case "edit"
                        If userExists Then

                            Call showUser()

                            validate = True
                            ep1.SetError(userID, "")

                        Else

                            ep1.SetError(userID, "User does not exist!")

                        End If

                    Case "cancel"
                        If userExists Then

                            Call showUser()

                            validate = True
                            ep1.SetError(userID, "")

                        Else

                            ep1.SetError(userID, "User does not exist!")

                        End If

                End Select


            End If

            If Not validate Then

                userID.Focus()
                userID.SelectAll()

            Else

                ' Reserved names are rejected after the other checks. For example, a new ID
                ' "Supervisor" passes create, but this returns False: no panel is shown and the ID
                ' box is not refocused, since that step ran only for failures.
                Select Case userID.Text.ToLower
                    Case "administrator", "supervisor", "user"
                        validate = False

                    Case Else

                        pnlSave.Visible = True

                        ' Shows the details panel for 60 and 62, or the role panel for 61. The
                        ' save panel shows in every mode.
                        Select Case trnType

                            Case "60", "62"
                                pnlUserDetails.Visible = True

                            Case "61"
                                pnlUserprivilege.Visible = True

                        End Select

                End Select

            End If


            Return validate

        Catch ex As Exception
            talderexErrorHandler(ex)
            Return validate
        End Try

    End Function

    ''' <summary>
    ''' Copies the stored record into the form. The reserved names are skipped. For 60 and 62 each
    ''' column of the matching tableUser row is decrypted; for 61 the item comes from fileList.
    ''' </summary>
    Private Sub showUser()

        Try

            Select Case userID.Text.ToLower
                Case "administrator", "supervisor", "user"

                Case Else

                    Dim userDetail As renriZa.talderexRAFiles = New renriZa.talderexRAFiles
                    Dim dr As DataRow

                    Select Case trnType

                        Case "60", "62"
                            dr = tableUser.Select("fldGroup = '" & _talderexCrypt.EncryptData(userID.Text) & "'").FirstOrDefault()

                            userDetail.fldGroup = _talderexCrypt.DecryptData(dr("fldGroup").ToString)
                            userDetail.fldType = _talderexCrypt.DecryptData(dr("fldType").ToString)
                            userDetail.fldId = _talderexCrypt.DecryptData(dr("fldId").ToString)
                            userDetail.fldDescription = _talderexCrypt.DecryptData(dr("fldDescription").ToString)
                            userDetail.fldValue = _talderexCrypt.DecryptData(dr("fldValue").ToString)

                        Case "61"
                            userDetail = talderexGV.talderexListObject(fileList, "=", "Item", userID.Text)

                    End Select

                    ' The ID box is rewritten with the stored value. For 60 and 62 userValidate
                    ' has already made sure this equals the typed text.
                    userID.Text = userDetail.fldGroup

                    ' Mode 62 leaves both password boxes empty for new input; the other modes fill
                    ' them with the stored value.
                    If trnType <> "62" Then
                        userPW.Text = userDetail.fldId
                        userRPW.Text = userDetail.fldId
                    End If

                    ' fldType is a comma list. Only its first item sets the category for 60, while
                    ' 61 matches the whole string, in any case, to a role button. Any other value
                    ' leaves the buttons unchanged.
                    Dim typeDetail() As String = userDetail.fldType.Split(",")

                    Select Case trnType

                        Case "60"
                            cmbCategory.Text = typeDetail(0)
                            employeeID.Text = userDetail.fldDescription
                            employeeName.Text = talderexDbsTool.masterDetails(employeeID, False, "03")

                        Case "61"

                            Select Case userDetail.fldType.ToLower

                                Case "user"
                                    rbUser.Checked = True

                                Case "supervisor"
                                    rbSuper.Checked = True

                                Case "administrator"
                                    rbAdmin.Checked = True

                            End Select

                    End Select


            End Select


        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Each KeyDown handler hands the key event and two neighbouring controls to moveFocus for
    ''' navigation.
    ''' </summary>
    Private Sub userPW_KeyDown(sender As Object, e As KeyEventArgs) Handles userPW.KeyDown
        Try

            talderexGV.moveFocus(e, cmbCategory, userRPW)

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try


    End Sub

    Private Sub userRPW_KeyDown(sender As Object, e As KeyEventArgs) Handles userRPW.KeyDown
        Try

            ' Mode 61 has no case here, so this box moves no focus in that mode.
            Select Case trnType
                Case "60"
                    talderexGV.moveFocus(e, userPW, employeeID)
                Case "62"
                    talderexGV.moveFocus(e, userPW, btnSubmit)
            End Select


        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try


    End Sub

    Private Sub userOPW_KeyDown(sender As Object, e As KeyEventArgs) Handles userOPW.KeyDown
        Try

            talderexGV.moveFocus(e, userID, userPW)

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try


    End Sub

    Private Sub employeeID_KeyDown(sender As Object, e As KeyEventArgs) Handles employeeID.KeyDown
        Try
            ' Enter looks up the employee name, adding the filter fldftruser = 'ENABLE'.
            ' showUser's lookup passes no such filter.
            If e.KeyCode = Keys.Enter Then employeeName.Text = talderexDbsTool.masterDetails(employeeID, True, "03", "fldftruser = 'ENABLE'")
            talderexGV.moveFocus(e, userRPW, btnSubmit)

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

#Region "System Role"

    ''' <summary>
    ''' CheckedChanged fires for both the button losing its check and the one gaining it. Comparing
    ''' the checked button's text makes rbCheckedStatus run once per switch, and only when creating.
    ''' </summary>
    Private Sub rbUser_CheckedChanged(sender As Object, e As EventArgs) Handles rbUser.CheckedChanged
        Try
            If linkAction.ToLower = "create" Then
                Dim rb As RadioButton = pnlUserprivilege.Controls.OfType(Of RadioButton).FirstOrDefault(Function(ctrl) ctrl.Checked)
                If rb IsNot Nothing Then If rb.Text = rbUser.Text Then Call rbCheckedStatus()
            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

    End Sub

    Private Sub rbUser_KeyDown(sender As Object, e As KeyEventArgs) Handles rbUser.KeyDown
        Try
            talderexGV.moveFocus(e, userID, linklblAdvanced)

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Works like rbUser_CheckedChanged. Its test on rbSuper's text keeps the supervisor button
    ''' from calling rbCheckedStatus a second time.
    ''' </summary>
    Private Sub rbSuper_CheckedChanged(sender As Object, e As EventArgs) Handles rbSuper.CheckedChanged
        Try
            If linkAction.ToLower = "create" Then
                Dim rb As RadioButton = pnlUserprivilege.Controls.OfType(Of RadioButton).FirstOrDefault(Function(ctrl) ctrl.Checked)
                If rb IsNot Nothing Then If rb.Text = rbSuper.Text Then Call rbCheckedStatus()
            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

    End Sub

    Private Sub rbSuper_KeyDown(sender As Object, e As KeyEventArgs) Handles rbSuper.KeyDown

        Try


            talderexGV.moveFocus(e, rbUser, linklblAdvanced)

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

    End Sub

#End Region

#End Region

End Class
