Partial Public Class talderexSetup
    Inherits System.Windows.Forms.Form

#Region "Class Declarations"

#End Region

#Region "Functions and Subroutines"

#Region "Adding New User"

    ''' <summary>
    ''' Deletes the selected entry and its files. For trnType 60 the user code comes from tableUser;
    ''' for 61 it comes from fileList. Files whose names contain that code are removed from the root
    ''' folder, then from its XML counterpart folder. Type 60 also clears clientPath and deletes the
    ''' table row, while type 61 writes fileList back to filePath. Any other trnType leaves
    ''' fldRootPath as Nothing, so the DirectoryInfo constructor throws and the catch reports it.
    ''' </summary>
    Private Sub recordCancel()

        Try

            Dim userCode As String = Nothing
            Dim fldRootPath As String = Nothing
            Dim single_file As System.IO.FileInfo
            Dim single_file1 As System.IO.FileInfo
            Dim single_file2 As System.IO.FileInfo
            Dim sDirectory As System.IO.DirectoryInfo
            Select Case trnType


                Case "60"   'User Maintenance

                    ' User rows are keyed by the encrypted user ID, so the typed ID is encrypted
                    ' before matching fldGroup. The fldValue found is decrypted on the next line
                    ' to get the plain code. If no row matches, FirstOrDefault gives Nothing and
                    ' the indexer throws into the catch.
                    userCode = tableUser.Select("fldGroup = '" & _talderexCrypt.EncryptData(userID.Text) & "'").FirstOrDefault()("fldValue").ToString()      ' Get User Code for Grouping
                    userCode = _talderexCrypt.DecryptData(userCode)
                    ' The root folder is the client path from the initialize list with a fixed
                    ' subfolder appended. Case 61 below builds its path the same way but uses a
                    ' different subfolder.
                    fldRootPath = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath") & "\01660"

                Case "61"   'Category Menu Maintenance

                    userCode = CStr(talderexGV.talderexListObject(fileList, "=", "Value", userID.Text))     ' Get User Code for Grouping
                    fldRootPath = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath") & "\02660"

            End Select
            'Get Files from Directory to be deleted

            sDirectory = New System.IO.DirectoryInfo(fldRootPath)
            ' GetFiles throws if this folder does not exist, which skips every later step,
            ' including the table delete and clearFields.
            For Each single_file In sDirectory.GetFiles
                ' The file text is lower-cased before the Contains test, so only a lower-case part
                ' of userCode can match it.
                If single_file.ToString.ToLower.Contains(userCode) Then
                    single_file.Delete()
                End If
            Next
            ' Only the all-upper and all-lower forms of the token are replaced. A mixed-case form
            ' is left as it is, and the search then repeats on the same folder.
            fldRootPath = fldRootPath.Replace("TALDEREX", "XML").Replace("talderex", "xml")


            ' Unlike the first folder, this one is checked for existence first, so a missing XML
            ' folder is simply skipped.
            If System.IO.Directory.Exists(fldRootPath) Then

                sDirectory = New System.IO.DirectoryInfo(fldRootPath)
                For Each single_file1 In sDirectory.GetFiles
                    If single_file1.ToString.ToLower.Contains(userCode) Then
                        single_file1.Delete()
                    End If
                Next
            End If

            Select Case trnType

                Case "60"   'User Maintenance
                    ' An empty clientPath skips this third folder.
                    If clientPath.Length > 0 Then
                        sDirectory = New System.IO.DirectoryInfo(clientPath)
                        For Each single_file2 In sDirectory.GetFiles
                            If single_file2.ToString.ToLower.Contains(userCode) Then
                                single_file2.Delete()
                            End If
                        Next
                    End If

                    ' Delete record in Table
                    ra = talderexDbsTool.talderexExecuteSQL("DELETE FROM `" & talderexGV.talderexDatabaseName("talderex") & "`.`" &
                                                  talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0043", "UserManage", "TableUser") & "` " &   'Get UserManage Table
                                                  "WHERE fldGroup = '" & _talderexCrypt.EncryptData(userID.Text) & "'")

                Case "61"   'Category Menu Maintenance
                    ' fileList is then saved whole to filePath through talderexStreamWrite.
                    Dim idx As Integer = talderexGV.talderexListObject(fileList, "-", "list", userID.Text)
                    renriZa.talderexRAFiles.talderexStreamWrite(filePath, fileList)
            End Select
            ' Resetting the form here means a failed step above, which jumps to the catch, leaves
            ' the fields as they were.
            clearFields()
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Runs validateSavePassword first and writes the new password only when it returns yes. In the
    ''' statement, both the encrypted password and the encrypted user ID have backslashes doubled
    ''' and then quotes doubled, so they sit inside single-quoted MySQL literals. The new password
    ''' is trimmed before encryption.
    ''' </summary>
    Private Sub passwordUpdate()
        Try
            Dim message As String
            message = validateSavePassword()
            If message.ToLower = "yes" Then
                ra = talderexDbsTool.talderexExecuteSQL("UPDATE `" _
                                                        & talderexGV.talderexDatabaseName("talderex") & "`.`" _
                                                        & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0043", "UserManage", "TableUser") & "` " _
                                                        & "SET fldId = '" & _talderexCrypt.EncryptData(userPW.Text.Trim).Replace("\", "\\").Replace("'", "''") & "' " _
                                                        & "WHERE fldGroup = '" & _talderexCrypt.EncryptData(userID.Text).Replace("\", "\\").Replace("'", "''") & "'")
                ' In this path saveMessage shows the password-changed text when trnType is 62.
                saveMessage()
                ep1.SetError(btnSubmit, "")
            Else
                ' Any other return value is shown as the error. This includes "NO", which comes
                ' back when validation threw partway through.
                ep1.SetError(btnSubmit, message)
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and each later check runs only while the result is still "NO".
    ''' The first failing check therefore decides the message. For example, an empty current
    ''' password returns "Enter Current Password" without touching the database. "YES" is returned
    ''' only when every check passes.
    ''' </summary>
    Public Function validateSavePassword() As String

        validateSavePassword = "NO"

        Try

            If userID.Text.Length = 0 Then
                validateSavePassword = "Enter User ID"
                Return validateSavePassword
            End If

            If validateSavePassword = "NO" Then
                If userOPW.Text.Length = 0 Then
                    validateSavePassword = "Enter Current Password"
                End If
            End If

            If validateSavePassword = "NO" Then
                Dim dbs As String = talderexGV.talderexDatabaseName("talderex") & "." & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0043", "UserManage", "TableUser")
                Dim id As String = talderexDbsTool.talderexScalarDataValue("fldid", talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0043", "UserManage", "TableUser"), "fldgroup = '" & _talderexCrypt.EncryptData(userID.Text).Replace("\", "\\").Replace("'", "''") & "'")
                ' The stored fldid for this user is decrypted and compared with the current
                ' password exactly as typed, with no trimming.
                If userOPW.Text <> _talderexCrypt.DecryptData(id) Then
                    validateSavePassword = "UserId and Password do not match"
                End If
            End If

            If validateSavePassword = "NO" Then
                If userPW.Text.Length = 0 Then
                    validateSavePassword = "Enter New Password"
                End If
            End If

            If validateSavePassword = "NO" Then
                If userRPW.Text.Length = 0 Then
                    validateSavePassword = "Enter Reconfirm Password"
                End If
            End If

            If validateSavePassword = "NO" Then
                ' The new and reconfirm entries must match exactly; both were already known to be
                ' non-empty.
                If userPW.Text <> userRPW.Text Then
                    validateSavePassword = "Passwords do not match"
                End If
            End If

            If validateSavePassword = "NO" Then
                validateSavePassword = "YES"
            End If

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Type 62 sets the label directly and leaves messageType empty, so the link-action switch
    ''' below is skipped. For types 60 and 61 the text depends on linkAction. For example, type 61
    ''' with "Cancel" gives "Category Deleted!".
    ''' </summary>
    Private Sub saveMessage()

        Try

            Dim messageType As String = String.Empty

            Select Case trnType

                Case "60"   'User Maintenance
                    messageType = "User"

                Case "61"   'Category Menu Maintenance
                    messageType = "Category"

                Case "62"   'Change Password
                    lblSaveMessage.Text = "User Password Changed!"

            End Select

            If messageType.Length > 0 Then
                Select Case linkAction.ToLower
                    Case "create"
                        ' The create text starts with a space, unlike the other two.
                        lblSaveMessage.Text = " New " & messageType & " Created!"

                    Case "edit"
                        lblSaveMessage.Text = messageType & " Details Updated!"

                    Case "cancel"
                        lblSaveMessage.Text = messageType & " Deleted!"

                End Select
            End If

            ' With an unmatched linkAction the label keeps its previous text but is still made
            ' visible.
            lblSaveMessage.Visible = True

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Turns one tree node and, depth first, all its children into talderexRAFiles items. A parent
    ''' is added before its children. Each item goes to detailList or masterList. The node Tag needs
    ''' at least five ";" fields; fewer makes the indexing throw, and this node and its children are
    ''' then skipped.
    ''' </summary>
    Private Sub SaveMenuRecursive(ByVal sNode As System.Windows.Forms.TreeNode)
        Try
            Dim nItem As renriZa.talderexRAFiles = New renriZa.talderexRAFiles
            Dim sFields() As String = Nothing
            Dim sData() As String
            Dim iCnt As Integer

            'Data (Tag) in Node
            '0661=f;0001=f;0101=UserMaintenance;UserAdministration;Enable

            sFields = sNode.Tag.Split(";")

            nItem.fldGroup = sFields(0).ToString
            nItem.fldType = sFields(1).ToString
            nItem.fldId = sFields(2).ToString
            nItem.fldDescription = sFields(3).ToString

            ' The fifth field is split on commas. The first part becomes the value, and the node's
            ' check box decides the Enable or Disable state.
            sData = sFields(4).ToString.Split(",")
            nItem.fldValue = sData(0).ToString


            ' If a second part exists it is replaced by the check state and the rest are appended
            ' unchanged. Otherwise the state is appended. For example, "X,Enable,Y" on an
            ' unchecked node gives "X,Disable,Y".
            If sData.Count > 1 Then
                If sNode.Checked Then
                    sData(1) = "Enable"
                Else
                    sData(1) = "Disable"
                End If

                For iCnt = 1 To sData.Count - 1
                    nItem.fldValue &= "," & sData(iCnt).ToString
                Next
            Else
                If sNode.Checked Then
                    nItem.fldValue &= ",Enable"
                Else
                    nItem.fldValue &= ",Disable"
                End If
            End If

            'Master and Detail
            If Val(Trim(sData(0).ToString()).Substring(6)) > 0 Then
                ' The characters from position 6 on are read as a number. A value of ABCDEF03
                ' gives 3, so the item is a detail; ABCDEF00 gives 0, so it is a master. A trimmed
                ' value shorter than 6 characters throws.
                detailList.Add(nItem)
            Else
                masterList.Add(nItem)
            End If

            For Each cNode As System.Windows.Forms.TreeNode In sNode.Nodes
                SaveMenuRecursive(cNode)
            Next
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

