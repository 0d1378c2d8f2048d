''' <summary>
''' The main window's input dialog, opened as New talderexMessage({kind, menuKey}) with kind
''' "Index" (posting: the partition index, offered as the last partition), "BackUp" (mode
''' ENCRYPT / SECURE / DUMP and the backup folder) or "Login" (user ID and password, checked against
''' the users that user setup keeps). OK closes with DialogResult.Yes and leaves the answer in
''' talderexMsgString: for Index {index}, for BackUp {mode, folder}, for Login the user record's
''' {group, type, id, description, value}.
''' </summary>
Public Class talderexMessage

    Private talderexGV As New renriZaVariables
    Private msgType As String = String.Empty
    Public talderexMsgString As String() = {}

    Public Sub New(ByVal ParamArray parString As Object())
        InitializeComponent()
        Try
            msgType = parString(0)
            Me.Text = "InfoPlus" & Space(5) & "║" & Space(5) & parString(1)
            Select Case msgType.ToLower
                Case "Index".ToLower
                    lblFirst.Text = "Partition Index"
                    lblSecond.Visible = False
                    txtIndex.Visible = True
                    txtIndex.Text = renriZaVariables.galreniaDictionary("lastPartition")
                Case "BackUp".ToLower
                    lblFirst.Text = "Backup Mode"
                    lblSecond.Text = "Backup Folder"
                    cmbMode.Visible = True
                    cmbMode.SelectedIndex = 0
                    txtFolder.Visible = True
                    txtFolder.Text = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "BackupPath", "", "", "")
                Case "Login".ToLower
                    lblFirst.Text = "User ID"
                    lblSecond.Text = "Password"
                    txtUserId.Visible = True
                    txtPassword.Visible = True
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Select Case msgType.ToLower
                Case "Index".ToLower
                    talderexMsgString = New String() {txtIndex.Text.Trim}
                Case "BackUp".ToLower
                    talderexMsgString = New String() {cmbMode.Text, txtFolder.Text.Trim}
                Case "Login".ToLower
                    ' The users that user setup keeps (registry 0043 TableUser, encrypted), read and
                    ' matched as user setup reads them: the user ID and the password must both match.
                    Dim crypt As New talderexCrypt(talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "CKValue", "", ""))
                    Dim userRecord As DataRow = New talderexDatabaseTools().GetListTable("SELECT * FROM " & talderexGV.talderexDatabaseName("talderex", False) & "." & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0043", "UserManage", "TableUser", "", ""), 1).Select("fldGroup = '" & crypt.EncryptData(txtUserId.Text.Trim) & "'").FirstOrDefault
                    If userRecord Is Nothing OrElse crypt.DecryptData(userRecord("fldId").ToString) <> txtPassword.Text Then
                        lblMessage.Text = "UserId and Password do not match"
                        Exit Sub
                    End If
                    talderexMsgString = (From field In {"fldGroup", "fldType", "fldId", "fldDescription", "fldValue"} Select crypt.DecryptData(userRecord(field).ToString)).ToArray
            End Select
            Me.DialogResult = DialogResult.Yes
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

End Class
