Imports renriZa

''' <summary>
''' A Windows form that checks a user's credentials and a product id against a remote service, then
''' either records an activation or collects address details to register a new client.
''' btnUpdate_Click pings the service host, validates the user through cPnl, loads activation
''' details into activateDetail and branches on its sysFlag. For "activatenew" it swaps the upload
''' panel for the address panel, and btnAddress_Click then calls updateAddress, which reads
''' activateDetail, so the update step must run first. Progress text builds up in lblMessage through
''' updateMessage, and each method hands exceptions to talderexErrorHandler.
''' </summary>
Public Class galreniaServiceCentre

    Private WithEvents talderexGV As renriZaVariables
    Private WithEvents cPnl As cPanelClass
    Private sysD As galreniaSystemPara
    Private galreniaIStyle As galreniaInterfaceStyle
    Private mdiFrmCall As String()
    Private userSpec As talderexRAFiles
    Private trnType As String
    Private systemDetail As galreniaActivateItem
    Private activateDetail As galreniaActivateItem

    ''' <summary>
    ''' Callers must pass at least two arguments: a String array first, whose first element becomes
    ''' trnType, and a talderexRAFiles second.
    ''' </summary>
    Public Sub New(ParamArray parString() As Object)
        ' This call is required by the designer.
        Try
            talderexGV = New renriZaVariables
            cPnl = New cPanelClass
            sysD = New galreniaSystemPara
            galreniaIStyle = New galreniaInterfaceStyle
            mdiFrmCall = parString(0)
            userSpec = DirectCast((parString(1)), talderexRAFiles)
            trnType = mdiFrmCall(0)
            InitializeComponent()
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            Dim userDetail As String
            ' The button stays disabled after this handler ends; only initializeUpload enables it
            ' again.
            btnUpdate.Enabled = False

            lblMessage.Text = ""

            ' The host to ping is looked up in the version list by these keys; if it does not
            ' answer, no credential or product check runs.
            If My.Computer.Network.Ping(talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "ServiceCentre", "ReachHost", "", "")) = True Then
                updateMessage("Preparing Client Update ................")
                userDetail = cPnl.galreniaUserDetail(txtUserName.Text)

                ' userDetail is comma separated: field 1 must equal the typed password and field 2
                ' must read "activate" in any case, so "x,secret,Activate" passes for password
                ' "secret".
                If userDetail.Split(",")(1) = txtPassWord.Text Then
                    If userDetail.Split(",")(2).ToLower = "activate" Then
                        updateMessage("Verifying Files ................")

                        activateDetail = cPnl.galreniaActivateDetails(txtUploadProductId.Text, False)

                        ' The product number returned by the lookup must match the typed id
                        ' exactly, or the configuration is rejected.
                        If activateDetail.prodNo = txtUploadProductId.Text Then
                            If activateDetail.sysFlag.ToLower = "activate" Or activateDetail.sysFlag.ToLower = "activatenew" Then

                                ' An "activate" flag is recorded at once with no client details
                                ' (Nothing), while "activatenew" needs the address form first.
                                If activateDetail.sysFlag.ToLower = "activate" Then
                                    If cPnl.initActivateCount(txtUploadProductId.Text, txtUserName.Text, activateDetail.sysFlag, Nothing) Then
                                        updateMessage("Registered Client ................")
                                        updateMessage("Successfully Uploaded. ................")
                                    Else
                                        updateMessage("Unable to upload. ................")
                                    End If
                                Else
                                    updateMessage("Client not registered................")
                                    pnlUpload.Visible = False
                                    pnlAddress.Visible = True
                                    btnAddress.Enabled = True
                                End If
                            Else
                                updateMessage("Invalid Configuration ................")
                            End If
                        Else
                            updateMessage("Invalid Configuration ................")
                        End If
                    Else
                        updateMessage("Invalid Privilege ................")
                    End If
                Else
                    updateMessage("Invalid User ................")
                End If
            Else
                updateMessage("Cannot Connect ................")
            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub btnAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddress.Click
        Try
            btnAddress.Enabled = False

            ' updateAddress reports its own progress too, so a success adds two messages to the
            ' label.
            If updateAddress() Then
                updateMessage("Successfully Registerd.................")
            Else
                updateMessage("Registration Failed.................")
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Public Function updateAddress() As Boolean

        updateAddress = False

        Try
            ' Seven entries are added in a fixed order: company name, address, person in charge,
            ' three contact numbers, then e-mail.
            Dim clientDetail As New List(Of String)
            updateMessage("Updating client detail................")
            clientDetail.Add(txtCompName.Text)
            clientDetail.Add(txtCompAddress.Text)
            clientDetail.Add(txtIncharge.Text)
            clientDetail.Add(txtContactNo1.Text)
            clientDetail.Add(txtContactNo2.Text)
            clientDetail.Add(txtContactNo3.Text)
            clientDetail.Add(txteMailId.Text)

            ' The same call as the plain activation, but with the client detail list and the flag
            ' kept from btnUpdate_Click.
            If cPnl.initActivateCount(txtUploadProductId.Text, txtUserName.Text, activateDetail.sysFlag, clientDetail) Then
                updateAddress = True
                pnlAddress.Visible = False
                updateMessage("New Client Registered................")
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
            ' Returns False unless the registration call had already succeeded before the
            ' exception.
            Return updateAddress
        Finally

        End Try
    End Function


#Region "SysControls"

    Private Sub initializeUpload()
        Try
            btnUpdate.Enabled = True

            pnlHeading.Visible = True
            pnlMessage.Visible = True
            pnlUpload.Visible = True

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try

    End Sub
    Private Sub updateMessage(ByVal txtMessage As String)
        Try
            ' Each message goes on a new line, so after the label is cleared the first message
            ' starts below an empty line.
            lblMessage.Text = (lblMessage.Text) & vbNewLine & txtMessage
            ' Refresh repaints the label at once, because the click handler keeps the UI thread
            ' busy until it finishes.
            lblMessage.Refresh()
        Catch ex As Exception
            talderexErrorHandler(ex)

        End Try
    End Sub
#End Region

#Region "SysControlEvent"

    Private Sub LLblUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LLblUpload.Click
        Try
            ' Clicking the link reveals the upload panels and enables the update button.
            initializeUpload()
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub LLblUpload_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LLblUpload.LinkClicked
        Try
            e.Link.Visited = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try

    End Sub
#End Region

End Class