#End Region

#Region "Button Events"

    ''' <summary>
    ''' Each of the three action links marks itself visited and records linkAction, which
    ''' saveMessage, cmbCategory and the advanced link read. It then resets the form.
    ''' </summary>
    Private Sub linklblCreate_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linklblCreate.LinkClicked

        Try
            linkLblVisited(linklblCreate)
            linkAction = "Create"
            clearFields()

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    Private Sub linklblEdit_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linklblEdit.LinkClicked
        Try
            linkLblVisited(linklblEdit)
            linkAction = "Edit"
            clearFields()
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    Private Sub linklblCancel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linklblCancel.LinkClicked
        Try
            linkLblVisited(linklblCancel)
            linkAction = "Cancel"
            clearFields()
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' All LinkLabels in pnlMenu are cleared first, so only the clicked link shows as visited. The
    ''' property is set on Object through late binding.
    ''' </summary>
    Private Sub linkLblVisited(ByVal linkName As System.Windows.Forms.LinkLabel)
        Try
            For Each o As Object In pnlMenu.Controls
                If o.GetType Is GetType(System.Windows.Forms.LinkLabel) Then
                    o.LinkVisited = False
                End If
            Next
            linkName.LinkVisited = True
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Fills lstUsers for the current type and hides the administrator, supervisor and user entries
    ''' in any letter case. For type 60 the list shows decrypted fldGroup values. The tableUser
    ''' loaded here is the same table that recordCancel searches.
    ''' </summary>
    Private Sub lnklblUserlist_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linklblUserlist.LinkClicked
        Try
            Dim fldRootPath As String
            Dim fldMsgID As String
            Dim fldNewName As String
            Dim items As renriZa.talderexRAFiles

            lstUsers.Items.Clear()
            Select Case trnType

                Case "60"    'User Maintenance
                    fldRootPath = talderexGV.talderexDatabaseName("talderex") & "." & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0043", "UserManage", "TableUser")
                    tableUser = talderexDbsTool.GetListTable("SELECT * FROM " & fldRootPath, 1, False)
                    If Not tableUser Is Nothing AndAlso tableUser.Rows.Count > 0 Then
                        For Each row As System.Data.DataRow In tableUser.Rows
                            fldMsgID = _talderexCrypt.DecryptData(row("fldGroup"))
                            Select Case fldMsgID.ToLower
                                Case "administrator", "supervisor", "user"  ' users to be hidden
                                    Continue For
                            End Select
                            lstUsers.Items.Add(fldMsgID)
                        Next
                    End If

                Case "61"   'Category Menu Maintenance
                    For Each items In fileList
                        fldNewName = items.fldGroup.ToLower
                        Select Case fldNewName
                            Case "administrator", "supervisor", "user"
                                Continue For
                        End Select
                        ' Type 61 adds fldGroup in its original case; only the hiding check uses
                        ' the lower-cased copy.
                        lstUsers.Items.Add(items.fldGroup)
                    Next

            End Select
            lstUsers.Visible = True

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The order matters. Edit mode runs clearFields, which empties userID, so the selected name
    ''' has to be set afterwards. A simulated Enter then loads that user.
    ''' </summary>
    Private Sub lstUsers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstUsers.DoubleClick
        Try
            linklblEdit_LinkClicked(Nothing, Nothing)
            userID.Text = lstUsers.SelectedItem
            userID_KeyDown(Nothing, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Enter))
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' All panels are hidden and then only pnlSetup is shown again, so the form always restarts at
    ''' the setup step.
    ''' </summary>
    Private Sub clearFields()
        Try
            ep1.Clear()
            pnlSetup.Visible = False
            pnlSave.Visible = False
            pnlUserDetails.Visible = False
            pnlUserprivilege.Visible = False
            pnlMenuTree.Visible = False
            userID.Clear()

            Select Case trnType
                Case "60"       'Clear User Maintenance
                    ' Setting the index to -1 raises cmbCategory_SelectedIndexChanged, whose index
                    ' check makes that call do nothing.
                    cmbCategory.SelectedIndex = -1
                Case "61"       'Clear Category Menu Maintenance
                    rbUser.Checked = False
                    rbSuper.Checked = False
                    rbAdmin.Checked = False
            End Select

            userPW.Text = ""
            userRPW.Text = ""
            userOPW.Text = ""
            employeeID.Text = ""
            employeeName.Text = ""
            lblSaveMessage.Visible = False

            pnlSetup.Visible = True
            userID.Focus()

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub linklblAdvanced_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linklblAdvanced.LinkClicked
        Try
            ' For type 61 in edit or cancel mode, the radio buttons are refreshed before the menu
            ' tree is shown.
            If trnType = "61" And Not linkAction.ToLower = "create" Then
                rbCheckedStatus()
            End If
            pnlMenuTree.Visible = True
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub cmbCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCategory.SelectedIndexChanged
        Try
            ' The event is ignored when no action is chosen, in cancel mode, or with no selection.
            ' "And" evaluates both sides here, unlike AndAlso.
            If linkAction.Length > 0 AndAlso Not linkAction.ToLower = "Cancel".ToLower _
                And cmbCategory.SelectedIndex >= 0 Then
                Select Case cmbCategory.SelectedIndex
                    ' The first three entries get a "Category" prefix. If the text at index 0 were
                    ' Admin, the menu name would be CategoryAdmin. Later entries use the combo
                    ' text as it stands.
                    Case 0, 1, 2
                        setMenuList("Category" & cmbCategory.Text)
                        markCheckedMenu("Category" & cmbCategory.Text)
                    Case Else
                        setMenuList(cmbCategory.Text)
                        markCheckedMenu(cmbCategory.Text)
                End Select

            End If

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub cmbCategory_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbCategory.KeyDown
        Try
            talderexGV.moveFocus(e, userID, userPW)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

#End Region

End Class
