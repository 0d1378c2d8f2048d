Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class talderexSetup
    Inherits System.Windows.Forms.Form

#Region "Variable Declaration"
#End Region
#Region "Fixed Values"

#End Region
#Region "Category Management"

    ''' <summary>
    ''' Appends every group name from categoryList to cmbCategory except the three built-in groups.
    ''' The comparison is on the lower-cased name, so "Administrator" and "SUPERVISOR" are skipped
    ''' just like "user".
    ''' </summary>
    Private Sub updateCategoryList()
        Try
            For Each item As String In From n In categoryList Select n.fldGroup
                Select Case item.ToLower
                    Case "administrator", "supervisor", "user"
                    Case Else
                        cmbCategory.Items.Add(item)
                End Select
            Next
        Catch ex As Exception
            ' Failures go to the shared error handler instead of propagating; every method in this
            ' class follows the same pattern.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub
#End Region
#Region "Menu Navigation"

    Private Sub menuTree_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles menuTree.AfterCheck
        Try
            ' Setting Checked from code raises AfterCheck again with Action Unknown. Ignoring that
            ' action stops the cascades below from re-entering this handler for every node they
            ' touch.
            If Not e.Action = TreeViewAction.Unknown Then
                If e.Node.Nodes.Count > 0 Then
                    Me.CheckAllChildNodes(e.Node, e.Node.Checked)

                End If
                ' A root node has no parent, and CheckAllParentNodes reads the parent's properties
                ' at once, so it must only be called on a child node.
                If Not e.Node.Parent Is Nothing Then
                    Me.CheckAllParentNodes(e.Node, e.Node.Checked)
                End If
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives every descendant the same state, depth first, so ticking a heading ticks all items
    ''' beneath it at any depth.
    ''' </summary>
    Private Sub CheckAllChildNodes(ByVal treeNode As TreeNode, ByVal nodeChecked As Boolean)
        Try
            For Each node As TreeNode In treeNode.Nodes
                node.Checked = nodeChecked
                If node.Nodes.Count > 0 Then
                    ' If the current node has child nodes, call the CheckAllChildNodes method recursively.
                    Me.CheckAllChildNodes(node, nodeChecked)
                End If
            Next
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks up one level per call until it reaches a root, whose Parent is Nothing.
    ''' </summary>
    Private Sub CheckAllParentNodes(ByVal treeNode As TreeNode, ByVal nodeChecked As Boolean)
        Try
            Dim parentNode As TreeNode = treeNode.Parent
            ' Only a tick travels upward: ticking a leaf two levels deep ticks its parent and
            ' grandparent, while unticking it leaves every ancestor as it was.
            If nodeChecked Then parentNode.Checked = nodeChecked
            If Not (parentNode.Parent Is Nothing) Then
                Me.CheckAllParentNodes(parentNode, nodeChecked)
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Routes a submit by two form-level values: when linkAction is "create" or "edit" (in any
    ''' case), trnType "60" saves a user, "61" a category and "62" a password. When linkAction is
    ''' "cancel", recordCancel runs. Any other pair does nothing but the list refresh below.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Try
            Select Case linkAction.ToLower
                Case "create", "edit"
                    Select Case trnType
                        Case "60"
                            userUpdate()
                        Case "61"
                            categoryUpdate()
                        Case "62"
                            passwordUpdate()
                    End Select
                Case "cancel"
                    recordCancel()
            End Select
            ' Refreshes the visible user list by calling its link handler directly with Nothing
            ' for both arguments, so that handler must not read sender or e.
            If lstUsers.Visible Then lnklblUserlist_LinkClicked(Nothing, Nothing)

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            clearFields()
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub


#Region "User Management"
    ''' <summary>
    ''' Saves a user: it validates, upserts an encrypted row into the user table, then rebuilds the
    ''' user's menu lists from the tree. Those lists are written as per-user files, with a before
    ''' and an after copy of each.
    ''' </summary>
    Private Sub userUpdate()
        Try
            Dim talderexInteger As Integer = 0
            Dim sMessage As String = validateSaveUser()
            ' validateSaveUser returns "YES" on success and otherwise the message to show, which
            ' may be empty.
            If sMessage.ToLower = "yes" Then
                Dim talderexType As String
                Dim talderexRecord As New renriZa.talderexRAFiles()
                ' Each of the five stored fields is encrypted. Later lookups in tableUser compare
                ' against encrypted text, so they need EncryptData to give the same output for the
                ' same input.
                talderexRecord.fldGroup = _talderexCrypt.EncryptData(userID.Text.Trim)
                talderexType = talderexGV.talderexListObject(categoryList, "=", "Type", cmbCategory.Text, "", "", "", "")
                ' Stores the category name and its Type from categoryList joined by a comma, and
                ' encrypts them as one value.
                talderexRecord.fldType = _talderexCrypt.EncryptData(cmbCategory.Text.Trim & "," & talderexType)
                talderexRecord.fldId = _talderexCrypt.EncryptData(userPW.Text.Trim)
                talderexRecord.fldDescription = _talderexCrypt.EncryptData(employeeID.Text.Trim)
                Dim talderexNumber As String = ""
                If linkAction.ToLower = "Create".ToLower Then
                    ' A new user's file-name stamp is the current time as 12 digits, two each for
                    ' year, month, day, hour, minute and second.
                    talderexNumber = Now.ToString("yyMMddHHmmss")
                    talderexRecord.fldValue = _talderexCrypt.EncryptData(talderexNumber)
                Else
                    ' An edit keeps the stamp already stored for this encrypted user ID, so the
                    ' same file set is rewritten.
                    talderexRecord.fldValue = tableUser.Select("fldGroup = '" & talderexRecord.fldGroup & "'").FirstOrDefault.Item("fldValue").ToString
                End If
                With talderexRecord
                    ' The database and table names come from configuration. ON DUPLICATE KEY
                    ' UPDATE lets create and edit share one statement: when the key already
                    ' exists, the other four columns are overwritten instead of a second row being
                    ' added.
                    talderexInteger = talderexDbsTool.talderexExecuteSQL("INSERT INTO `" & talderexGV.talderexDatabaseName("talderex", False, "") & "`.`" &
                        talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0043", "UserManage", "TableUser", "", "") & "` " &
                    "(`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES " &
                        "('" & MySqlHelper.EscapeString(.fldGroup) & "', " &
                        "'" & MySqlHelper.EscapeString(.fldType) & "', " &
                        "'" & MySqlHelper.EscapeString(.fldId) & "', " &
                        "'" & MySqlHelper.EscapeString(.fldDescription) & "', " &
                        "'" & MySqlHelper.EscapeString(.fldValue) & "') " &
                    "ON DUPLICATE KEY UPDATE `fldtype` = '" & MySqlHelper.EscapeString(.fldType) & "', " &
                        "`fldid` = '" & MySqlHelper.EscapeString(.fldId) & "', " &
                        "`flddescription` = '" & MySqlHelper.EscapeString(.fldDescription) & "', " &
                        "`fldvalue` = '" & MySqlHelper.EscapeString(.fldValue) & "'", 0, False)
                End With
                ' Both lists are emptied first because the recursive walk over each root of
                ' menuTree refills them. Without this, entries from an earlier save would be
                ' written again.
                masterList.Clear()
                detailList.Clear()
                If menuTree.Nodes.Count > 0 Then
                    For Each node As TreeNode In menuTree.Nodes
                        SaveMenuRecursive(node)
                    Next
                End If
                ' The main window hangs a menu's items under their headings (the menu list's rows
                ' whose group is their description, read as ExpandMenuOptions reads the list): the
                ' user's file carries those of its ticked items.
                Dim menuFile As String = If(clientPath.Length > 0, talderexGV.talderexFileName("menulisttml", 1, 2, "XML", clientPath), talderexGV.talderexFileName("menulist", 1, 2, "", ""))
                ' Adds each heading row (group equal to description) whose group and id match a
                ' masterList entry enabled by its second comma field. For example, a heading with
                ' group "Sales" and id "Reports" is added when an entry has group "Sales", type
                ' "Reports" and value "x,Enable". Every masterList value must contain a comma.
                masterList.AddRange(renriZa.talderexRAFiles.talderexStreamRead(menuFile).Where(Function(h) h.fldGroup = h.fldDescription AndAlso
                    masterList.Any(Function(m) m.fldGroup = h.fldGroup AndAlso m.fldType = h.fldId AndAlso m.fldValue.Split(","c)(1) = "Enable")))
                Dim folderPath As String
                Dim filePath As String
                Dim fileName As String
                Dim fileNext As String
                ' The base folder is the client path held in the initialization list; nothing is
                ' written when that folder does not exist.
                folderPath = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath", "", "", "")
                fileName = _talderexCrypt.DecryptData(talderexRecord.fldValue)
                If Directory.Exists(folderPath) Then
                    ' Per-user files live in the "01660" subfolder, which is created on first use.
                    folderPath = folderPath & "\01660"
                    If Not Directory.Exists(folderPath) Then Directory.CreateDirectory(folderPath)
                    filePath = folderPath & "\" & fileName & "_1.TALDEREX" : fileNext = folderPath & "\" & fileName & "_B1.TALDEREX"
                    ' Before overwriting on an edit, the old _1 file is kept as _B1. On create the
                    ' file does not exist yet, and CopyFile would throw on a missing source.
                    If linkAction.ToLower <> "Create".ToLower Then My.Computer.FileSystem.CopyFile(filePath, fileNext, True)
                    renriZa.talderexRAFiles.talderexStreamWrite(filePath, masterList)
                    ' When the stream setting is "XML", the same list is also written under an XML
                    ' name derived by replacing the extension text in the path.
                    If renriZa.renriZaVariables.galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                        filePath = filePath.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                        fileNext = fileNext.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                        If linkAction.ToLower <> "Create".ToLower Then My.Computer.FileSystem.CopyFile(filePath, fileNext, True)
                        renriZa.talderexRAFiles.talderexStreamWrite(filePath, masterList)
                    End If
                    fileNext = folderPath & "\" & fileName & "_A1.TALDEREX"
                    ' After writing, _1 is copied to _A1, so each save leaves a before (_B) and
                    ' after (_A) copy beside the live file.
                    My.Computer.FileSystem.CopyFile(folderPath & "\" & fileName & "_1.TALDEREX", fileNext, True)
                    If renriZa.renriZaVariables.galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                        fileNext = fileNext.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                        ' In XML mode filePath now points at the XML _1 file, so this copies the
                        ' XML data to its own _A1 name.
                        My.Computer.FileSystem.CopyFile(filePath, fileNext, True)
                    End If
                    ' The detail list repeats the same backup, write and snapshot sequence under
                    ' the _2, _B2 and _A2 names.
                    filePath = folderPath & "\" & fileName & "_2.TALDEREX" : fileNext = folderPath & "\" & fileName & "_B2.TALDEREX"
                    If linkAction.ToLower <> "Create".ToLower Then My.Computer.FileSystem.CopyFile(filePath, fileNext, True)
                    renriZa.talderexRAFiles.talderexStreamWrite(filePath, detailList)
                    If renriZa.renriZaVariables.galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                        filePath = filePath.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                        fileNext = fileNext.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                        If linkAction.ToLower <> "Create".ToLower Then My.Computer.FileSystem.CopyFile(filePath, fileNext, True)
                        renriZa.talderexRAFiles.talderexStreamWrite(filePath, detailList)
                    End If
                    fileNext = folderPath & "\" & fileName & "_A2.TALDEREX"
                    My.Computer.FileSystem.CopyFile(folderPath & "\" & fileName & "_2.TALDEREX", fileNext, True)
                    If renriZa.renriZaVariables.galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                        fileNext = fileNext.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                        My.Computer.FileSystem.CopyFile(filePath, fileNext, True)
                    End If

                    ' With a client path configured, the same two lists are also written there
                    ' under .XML names, with the same _B and _A copies.
                    If clientPath.Length > 0 Then
                        folderPath = clientPath
                        If Not Directory.Exists(folderPath) Then Directory.CreateDirectory(folderPath)
                        filePath = folderPath & "\" & fileName & "_1.XML" : fileNext = folderPath & "\" & fileName & "_B1.XML"
                        If linkAction.ToLower <> "Create".ToLower Then My.Computer.FileSystem.CopyFile(filePath, fileNext, True)
                        renriZa.talderexRAFiles.talderexStreamWrite(filePath, masterList)
                        fileNext = folderPath & "\" & fileName & "_A1.XML"
                        My.Computer.FileSystem.CopyFile(filePath, fileNext, True)
                        filePath = folderPath & "\" & fileName & "_2.XML" : fileNext = folderPath & "\" & fileName & "_B2.XML"
                        If linkAction.ToLower <> "Create".ToLower Then My.Computer.FileSystem.CopyFile(filePath, fileNext, True)
                        renriZa.talderexRAFiles.talderexStreamWrite(filePath, detailList)
                        fileNext = folderPath & "\" & fileName & "_A2.XML"
                        My.Computer.FileSystem.CopyFile(filePath, fileNext, True)
                    End If
                Else
                    ' No files are written in this case; the message is attached to the submit
                    ' button.
                    ep1.SetError(btnSubmit, "Verify Client Path")
                End If
                saveMessage()
                ep1.SetError(btnSubmit, "")
            Else
                ' When the employee check fails, the message is empty, so no error shows here.
                ' That check is given lblEmployee, whose error is cleared at the start of
                ' validation.
                ep1.SetError(btnSubmit, sMessage)
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order, and each one runs only while the result is still "NO", so
    ''' only the first failure's message is returned. A result still "NO" at the end becomes "YES".
    ''' </summary>
    Public Function validateSaveUser() As String
        validateSaveUser = "NO"
        ' The employee label's error lives on the parent MDI form's provider and is cleared before
        ' each attempt.
        renriZa.renriZaVariables.mdiParentForm.ep1.SetError(lblEmployee, "")
        Try
            If validateSaveUser = "NO" Then
                If userID.Text.Length = 0 Then validateSaveUser = "Enter User ID"
            End If
            If validateSaveUser = "NO" Then
                If userPW.Text.Length = 0 Then validateSaveUser = "Enter Password"
            End If
            If validateSaveUser = "NO" Then
                If userRPW.Text.Length = 0 Then validateSaveUser = "Enter Reconfirm Password"
            End If
            If validateSaveUser = "NO" Then
                ' The comparison is exact and untrimmed, so "abc " and "abc" do not match even
                ' though the save trims both.
                If userPW.Text <> userRPW.Text Then validateSaveUser = "Passwords do not match"
            End If
            If validateSaveUser = "NO" Then
                If employeeID.Text.Length = 0 Then validateSaveUser = "No Valid Employee ID"
            End If
            If validateSaveUser = "NO" Then
                If Not talderexDbsTool.talderexEntryValidate(lblEmployee, employeeID, "ValidId", "03|fldftruser = 'ENABLE' AND mstatus = 'Active'", True) Then validateSaveUser = ""
            End If
            If validateSaveUser = "NO" Then
                Dim FoundRow As DataRow = Nothing
                ' Rejects an employee ID already held by a different user ID. Re-saving your own
                ' user with the same employee ID passes.
                FoundRow = tableUser.Select("fldDescription = '" & _talderexCrypt.EncryptData(employeeID.Text) & "' AND fldGroup <> '" & _talderexCrypt.EncryptData(userID.Text) & "'").FirstOrDefault
                If Not FoundRow Is Nothing Then validateSaveUser = "User exists for this Employee ID"
            End If
            If validateSaveUser = "NO" Then
                Dim talderexKeyRow As DataRow = Nothing
                talderexKeyRow = tableUser.Select("fldGroup = '" & _talderexCrypt.EncryptData(userID.Text) & "'").FirstOrDefault
                ' An unknown ID is accepted outright. A known ID is refused only on create, and on
                ' edit the result stays "NO" and becomes "YES" below.
                If talderexKeyRow Is Nothing Then
                    validateSaveUser = "YES"
                Else
                    If linkAction.ToLower = "create" Then
                        validateSaveUser = "User Exists"
                    End If
                End If
            End If
            If validateSaveUser = "NO" Then validateSaveUser = "YES"
            Return validateSaveUser
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            ' On an exception the value reached so far is returned, possibly "NO", which the
            ' caller shows as a message.
            Return validateSaveUser
        End Try
    End Function

#End Region
#Region "Category Management"
    ''' <summary>
    ''' Saves a category: it appends a plain-text key row to fileList and rewrites that list to the
    ''' form's file. It then writes the tree's menu lists to the "02660" folder, without the backup
    ''' copies that user saves make.
    ''' </summary>
    Private Sub categoryUpdate()
        Try
            Dim sMessage As String = validateSaveCategory()
            If sMessage.ToLower = "yes" Then
                Dim folderPath As String
                Dim filePath As String
                Dim dataNum As Integer
                Dim talderexKey As New renriZa.talderexRAFiles()
                talderexKey.fldGroup = userID.Text.Trim
                Dim TypeVal As String = String.Empty
                ' fldType and fldId both take the caption of the checked privilege button.
                If rbUser.Checked Then TypeVal = rbUser.Text
                If rbSuper.Checked Then TypeVal = rbSuper.Text
                If rbAdmin.Checked Then TypeVal = rbAdmin.Text
                talderexKey.fldType = TypeVal
                talderexKey.fldId = TypeVal
                talderexKey.fldDescription = ""
                Dim fileName As String = ""
                If linkAction.ToLower = "create" Then
                    fileName = Now.ToString("yyMMddHHmmss")
                    ' A new category's file name is "02660" followed by the 12-digit time stamp,
                    ' so it is 17 characters long.
                    talderexKey.fldValue = "02660" & fileName
                Else
                    ' An edit reuses the file name already stored for this category ID.
                    talderexKey.fldValue = talderexGV.talderexListObject(fileList, "=", "Value", userID.Text, "", "", "", "")
                End If
                dataNum = talderexGV.talderexListObject(fileList, "-", "list", userID.Text, "", "", "", "")
                fileList.Add(talderexKey)
                ' Me.filePath is the form-level file for fileList; the local filePath declared
                ' above hides it, so the qualifier is required.
                renriZa.talderexRAFiles.talderexStreamWrite(Me.filePath, fileList)

                masterList.Clear()
                detailList.Clear()

                If menuTree.Nodes.Count > 0 Then
                    For Each node As TreeNode In menuTree.Nodes
                        SaveMenuRecursive(node)
                    Next
                End If

                folderPath = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath", "", "", "")
                If Directory.Exists(folderPath) Then
                    folderPath = folderPath & "\02660"
                    If Not Directory.Exists(folderPath) Then Directory.CreateDirectory(folderPath)
                    ' File names come from the key's stored value, as in "02660" plus the stamp
                    ' plus "_1.TALDEREX".
                    filePath = folderPath & "\" & talderexKey.fldValue & "_1.TALDEREX"
                    renriZa.talderexRAFiles.talderexStreamWrite(filePath, masterList)
                    If renriZa.renriZaVariables.galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                        filePath = filePath.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                        renriZa.talderexRAFiles.talderexStreamWrite(filePath, masterList)
                    End If
                    filePath = folderPath & "\" & talderexKey.fldValue & "_2.TALDEREX"
                    renriZa.talderexRAFiles.talderexStreamWrite(filePath, detailList)
                    If renriZa.renriZaVariables.galreniaDictionary("galreniaStream").ToLower = "XML".ToLower Then
                        filePath = filePath.Replace("TALDEREX", "XML").Replace("talderex", "xml")
                        renriZa.talderexRAFiles.talderexStreamWrite(filePath, detailList)
                    End If
                Else
                    ep1.SetError(btnSubmit, "Verify Client Path")
                End If
                saveMessage()
                ep1.SetError(btnSubmit, "")
            Else
                ep1.SetError(btnSubmit, sMessage)
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Requires a category ID and a checked privilege, and refuses an existing ID on create. It
    ''' returns "YES" or the message to show.
    ''' </summary>
    Public Function validateSaveCategory() As String
        validateSaveCategory = "NO"
        Try
            If userID.Text.Length > 0 Then
                ' Only radio buttons placed directly in pnlUserprivilege are considered.
                Dim rButton As RadioButton = pnlUserprivilege.Controls.OfType(Of RadioButton).FirstOrDefault(Function(r) r.Checked = True)
                If Not rButton Is Nothing Then
                    Dim talderexValue As String = talderexGV.talderexListObject(fileList, "=", "Value", userID.Text, "", "", "", "")
                    ' An empty lookup means the ID is not in fileList yet, so it is accepted for
                    ' both create and edit.
                    If talderexValue.Length = 0 Then
                        validateSaveCategory = "YES"
                    Else
                        If linkAction.ToLower = "create" Then
                            validateSaveCategory = "Category Exists"
                        Else
                            validateSaveCategory = "YES"
                        End If
                    End If
                Else
                    validateSaveCategory = "Select Privilege"
                End If
            Else
                validateSaveCategory = "Enter Category ID"
            End If
            Return validateSaveCategory
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return validateSaveCategory
        End Try
    End Function
#End Region
End Class
