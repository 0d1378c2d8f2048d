''' <summary>
''' Carries the "machine~request,..." lines between a client terminal and the server machine
''' (mlistInitialize appServer/ServerName) over TCP, on the port in appServer/ServerPort. The
''' server machine listens and answers each line through activateMethods; sendData sends one line
''' and returns the answer.
''' </summary>
Public Class galreniaUDBClientServer

    Private talderexGV As New renriZa.renriZaVariables
    Private Shared listener As System.Net.Sockets.TcpListener

    ''' <summary>
    ''' The listener starts once per program, on the machine that the settings name as the server.
    ''' </summary>
    Public Sub New()
        Try
            Dim server As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "appServer", "ServerName", "", "", "")
            If server.ToLower = My.Computer.Name.ToLower OrElse System.Net.Dns.GetHostAddresses(server).Any(AddressOf System.Net.IPAddress.IsLoopback) Then startListener()
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Public ReadOnly Property serverPort As Integer
        Get
            Return CInt(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "appServer", "ServerPort", "", "", ""))
        End Get
    End Property

    Public Sub startListener()
        If listener IsNot Nothing Then Exit Sub
        ' Kept only once it listens, so that a port in use is tried again by the next form.
        Dim starting As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Any, serverPort)
        starting.Start()
        listener = starting
        Dim listenThread As New System.Threading.Thread(AddressOf listen) With {.IsBackground = True}
        listenThread.Start()
    End Sub

    Private Sub listen()
        Do
            Try
                Using client As System.Net.Sockets.TcpClient = listener.AcceptTcpClient(), reader As New System.IO.StreamReader(client.GetStream()), writer As New System.IO.StreamWriter(client.GetStream())
                    writer.WriteLine(answerData(reader.ReadLine()))
                End Using
            Catch ex As Exception When Not TypeOf ex Is System.Threading.ThreadAbortException
                renriZa.renriZaVariables.talderexErrorHandler(ex)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' The request is the part after "~" in the first field; a line that no method answers gets
    ''' Nothing.
    ''' </summary>
    Public Function answerData(ByVal data As String) As String
        Dim aMethods As New activateMethods
        Select Case data.Split(",")(0).Split("~")(1)
            Case "ClientActivateRequest"
                Return aMethods.ClientActivateRequest(data)
            Case "ProceedClientActivation"
                Return aMethods.ProceedClientActivation(data)
            Case "ValidateClientWithServerRequest"
                Return aMethods.ValidateClientWithServerRequest(data).ToString
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends one line to the server and reads its one-line answer. An answer that is itself a
    ''' request for this side (ProceedClientActivation) is answered here, and that result returned.
    ''' </summary>
    Public Function sendData(ByVal data As String, ByVal server As String) As String
        sendData = Nothing
        Try
            Using client As New System.Net.Sockets.TcpClient(server, serverPort), reader As New System.IO.StreamReader(client.GetStream()), writer As New System.IO.StreamWriter(client.GetStream())
                writer.WriteLine(data)
                writer.Flush()
                sendData = reader.ReadLine()
            End Using
            If InStr(sendData, "~") > 0 Then sendData = If(answerData(sendData), sendData)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Function

End Class
