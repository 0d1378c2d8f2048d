' Lets an operator upload every file in a configured local folder to a PHP upload endpoint, and
' view or edit flags held by a remote fix-tool service. Both upload buttons take folder and URL
' pieces from talderexGV.talderexListObject lookups. They then send each file as its own
' multipart/form-data POST. In the flags workflow, btnFlagShow binds dgvFlag to a parsed list, a
' double-click on a list row rebinds it to the edit sheet built by btnFlagCreate, and
' btnFlagUpdate sends that sheet as a query string before reloading the list. Every handler passes
' exceptions to renriZaVariables.talderexErrorHandler.
Imports System.Data.OleDb
Imports System.Text
Imports System.Net
Imports System.IO
Imports System.Threading
Imports renriZa

Partial Public Class galreniaFileManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Uploads the files from the "localhost" configuration with an empty NetworkCredential. The
    ''' Try wraps the whole loop, so the first failing file stops the remaining uploads and skips
    ''' the closing message.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Try
            Dim serverFiles() As String
            Dim defPATH As String = String.Empty
            Dim stringPost As String
            Dim trailer As Stream
            Dim byteFileContent, byteTrailer As Byte()
            Dim headerBuilder As StringBuilder
            Dim byteHeader As Byte()
            Dim credCache As CredentialCache
            Dim filePost As System.Net.HttpWebRequest
            Dim rsp As HttpWebResponse
            Dim stream As Stream

            ' The pieces are joined with no separator added, so SystemPath must end with a slash:
            ' "C:/site/" + "ipdatasync/" + "up" gives "C:/site/ipdatasync/up".
            defPATH = defPATH & _
                      talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "localhost", "SystemPath", "", "")
            defPATH = defPATH & _
                        "ipdatasync/"
            defPATH = defPATH & _
                      talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "localhost", "clientUploadFolder", "", "")

            stringPost = String.Empty
            ' The URL is WebPath, then "/php/", then the FileUpload entry under "IPWEBFiles".
            stringPost = stringPost & _
                        talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "localhost", "WebPath", "", "")
            stringPost = stringPost & _
                        "/php/"
            stringPost = stringPost & _
                        talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPWEBFiles", "FileUpload", "", "")

            ' Only files directly in the folder are listed, not subfolders. An empty folder sends
            ' no requests and still shows the closing message.
            serverFiles = Directory.GetFiles(defPATH)

            ' One boundary serves every request in this click. GetRandomFileName returns a
            ' 12-character name, and the multipart body is split on it.
            Dim boundary As String = System.IO.Path.GetRandomFileName()

            For Each filePath As String In serverFiles
                ' The part header is the boundary line, then the "userfile" form field with the
                ' file's own name, then the content type, then a blank line that ends the header
                ' before the raw bytes.
                headerBuilder = New StringBuilder()
                headerBuilder.AppendLine("--" & boundary)
                headerBuilder.Append("Content-Disposition: form-data; name=""userfile"";")
                headerBuilder.AppendFormat("filename=""{0}""", Path.GetFileName(filePath))
                headerBuilder.AppendLine()
                headerBuilder.AppendLine("Content-Type: application/octet-stream")
                headerBuilder.AppendLine()
                byteHeader = System.Text.Encoding.UTF8.GetBytes(headerBuilder.ToString())

                ' The CRLF ends the file bytes and "--boundary--" closes the body. With a
                ' 12-character boundary this is 2+2+12+2+2 = 20 bytes.
                byteTrailer = System.Text.Encoding.ASCII.GetBytes(String.Concat(vbCrLf, "--", boundary, "--", vbCrLf))

                filePost = DirectCast(HttpWebRequest.Create(stringPost), HttpWebRequest)
                filePost.ContentType = "multipart/form-data; boundary=" & boundary
                ' The declared length must equal the bytes written below. For example, a 110-byte
                ' header, a 1,000-byte file and the 20-byte trailer give 1,130. The file size is
                ' read here, before ReadAllBytes, so the file must not change in between.
                filePost.ContentLength = byteHeader.Length + (New FileInfo(filePath)).Length + byteTrailer.Length
                filePost.Method = "POST"
                filePost.KeepAlive = True
                ' With no timeout, sending the body and waiting for the reply can block for as
                ' long as the server takes.
                filePost.Timeout = Timeout.Infinite

                ' A fresh cache is built for each request and keyed to the upload URI with the
                ' Basic scheme.
                credCache = New CredentialCache()
                credCache.Add(New Uri(stringPost), "Basic", New NetworkCredential())
                filePost.Credentials = credCache

                ' Despite its name, this is the whole request body stream. The header, the content
                ' and the trailer must be written in that order.
                trailer = filePost.GetRequestStream

                trailer.Write(byteHeader, 0, byteHeader.Length)
                ' The whole file is read into memory before writing.
                byteFileContent = My.Computer.FileSystem.ReadAllBytes(filePath)
                trailer.Write(byteFileContent, 0, byteFileContent.Length)
                trailer.Write(byteTrailer, 0, byteTrailer.Length)
                trailer.Close()

                ' GetResponse throws a WebException for an error status, which sends control to
                ' the Catch and ends the loop.
                rsp = DirectCast(filePost.GetResponse(), HttpWebResponse)
                rsp = DirectCast(filePost.GetResponse(), HttpWebResponse)
                stream = rsp.GetResponseStream
                ' Closing the response frees the connection, so the next KeepAlive request can
                ' reuse it.
                rsp.Close()

            Next

            MsgBox("Over!")

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Does the same upload as Button4 but reads the "IPWEB" configuration entries and sends the
    ''' configured user name and password as Basic credentials.
    ''' </summary>
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        Try
            Dim defPATH As String
            Dim stringPost As String
            Dim vusername As String
            Dim vpassword As String
            Dim serverFiles() As String
            Dim trailer As Stream
            Dim byteFileContent, byteTrailer As Byte()
            Dim headerBuilder As StringBuilder
            Dim byteHeader As Byte()
            Dim credCache As CredentialCache
            Dim filePost As System.Net.HttpWebRequest
            Dim rsp As HttpWebResponse
            Dim stream As Stream

            ' This setting is process-wide, so it also applies to every later HttpWebRequest made
            ' anywhere in the program.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            defPATH = String.Empty
            defPATH = defPATH & _
                      talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPWEB", "SystemPath", "", "")
            defPATH = defPATH & _
                        "ipdatasync/"
            defPATH = defPATH & _
                      talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPWEB", "clientUploadFolder", "", "")

            stringPost = String.Empty
            stringPost = stringPost & _
                        talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPWEB", "WebPath", "", "")
            ' Here "php/" has no leading slash, so the IPWEB WebPath must already end with one.
            stringPost = stringPost & _
                        "php/"
            stringPost = stringPost & _
                        talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPWEBFiles", "FileUpload", "", "")

            ' The credentials are read once and reused for every file in the loop.
            vusername = talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPWEB", "userName", "", "")
            vpassword = talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "IPWEB", "passWord", "", "")
            serverFiles = Directory.GetFiles(defPATH)

            Dim boundary As String = System.IO.Path.GetRandomFileName()

            For Each filePath As String In serverFiles
                headerBuilder = New StringBuilder()
                headerBuilder.AppendLine("--" & boundary)
                headerBuilder.Append("Content-Disposition: form-data; name=""userfile"";")
                headerBuilder.AppendFormat("filename=""{0}""", Path.GetFileName(filePath))
                headerBuilder.AppendLine()
                headerBuilder.AppendLine("Content-Type: application/octet-stream")
                headerBuilder.AppendLine()
                byteHeader = System.Text.Encoding.UTF8.GetBytes(headerBuilder.ToString())

                byteTrailer = System.Text.Encoding.ASCII.GetBytes(String.Concat(vbCrLf, "--", boundary, "--", vbCrLf))

                filePost = DirectCast(HttpWebRequest.Create(stringPost), HttpWebRequest)
                filePost.ContentType = "multipart/form-data; boundary=" & boundary
                ' This has the same length rule as the first upload: the header, file size and
                ' 20-byte trailer must match the bytes written.
                filePost.ContentLength = byteHeader.Length + (New FileInfo(filePath)).Length + byteTrailer.Length
                filePost.Method = "POST"
                filePost.KeepAlive = True
                filePost.Timeout = Timeout.Infinite

                credCache = New CredentialCache()
                ' Unlike Button4, the credential carries the configured user name and password.
                credCache.Add(New Uri(stringPost), "Basic", New NetworkCredential(vusername, vpassword))
                filePost.Credentials = credCache

                trailer = filePost.GetRequestStream

                trailer.Write(byteHeader, 0, byteHeader.Length)
                byteFileContent = My.Computer.FileSystem.ReadAllBytes(filePath)
                trailer.Write(byteFileContent, 0, byteFileContent.Length)
                trailer.Write(byteTrailer, 0, byteTrailer.Length)
                trailer.Close()

                ' An error status throws here and stops the remaining uploads.
                rsp = DirectCast(filePost.GetResponse(), HttpWebResponse)
                rsp = DirectCast(filePost.GetResponse(), HttpWebResponse)
                stream = rsp.GetResponseStream
                rsp.Close()

            Next

            MsgBox("Over!")

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Builds a fixed seven-row table for dgvSysCno. The DataTable converts the "1" to "7" order
    ''' strings into Int32 for the hidden order column. The values are shown as stored and are not
    ''' read back anywhere here.
    ''' </summary>
    Private Sub sysCnoDetails()
        Try
            Dim dtSysCno As System.Data.DataTable

            dtSysCno = New System.Data.DataTable
            With dtSysCno
                .Columns.Add("order", GetType(System.Int32))
                .Columns.Add("Value", GetType(System.String))
                .Columns.Add("Description", GetType(System.String))

                .Rows.Add("1", "-450", "Number")
                .Rows.Add("2", "Y", "Client Enabled Y/N")
                .Rows.Add("3", "60", "No. Of Days")
                .Rows.Add("4", "50", "Count")
                .Rows.Add("5", "0000", "Internal")
                .Rows.Add("6", "N", "Show User ""REBUILD"" Details Y/N")
                .Rows.Add("7", "N", "Override defValue")
            End With

            With dgvSysCno
                ' Columns are generated by binding, so the column names used below must exist
                ' before they are configured.
                .DataSource = dtSysCno
                .RowHeadersVisible = False
                .Columns("order").Visible = False
                .Columns("Value").Width = 75
                .Columns("Description").Width = 200
            End With
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Shown fires once, on first display, so the table is filled a single time per form instance.
    ''' </summary>
    Private Sub galreniaFileManager_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Try
            sysCnoDetails()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Fetches the flag list and shows it in dgvFlag, replacing whatever that grid showed before.
    ''' </summary>
    Private Sub btnFlagShow_Click(sender As System.Object, e As System.EventArgs) Handles btnFlagShow.Click
        Try
            Dim dataFlags As String = ""
            Dim vServerResult, vlinefields(), fieldFlagServer() As String
            Dim dtServerFlag As System.Data.DataTable

            'Show List of Existing Flags
            dataFlags = ""
            ' The URL is FixFolder + "/fixflagfetchkey.php?" with no parameters after the "?".
            dataFlags = talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "FixTool", "FixFolder", "", "")
            dataFlags = dataFlags & _
                        "/fixflagfetchkey.php"
            dataFlags = dataFlags & _
                        "?"
            ' The reply is treated as plain text. An empty reply leaves the grid as it was.
            vServerResult = cPnl.isaisrunWebFile(dataFlags, "ISAISY20")
            If vServerResult.Length = 0 Then Exit Sub

            ' Records are split on "#". For example, "A,T,V,S,Y,N,N,Y#B,T,W,S,N,N,Y,N#" gives two
            ' records and an empty tail, and the check below skips the tail.
            fieldFlagServer = Trim(vServerResult).Split("#")
            dtServerFlag = New System.Data.DataTable
            With dtServerFlag
                .Columns.Add("talderexClass", GetType(System.String))
                .Columns.Add("talderexType", GetType(System.String))
                .Columns.Add("talderexValue", GetType(System.String))
                .Columns.Add("talderexStatus", GetType(System.String))
                .Columns.Add("talderexClient", GetType(System.String))
                .Columns.Add("talderexSupport", GetType(System.String))
                .Columns.Add("talderexAdmin", GetType(System.String))
                .Columns.Add("talderexSupSys", GetType(System.String))

                For i As Integer = 0 To fieldFlagServer.Length - 1
                    If Trim(fieldFlagServer(i)).Length > 0 Then
                        ' Each record must have at least eight comma fields. A shorter record
                        ' throws an index error, and the grid keeps its old contents. Any fields
                        ' after the eighth are ignored.
                        vlinefields = Trim(fieldFlagServer(i)).Split(",")
                        .Rows.Add(Trim(vlinefields(0)), Trim(vlinefields(1)), Trim(vlinefields(2)), _
                                  Trim(vlinefields(3)), Trim(vlinefields(4)), Trim(vlinefields(5)), _
                                  Trim(vlinefields(6)), Trim(vlinefields(7)))
                    End If
                Next
            End With

            With dgvFlag
                ' Binding generates one column per table column. The block then sets their order,
                ' header text and width by column name.
                .DataSource = dtServerFlag
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White

                .AutoGenerateColumns = True
                .Columns("talderexClass").DisplayIndex = 0
                .Columns("talderexClass").HeaderText = "Class"
                .Columns("talderexClass").Width = 70
                .Columns("talderexType").DisplayIndex = 1
                .Columns("talderexType").HeaderText = "Type"
                .Columns("talderexType").Width = 70
                .Columns("talderexValue").DisplayIndex = 2
                .Columns("talderexValue").HeaderText = "Value"
                .Columns("talderexValue").Width = 150
                .Columns("talderexStatus").DisplayIndex = 3
                .Columns("talderexStatus").HeaderText = "Status"
                .Columns("talderexStatus").Width = 70
                .Columns("talderexClient").DisplayIndex = 4
                .Columns("talderexClient").HeaderText = "Client"
                .Columns("talderexClient").Width = 70
                .Columns("talderexSupport").DisplayIndex = 5
                .Columns("talderexSupport").HeaderText = "Support"
                .Columns("talderexSupport").Width = 70
                .Columns("talderexAdmin").DisplayIndex = 6
                .Columns("talderexAdmin").HeaderText = "Admin"
                .Columns("talderexAdmin").Width = 70
                .Columns("talderexSupSys").DisplayIndex = 7
                .Columns("talderexSupSys").HeaderText = "SupSys"
                .Columns("talderexSupSys").Width = 50
            End With
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Replaces the grid with a blank three-column edit sheet. Field is a hidden key, Description
    ''' is the label, and Value is what the user types.
    ''' </summary>
    Private Sub btnFlagCreate_Click(sender As System.Object, e As System.EventArgs) Handles btnFlagCreate.Click
        Try
            'Display box for creating a Flag
            Dim dtFlagCreate As New DataTable
            With dtFlagCreate
                .Columns.Add("Field", GetType(System.String))
                .Columns.Add("Description", GetType(System.String))
                .Columns.Add("Value", GetType(System.String))
            End With

            With dgvFlag
                ' Binding happens before the rows exist, so the grid starts empty until the rows
                ' below are added.
                .DataSource = dtFlagCreate
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White

                .AutoGenerateColumns = True
                .Columns("Field").Visible = False
                .Columns("Description").DisplayIndex = 0
                .Columns("Description").HeaderText = "Description"
                .Columns("Description").Width = 90
                .Columns("Value").DisplayIndex = 1
                .Columns("Value").HeaderText = "Value"
                .Columns("Value").Width = 220
            End With

            ' Rows are added after binding and still appear, because the grid follows the bound
            ' table. dgvDetail_CellDoubleClick fills rows 1 to 3 by position, so this order
            ' matters.
            With dtFlagCreate
                .Rows.Add("talderexClass", "Class", "")
                .Rows.Add("talderexType", "Type", "")
                .Rows.Add("talderexValue", "Value", "")
                .Rows.Add("talderexStatus", "Status", "")
                ' Field values become the query-string keys in the update, and they differ from
                ' the list column names (talderexUClient, not talderexClient).
                .Rows.Add("talderexUClient", "Client", "")
                .Rows.Add("talderexUSupport", "Support", "")
                .Rows.Add("talderexUAdmin", "Admin", "")
                .Rows.Add("talderexSupSys", "SupSys", "")
            End With
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Sends the grid's rows to the configured flag-update URL, but only after confirmation.
    ''' </summary>
    Private Sub btnFlagUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnFlagUpdate.Click
        Try
            Dim varUpdtLNK, resultUpdate As String
            Dim fullFields() As String
            Dim r As DataGridViewRow

            ' The check is case-sensitive after trimming, so only "UPDATE" passes. The box is
            ' cleared at once, so each update needs the word typed again.
            If txtFlagConfirm.Text.Trim = "UPDATE" Then
                txtFlagConfirm.Text = ""

                varUpdtLNK = ""
                ' The URL is FixFolder + "/" + FixFlagUpdate + "?", with pairs appended below.
                varUpdtLNK = talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "FixTool", "FixFolder", "", "")
                varUpdtLNK = varUpdtLNK & "/" &
                                talderexGV.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "URL", "FixTool", "FixFlagUpdate", "", "")
                varUpdtLNK = varUpdtLNK & "?"

                ' Cells are read by position in the bound table: 0 is Field and 2 is Value on the
                ' edit sheet. Trim turns an empty cell, such as the new-row placeholder, into "",
                ' so those rows are skipped. EscapeDataString percent-encodes keys and values,
                ' turning "a b" into "a%20b".
                For Each r In dgvFlag.Rows
                    If Trim(r.Cells(0).Value).Length > 0 Then varUpdtLNK = varUpdtLNK & _
                                Uri.EscapeDataString(Trim(r.Cells(0).Value)) & "=" & Uri.EscapeDataString(Trim(r.Cells(2).Value)) & "&"
                Next
                ' This drops the trailing "&", turning "?talderexClass=A&talderexType=B&" into
                ' "?talderexClass=A&talderexType=B". If no row had a key, it drops the "?" instead.
                varUpdtLNK = varUpdtLNK.Remove(varUpdtLNK.Length - 1)

                ' The service reply is shown to the user as returned.
                resultUpdate = cPnl.isaisrunWebFile(varUpdtLNK, "ISAISY20")
                MsgBox(resultUpdate)

                ' Reloading rebinds dgvFlag to the server's list, which replaces the edit sheet.
                btnFlagShow.PerformClick()
            Else
                MsgBox("Invalid Confirmation")
            End If
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Fills the edit sheet from a double-clicked flag in the list.
    ''' </summary>
    Private Sub dgvDetail_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFlag.CellDoubleClick
        Try
            Dim vcase As String
            ' The grid's response depends on which tab is selected when the double-click happens.
            vcase = TabCPFile.SelectedTab.Name.ToLower()

            Select Case vcase
                ' Tab names are compared in lower case. Only the flags tab reacts to the
                ' double-click, and only on the list of flags (the create sheet has no talderexType).
                Case tabFlags.Name.ToLower()
                    If Not dgvFlag.Columns.Contains("talderexType") Then Exit Sub
                    ' The list row is kept, since the click below binds dgvFlag to the create rows.
                    Dim flagRow As DataRowView = dgvFlag.CurrentRow.DataBoundItem
                    btnFlagCreate.PerformClick()

                    With dgvFlag
                        ' Rows 1 to 3 of the create sheet are Type, Value and Status.
                        dgvFlag.Rows(1).Cells("Value").Value = flagRow("talderexType")
                        dgvFlag.Rows(2).Cells("Value").Value = flagRow("talderexValue")
                        ' Only Type, Value and Status are copied. Class and the four role fields
                        ' stay blank, so the user must fill them in before updating.
                        dgvFlag.Rows(3).Cells("Value").Value = flagRow("talderexStatus")
                    End With

            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
End Class
