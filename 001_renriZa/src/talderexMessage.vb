''' <summary>
''' The main window's input dialog, opened as New talderexMessage({kind, menuKey}) with kind
''' "Index" (posting: the partition index, offered as the last partition), "BackUp" (mode
''' ENCRYPT / SECURE / DUMP and the backup folder) or "Login" (user ID and password, checked against
''' mlistUsers). OK closes with DialogResult.Yes and leaves the answer in talderexMsgString: for
''' Index {index}, for BackUp {mode, folder}, for Login the user record's {group, type, id,
''' description, value}.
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
                    ' The user ID and the password must both match a record of the user list exactly.
                    Dim userRecord As talderexRAFiles = renriZaVariables.mlistUsers.Where(Function(u) u.fldGroup = txtUserId.Text.Trim AndAlso u.fldId = txtPassword.Text).FirstOrDefault
                    If userRecord Is Nothing Then
                        lblMessage.Text = "UserId and Password do not match"
                        Exit Sub
                    End If
                    talderexMsgString = New String() {userRecord.fldGroup, userRecord.fldType, userRecord.fldId, userRecord.fldDescription, userRecord.fldValue}
            End Select
            Me.DialogResult = DialogResult.Yes
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

End Class
