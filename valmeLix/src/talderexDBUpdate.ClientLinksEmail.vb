' Code for a Windows Forms form that resolves the session's version, client and company into
' galreniaDictionary and the form's labels. It also handles clicks on client-path link labels, and
' can mail the log text either through SmtpClient or by writing SMTP commands directly to a TCP
' socket. defVariables reads and writes the shared galreniaDictionary. The link handler checks
' txtToPath and then either starts the form's BackgroundWorker, shows a confirmation panel or
' opens an option editor. Both mail methods build their message body from rtbLog.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.IO.Path
Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports English_PluralizationService
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Text
Imports System.Net.Sockets
Imports System.Net
Imports renriZa
Imports renriZa.renriZaVariables

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region " Class Level Variables "

#End Region 'END - " Class Level Variables "

#Region " talderexGUI Functions "

    ''' <summary>
    ''' Returns True only when version, client and company id all resolve; every failure path writes
    ''' to rtbLog or goes through talderexErrorHandler and returns False.
    ''' </summary>
    Public Function defVariables() As Boolean
        Dim blnRet As Boolean = False
        Try

            ' These descriptions get the version as it stands before the Select, so for "SC" they
            ' keep "SC" even though versionName is replaced below.
            lnklblStructure_Font_7.AccessibleDescription = galreniaDictionary("versionName")
            lnklblStructure1_Font_7.AccessibleDescription = galreniaDictionary("versionName")

            ' Only "SC" is remapped; the listed codes pass through unchanged, and any other value
            ' logs and exits with blnRet still False.
            Select Case galreniaDictionary("versionName")

                Case "SC" '~~Security
                    ' The type is loaded by reflection and instantiated. fileTOlist reads the
                    ' activation file into a list, and systemLineFromList picks the row for this
                    ' computer's name; the row is late-bound, so clientId must exist at run time.
                    Dim mSecurity As System.Type = talderexGV.galreniaReflection("6517", "activateMethods")
                    Dim mInstance_Membership As Object = Activator.CreateInstance(mSecurity)
                    Dim mFileName_Membership As String = talderexGV.talderexFileName("activate", 2, 2, "talderex", galreniaDictionary("galreniaConfig"))
                    Dim mList_Membership As Object = mSecurity.GetMethod("fileTOlist").Invoke(mInstance_Membership, New Object() {mFileName_Membership})
                    Dim mRow As Object = mSecurity.GetMethod("systemLineFromList").Invoke(mInstance_Membership, New Object() {mList_Membership, My.Computer.Name})

                    ' clientId is semicolon-separated, with field 0 as the client and field 3 as
                    ' the real version; "c1;a;b;TT" gives clientName "c1" and versionName "TT".
                    ' Fewer than four fields throws into the catch, which returns False.
                    galreniaDictionary("clientName") = mRow.clientId.Split(";")(0)
                    galreniaDictionary("versionName") = mRow.clientId.Split(";")(3)

                Case "AM", "CC", "CQ", "DC", "DN", "IT", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                Case Else
                    rtbWrite("Invalid Version", True, True, "rtbLog")
                    Exit Function
            End Select

            '==================================================================
            lblVersion.Text = galreniaDictionary("versionName")
            ' The labels show the values as they are before the text-box overrides further down.
            lblVersion.Tag = galreniaDictionary("versionName")
            lblClient.Text = galreniaDictionary("clientName")
            lblCompany.Text = galreniaDictionary("companyId")

            '~~ search column 
            countInt = CType(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM information_schema.COLUMNS WHERE COLUMN_NAME = 'ipversion' AND TABLE_SCHEMA = '" & MySqlHelper.EscapeString(talderexGV.talderexDatabaseName("talderex", False, "") & "") & "' AND " & "TABLE_NAME = '" & MySqlHelper.EscapeString(CStr(talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0000", "Internal", "TableSettings", "", "")) & "") & "'", False), Integer)

            Dim strIPVersion As String = String.Empty
            Dim strTable As String = String.Empty
            ' ipversion is read only when information_schema reports that column in the settings
            ' table and the table has at least one row; otherwise the label is left blank.
            If countInt > 0 Then
                strTable = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0000", "Internal", "TableSettings", "", "")
                If talderexDbsTool.talderexScalarDataValue("COUNT(*)", strTable, "", False) > 0 Then
                    strIPVersion = talderexDbsTool.talderexScalarDataValue("ipversion", strTable, "", False).ToString
                End If
            End If

            lblIPVersion.Text = strIPVersion

            ' A non-empty text box overrides the dictionary after the labels are set, so the
            ' labels can differ from the values the checks below use.
            If txtClient.TextLength > 0 Then galreniaDictionary("clientName") = txtClient.Text
            If txtVersion.TextLength > 0 Then galreniaDictionary("versionName") = txtVersion.Text
            If txtCompany.TextLength > 0 Then galreniaDictionary("companyId") = txtCompany.Text

            ' The database name comes from the table name's prefix before the first underscore;
            ' for a table "x_y" the prefix "x" goes to talderexDatabaseName, and the result is
            ' joined to "x_y" with a dot.
            If txtCompany.TextLength > 0 Then
                Dim companyTable As String = String.Empty
                companyTable = CType(talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0034", "", "TableDefaults", "", ""), String)
                companyTable = talderexGV.talderexDatabaseName((companyTable.Split("_"c))(0), False, "") & "." & companyTable
                galreniaDictionary("companyName") = CType(talderexDbsTool.talderexScalarDataValue("fldvalue", companyTable, "fldgroup = '0012' AND fldid = '" & MySqlHelper.EscapeString(galreniaDictionary("branchNo") & "") & "' AND flddescription = 'Company Name'", False), String)
            End If

            ' The checks run company, client, version, and the first empty value logs and exits
            ' with False; a missing key or Nothing value throws into the catch instead.
            If galreniaDictionary("companyId").Length = 0 Then
                rtbWrite("Invalid Company Id", True, True, "rtbLog")
                Exit Function
            End If

            If galreniaDictionary("clientName").Length = 0 Then
                rtbWrite("Invalid Client", True, True, "rtbLog")
                Exit Function
            End If

            If galreniaDictionary("versionName").Length = 0 Then
                rtbWrite("Invalid Version", True, True, "rtbLog")
                Exit Function
            End If

            blnRet = True
            Return blnRet
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return blnRet
        End Try
    End Function

#End Region 'END - " talderexGUI Functions "

#Region " LinkLabel Events "

    ''' <summary>
    ''' One handler serves five link labels and branches on the sender's name compared in lower
    ''' case.
    ''' </summary>
    Private Sub lnklblClient_LinkClicked(ByVal sender As System.Object,
                                           ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
    Handles lnklblClientStatus_Font_7.LinkClicked, _
            lnklblClientPath_Font_7.LinkClicked, _
            lnklblClientHost1_Font_7.LinkClicked, _
            lnklblClientHost2_Font_7.LinkClicked, _
            lnklblUpdateFilePath_Font_7.LinkClicked

        Try
            ' The name is cut at the first underscore, so "lnklblClientPath_Font_7" yields
            ' "lnklblClientPath", which is passed to tcSet.
            linkClickedStr = CType(sender, System.Windows.Forms.LinkLabel).Name.Split(New Char() {"_"c})(0)
            tcSet(linkClickedStr) '' linkClickedStr = function clicked


            '===========================================================================

            mdiParentForm.ep1.SetError(lblToPath, "")
            ' The earlier error is cleared first, so a stale message never outlives a corrected
            ' path; exiting here leaves the log untouched.
            If txtToPath.TextLength = 0 Then
                mdiParentForm.ep1.SetError(lblToPath, "Select Client Ralviria Location!")
                txtToPath.Select() 'Let user correct input
                txtToPath.Focus()
                Exit Sub
            End If

            ' The log and subheading are cleared only once a path is present.
            rtbLog.Text = ""
            rtbLog.Refresh()
            lblMessage_SubHead.Text = ""

            ' The update-file link needs txtToPath to name a file, while every other link needs a
            ' folder holding the marker file.
            Select Case sender.Name.ToString.ToLower

                Case "lnklblUpdateFilePath_Font_7".ToLower
                    If Not My.Computer.FileSystem.FileExists(txtToPath.Text) Then
                        mdiParentForm.ep1.SetError(lblToPath, "Verify File!")
                        txtToPath.Select() 'Let user correct input
                        txtToPath.Focus()
                        Exit Sub
                    End If
                Case Else
                    ' Path.Combine gets one already-joined string, so the separator comes from the
                    ' "\" concatenation: "C:\Client" becomes
                    ' "C:\Client\6500B_TALDEREX_TML\ralvirianet.TALDEREX".
                    If Not My.Computer.FileSystem.FileExists(Path.Combine(txtToPath.Text & "\" & "6500B_TALDEREX_TML\ralvirianet.TALDEREX")) Then
                        mdiParentForm.ep1.SetError(lblToPath, "Verify Client Ralviria Location!")
                        txtToPath.Select() 'Let user correct input
                        txtToPath.Focus()
                        Exit Sub
                    End If
            End Select


            Select Case sender.Name.ToString.ToLower

                Case "lnklblClientStatus_Font_7".ToLower 'Client Log

                    ' Nothing from the stream reader means the client's initialize file could not
                    ' be turned into a list.
                    Dim clientFiles As List(Of talderexRAFiles) = talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("initialize", 1, 2, "", txtToPath.Text))
                    If clientFiles Is Nothing Then
                        mdiParentForm.ep1.SetError(lblToPath, "Invalid Client Files!")
                        txtToPath.Select() 'Let user correct input
                        txtToPath.Focus()
                        Exit Sub
                    End If

                    clientCounter = CType(talderexGV.talderexListObject(clientFiles, "=", "Value", "talderexPath", "CounterNo", "", "", ""), String)

                    Dim clientHost = String.Empty
                    Dim clientPort = String.Empty

                    clientHost = talderexGV.talderexListObject(clientFiles, "=", "Value", "talderexDbsHost", "talderexTerminalHost", "", "", "")
                    clientPort = talderexGV.talderexListObject(clientFiles, "=", "Value", "talderexDbsHost", "talderexTerminalPort", "", "", "")

                    ' The databaseHost entries are used only when both terminal values are empty;
                    ' if just one is empty, both are kept as read.
                    If clientHost = String.Empty AndAlso clientPort = String.Empty Then
                        clientHost = talderexGV.talderexListObject(clientFiles, "=", "Value", "databaseHost", "talderexServer", "", "", "")
                        clientPort = talderexGV.talderexListObject(clientFiles, "=", "Value", "databaseHost", "talderexServerPort", "", "", "")
                    End If

                    rtbWrite("Terminal - " & clientCounter, True, True, "rtbLog")
                    rtbWrite("Host - " & clientHost, True, True, "rtbLog")
                    rtbWrite("Port - " & clientPort, True, True, "rtbLog")

                    galreniaDictionary("statusString") = "talderexValidate"

                    bw.WorkerReportsProgress = True
                    ' If the worker is busy, the host details are still logged but nothing starts.
                    ' The argument array holds two empty strings, the client path and the
                    ' procedure folder from mlistInitialize.
                    If Not bw.IsBusy Then
                        Dim strProcedureFolder As String = CType(talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "settingspathRSC", "", "", ""), String)
                        Cursor.Current = Cursors.WaitCursor
                        bw.RunWorkerAsync(New String() {"", "", txtToPath.Text, strProcedureFolder})
                    End If

                Case "lnklblUpdateFilePath_Font_7".ToLower

                    If txtSchema.TextLength = 0 Then
                        mdiParentForm.ep1.SetError(txtSchema, "Enter Path to Update!")
                        txtSchema.Select() 'Let user correct input
                        txtSchema.Focus()

                        Exit Sub
                    End If

                    ' This branch only shows and focuses the confirmation panel; nothing is
                    ' updated here.
                    pnlConfirmation.Visible = True
                    txtConfirm.Select()
                    txtConfirm.Focus()

                Case Else
                    ' The remaining links each open the option editor on one group of the client's
                    ' initialize file at txtToPath.
                    mdiParentForm.optionlist1.BringToFront()
                    mdiParentForm.optionlist1.talderexActiveControl = Nothing

                    Dim fieldListValue As String = String.Empty
                    ' Maps each link to the option group of the client initialize file that
                    ' talderexCustomOptions opens.
                    Select Case sender.Name.ToString.ToLower
                        Case "lnklblClientHost1_Font_7".ToLower
                            fieldListValue = "talderexDbsHost"
                        Case "lnklblClientHost2_Font_7".ToLower
                            fieldListValue = "databaseHost"
                        Case "lnklblClientPath_Font_7".ToLower
                            fieldListValue = "talderexPath"
                    End Select

                    fieldListValue = talderexGV.talderexCustomOptions("clientinitialize", fieldListValue, "", 1, Nothing, txtToPath.Text, "")

            End Select
            Exit Try
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The six settings are read from listVersion under URL/FixTool, and the code below relies on
    ''' their index order: sender, password, admin address, user address, host, port.
    ''' </summary>
    Private Sub sendEmail(emailIdOf As String)

        Try

            Dim emailDetails() As String = {}

            ' UBound of the empty array is -1, so the ReDim gives an upper bound of 5, which is
            ' six slots.
            ReDim Preserve emailDetails(UBound(emailDetails) + 6)

            emailDetails(0) = CType(talderexGV.talderexListObject(listVersion, "=", "Value", "URL", "FixTool", "SenderEmail", "", ""), String)
            emailDetails(1) = CType(talderexGV.talderexListObject(listVersion, "=", "Value", "URL", "FixTool", "SenderPW", "", ""), String)
            emailDetails(2) = CType(talderexGV.talderexListObject(listVersion, "=", "Value", "URL", "FixTool", "EmailAdmin", "", ""), String)
            emailDetails(3) = CType(talderexGV.talderexListObject(listVersion, "=", "Value", "URL", "FixTool", "EmailUser", "", ""), String)
            emailDetails(4) = CType(talderexGV.talderexListObject(listVersion, "=", "Value", "URL", "FixTool", "EmailHost", "", ""), String)
            emailDetails(5) = CType(talderexGV.talderexListObject(listVersion, "=", "Value", "URL", "FixTool", "EmailPort", "", ""), String)

            Using smtpClient As New SmtpClient()
            smtpClient.EnableSsl = True
            smtpClient.DeliveryMethod = SmtpDeliveryMethod.Network
            smtpClient.Host = emailDetails(4)
            ' The port string is converted implicitly to Integer; a non-numeric value throws and
            ' is handled by the catch.
            smtpClient.Port = emailDetails(5)
            smtpClient.UseDefaultCredentials = False
            smtpClient.Credentials = New System.Net.NetworkCredential(emailDetails(0), emailDetails(1))
            smtpClient.TargetName = ""

            Dim message As MailMessage
            message = New MailMessage()
            ' Both Using blocks dispose the message and the client once Send returns or throws.
            Using message
            message.From = New MailAddress(emailDetails(0))

            message.IsBodyHtml = False

            ' The day difference from mdiFrmCall(3) to mdiFrmCall(7) is kept as a string and read
            ' back with Val. A gap of 10 days, or any negative gap, is under 30 and gives the
            ' "Warranty Expired" subject.
            Dim daysDiff As String = DateDiff(DateInterval.Day, CType(mdiFrmCall(3), Date), CType(mdiFrmCall(7), Date))

            If Val(daysDiff) < 30 Then
                message.Subject = "Warranty Expired - " & mdiFrmCall(0)
            Else
                message.Subject = "Client Status - " & mdiFrmCall(0)
            End If

            message.DeliveryNotificationOptions = DeliveryNotificationOptions.OnFailure

            ' Any value other than "admin" or "user" leaves the recipients and body unset.
            Select Case emailIdOf
                Case "admin"

                    message.To.Add(emailDetails(2))

                    message.Body = rtbLog.Text & vbNewLine & vbNewLine & rtbErrorLog.Text

                Case "user"

                    message.To.Add(emailDetails(3))

                    ' Lines containing "E-Mail" are removed from rtbLog itself, so the form's log
                    ' stays filtered after the mail is built.
                    Dim lines = New List(Of String)(rtbLog.Lines)
                    Dim query = From x As String In lines Where Not x.Contains("E-Mail") Select x
                    rtbLog.Lines = query.ToArray()

                    message.Body = rtbLog.Text

            End Select

            ' Send is synchronous and blocks the form until the server answers or fails; errors go
            ' to talderexErrorHandler.
            smtpClient.Send(message)
            End Using
            End Using

            Exit Try
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The whole SMTP command sequence is built as one string and written in a single call; no
    ''' server reply is read between commands.
    ''' </summary>
    Private Sub sendEmailTCP(emailIdOf As String)
        Try

            Using tcpClientO As New System.Net.Sockets.TcpClient
            tcpClientO.Connect("mail.vendor.example", 26)
            Using tcpStreamO As System.Net.Sockets.NetworkStream = tcpClientO.GetStream()

            Dim mailB As String = "support@vendor.example"

            Dim strO As String = String.Empty

            strO = "HELO" & vbCrLf
            strO = strO & "MAIL FROM:admin@vendor.example" & vbCrLf
            strO = strO & "RCPT TO:" & mailB & vbCrLf
            strO = strO & "DATA" & vbCrLf
            strO = strO & "Subject: mySubject" & vbCrLf
            strO = strO & "To:" & mailB & vbCrLf
            ' The blank line appended next ends the headers, and a line holding only "." later
            ' ends the DATA section.
            strO = strO & "From: " & Chr(34) & "Ralviria" & Chr(34) & " <admin@vendor.example>"
            strO = strO & vbCrLf
            strO = strO & " ---------------------------------------" & vbCrLf
            strO = strO & rtbLog.Text & vbCrLf
            strO = strO & " ---------------------------------------" & vbCrLf
            strO = strO & vbCrLf & vbCrLf
            strO = strO & "." & vbCrLf
            strO = strO & "QUIT" & vbCrLf

            ' ASCIIEncoding turns any non-ASCII character in the log into "?".
            Dim strOO As [Byte]() = (New System.Text.ASCIIEncoding()).GetBytes(strO)
            tcpStreamO.Write(strOO, 0, strOO.Length)

            ' The stream and client are closed explicitly; the enclosing Using blocks then dispose
            ' them again on exit.
            tcpStreamO.Close()
            tcpClientO.Close()
            End Using
            End Using

            Exit Try
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub


#End Region 'END - " LinkLabel Events "

End Class
