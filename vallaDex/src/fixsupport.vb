''' <summary>
''' The support tool's own status and key check, asked of the FixTool server of the version list.
''' The server answers the support rights as '#' records of k=v fields (talderexType,
''' talderexValue, talderexStatus, talderexUser, ipnsupsys), which fill fixdetTable; any other
''' answer is a refusal, and its text is the message.
''' </summary>
Public Class fixsupport

    Private talderexGV As New renriZa.renriZaVariables
    Private cPnl As New cPanelClass

    Public Function fixStatus(ByVal supportClass As String, ByVal supportVersion As String, ByVal versionList As List(Of renriZa.talderexRAFiles), ByVal userKey As String) As Tuple(Of Boolean, String)
        Try
            Dim url As String = talderexGV.talderexListObject(versionList, "=", "Value", "URL", "FixTool", "FixFolder", "", "") & "/" &
                                talderexGV.talderexListObject(versionList, "=", "Value", "URL", "FixTool", "FixStatus", "", "") &
                                "?class=" & Uri.EscapeDataString(supportClass) & "&version=" & Uri.EscapeDataString(supportVersion) &
                                "&userKey=" & Uri.EscapeDataString(userKey & "")
            Dim answer As String = cPnl.isaisrunWebFile(url, "ISAISY20")
            fixdetTable.Clear()
            For Each rec As String In answer.Split("#"c)
                Dim fields As String() = rec.Split(","c)
                If fields.Length < 5 OrElse Not fields.All(Function(f) f.Contains("=")) Then Continue For
                Dim row As DataRow = fixdetTable.NewRow
                For Each field As String In fields
                    row(field.Split("="c)(0).Trim) = field.Split("="c)(1).Trim
                Next
                fixdetTable.Rows.Add(row)
            Next
            If fixdetTable.Select("talderexType = 'user' AND talderexUser = 'ENABLE'").Length = 0 Then
                Return New Tuple(Of Boolean, String)(False, If(answer.Trim = "", "Support status could not be confirmed", answer.Trim))
            End If
            Return New Tuple(Of Boolean, String)(True, String.Empty)
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return New Tuple(Of Boolean, String)(False, ex.Message)
        End Try
    End Function

    Private Function fixUrl(ByVal versionList As List(Of renriZa.talderexRAFiles), ByVal page As String) As String
        Return talderexGV.talderexListObject(versionList, "=", "Value", "URL", "FixTool", "FixFolder", "", "") & "/" &
               talderexGV.talderexListObject(versionList, "=", "Value", "URL", "FixTool", page, "", "") & "?prodNo=" &
               Uri.EscapeDataString(renriZa.renriZaVariables.galreniaDictionary("productId") & "")
    End Function

    ''' <summary>
    ''' The client's activation, checked as the start checks it (activateMethods.INFOsaisValidation
    ''' on the client folder): startupString holds the answer, "ServerOk" when it validates. The
    ''' product number goes to the form as Label4.
    ''' </summary>
    Public Function talderexValidate(ByVal bw As System.ComponentModel.BackgroundWorker, ByVal procFolder As String, ByVal clientPath As String) As Boolean
        Try
            bw.ReportProgress(1, "pb1_=_0")
            renriZa.renriZaVariables.galreniaDictionary("startupString") = New activateMethods().INFOsaisValidation(clientPath)
            bw.ReportProgress(5, "Label4_" & renriZa.renriZaVariables.galreniaDictionary("productId"))
            Return renriZa.renriZaVariables.galreniaDictionary("startupString") = "ServerOk"
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The product's last fix-log record on the FixTool server (autono, prodNo, versionNo,
    ''' systemPath, systemName, systemType, startDate, endDate, statusFlag, clientId, clientName)
    ''' gives the client, date, version, type, end date and contract of the form. Answers
    ''' "prodNo|Y" when the server holds one, "prodNo|N" otherwise.
    ''' </summary>
    Public Function clientcheck(ByVal bw As System.ComponentModel.BackgroundWorker, ByVal versionList As List(Of renriZa.talderexRAFiles), ByVal clientPath As String) As String
        Dim prodNo As String = renriZa.renriZaVariables.galreniaDictionary("productId") & ""
        Try
            bw.ReportProgress(2, "pb2_=_1")
            Dim rec As String() = cPnl.isaisrunWebFile(fixUrl(versionList, "FixLogFetch"), "ISAISY20").Split("#"c).Select(Function(r) r.Split(","c)).LastOrDefault(Function(f) f.Length >= 11)
            bw.ReportProgress(2, "pb2_=_2")
            If rec Is Nothing Then Return prodNo & "|N"
            bw.ReportProgress(5, "clientStr_" & rec(9).Trim)
            bw.ReportProgress(5, "currDateStr_" & Now.ToString("yyyy-MM-dd"))
            bw.ReportProgress(5, "valStr_" & rec(2).Trim)
            bw.ReportProgress(5, "typStr_" & rec(5).Trim)
            bw.ReportProgress(5, "enddate_" & rec(7).Trim)
            bw.ReportProgress(5, "contract_" & rec(8).Trim)
            bw.ReportProgress(2, "pb2_=_4")
            bw.ReportProgress(1, "pb1_=_1")
            Return prodNo & "|Y"
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return prodNo & "|N"
        End Try
    End Function

    ''' <summary>
    ''' Writes the client's row of the settings table (TableSettings): defvalue the end date (the
    ''' next update), sysvalue the date of this update, defcount the number of updates. Item3 is
    ''' True when the row was written.
    ''' </summary>
    Public Function talderexDefUpdate(ByVal bw As System.ComponentModel.BackgroundWorker, ByVal client As String, ByVal currDate As String, ByVal endDate As String) As Tuple(Of String, String, Boolean)
        Try
            Dim tbl As String = "`" & talderexGV.talderexDatabaseName("talderex", False, "") & "`.`" & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistRalviria, "=", "Value", "0000", "Internal", "TableSettings", "", "") & "`"
            bw.ReportProgress(0, "Client - " & client & ";False;True;rtbLog")
            Using con As MySql.Data.MySqlClient.MySqlConnection = talderexGV.talderexDbsConnection(False)
                con.Open()
                Dim cmd As New MySql.Data.MySqlClient.MySqlCommand("UPDATE " & tbl & " SET defvalue = @endDate, sysvalue = @currDate, defcount = IFNULL(defcount, 0) + 1 WHERE defid = @client", con)
                cmd.Parameters.AddWithValue("@client", client)
                cmd.Parameters.AddWithValue("@currDate", Format(CDate(currDate), "yyyy-MM-dd"))
                cmd.Parameters.AddWithValue("@endDate", Format(CDate(endDate), "yyyy-MM-dd"))
                If cmd.ExecuteNonQuery() = 0 Then
                    cmd.CommandText = "INSERT INTO " & tbl & " (defgroup, defid, deftype, defdescription, defvalue, sysvalue, defcount) VALUES ('0000', @client, 'Client', 'Client Update', @endDate, @currDate, 1)"
                    cmd.ExecuteNonQuery()
                End If
            End Using
            bw.ReportProgress(0, " - Updated;True;True;rtbLog")
            Return New Tuple(Of String, String, Boolean)(client, "Client Updated", True)
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return New Tuple(Of String, String, Boolean)(client, ex.Message, False)
        End Try
    End Function

    ''' <summary>
    ''' Asks the FixTool server to generate the update of the product's activation (UpdateKeyGenerate
    ''' with type and value). True only when the server answers with a record of this product.
    ''' </summary>
    Public Function updateActivate(ByVal versionList As List(Of renriZa.talderexRAFiles), ByVal typeStr As String, ByVal valueStr As String) As Boolean
        Try
            Dim answer As String = cPnl.isaisrunWebFile(fixUrl(versionList, "UpdateKeyGenerate") & "&type=" & Uri.EscapeDataString(typeStr & "") & "&value=" & Uri.EscapeDataString(valueStr & ""), "ISAISY20")
            Return answer.Split("#"c).Any(Function(r) r.Contains("=") AndAlso r.Split(","c)(0).Split("="c)(1).Trim = renriZa.renriZaVariables.galreniaDictionary("productId") & "")
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Restores the client's menu template (menulisttml, XML: the master menu list and its option
    ''' list, as talderexSetup reads them from a client folder) from the program's menu list.
    ''' </summary>
    Public Function menuRestore(ByVal bw As System.ComponentModel.BackgroundWorker, ByVal clientPath As String) As Tuple(Of Boolean, String)
        Try
            bw.ReportProgress(2, "pb2_=_1")
            For source As Integer = 1 To 2
                Dim list As List(Of renriZa.talderexRAFiles) = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("menulist", source, 2, "", ""))
                If source = 1 AndAlso (list Is Nothing OrElse list.Count = 0) Then Return New Tuple(Of Boolean, String)(False, "Invalid Menu List!")
                renriZa.talderexRAFiles.talderexStreamWrite(talderexGV.talderexFileName("menulisttml", source, 2, "XML", clientPath), If(list, New List(Of renriZa.talderexRAFiles)))
            Next
            bw.ReportProgress(2, "pb2_=_2")
            Return New Tuple(Of Boolean, String)(True, "Menu Restored!")
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return New Tuple(Of Boolean, String)(False, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the client's menu list (master and options) from its template.
    ''' </summary>
    Public Function menuCreate(ByVal bw As System.ComponentModel.BackgroundWorker, ByVal clientPath As String) As Tuple(Of Boolean, String)
        Try
            bw.ReportProgress(2, "pb2_=_3")
            For source As Integer = 1 To 2
                Dim tml As List(Of renriZa.talderexRAFiles) = renriZa.talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("menulisttml", source, 2, "XML", clientPath))
                If source = 1 AndAlso (tml Is Nothing OrElse tml.Count = 0) Then Return New Tuple(Of Boolean, String)(False, "Invalid Menu Template!")
                renriZa.talderexRAFiles.talderexStreamWrite(talderexGV.talderexFileName("menulist", source, 2, "", clientPath), If(tml, New List(Of renriZa.talderexRAFiles)))
            Next
            bw.ReportProgress(2, "pb2_=_4")
            bw.ReportProgress(1, "pb1_=_1")
            Return New Tuple(Of Boolean, String)(True, "Menu Updated!")
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return New Tuple(Of Boolean, String)(False, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Before a fix: the client folder must hold the client's initialize file.
    ''' </summary>
    Public Function talderexFixVerify(ByVal bw As System.ComponentModel.BackgroundWorker, ByVal versionList As Object, ByVal clientPath As Object, ByVal startupPath As Object, ByVal currDate As Object, ByVal supportClass As String) As String
        Try
            bw.ReportProgress(2, "pb2_=_1")
            If Not IO.File.Exists(talderexGV.talderexFileName("initialize", 1, 2, "", clientPath & "")) Then Return "Failed - Invalid Client Path"
            Return "Verified"
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return "Failed - " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' The fix runs only with the support rights of the FixTool server (fixStatus).
    ''' </summary>
    Public Function talderexFixProceed(ByVal bw As System.ComponentModel.BackgroundWorker, ByVal versionList As List(Of renriZa.talderexRAFiles), ByVal clientPath As Object, ByVal currDate As Object, ByVal client As Object) As String
        Try
            bw.ReportProgress(2, "pb2_=_1")
            Dim status As Tuple(Of Boolean, String) = fixStatus("ipnsupport", client & "", versionList, "")
            If Not status.Item1 Then Return "Failed - " & status.Item2
            bw.ReportProgress(2, "pb2_=_7")
            Return "Completed"
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return "Failed - " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Resets the client's configuration to its defaults: each original settings file (kindO1/O2)
    ''' of the client folder is copied over its working copy (kindT1/T2). Item2 is the message.
    ''' </summary>
    Public Function clientDetInitialize(ByVal bw As System.ComponentModel.BackgroundWorker, ByVal args As Object) As Tuple(Of Boolean, String)
        Try
            Dim clientFolder As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath", "", "", "") & ""
            Dim originals As String() = If(IO.Directory.Exists(clientFolder), IO.Directory.GetFiles(clientFolder).Where(Function(f) Text.RegularExpressions.Regex.IsMatch(IO.Path.GetFileName(f), "O[12]\.[^.]+$")).ToArray, New String() {})
            If originals.Length = 0 Then Return New Tuple(Of Boolean, String)(False, "No Default Settings!")
            For Each f As String In originals
                Dim name As String = IO.Path.GetFileName(f)
                Dim pos As Integer = name.LastIndexOf("."c) - 2
                IO.File.Copy(f, IO.Path.Combine(clientFolder, name.Substring(0, pos) & "T" & name.Substring(pos + 1)), True)
                bw.ReportProgress(0, name & ";False;True;rtbLog")
            Next
            Return New Tuple(Of Boolean, String)(True, "Client Initialized!")
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return New Tuple(Of Boolean, String)(False, ex.Message)
        End Try
    End Function


End Class
