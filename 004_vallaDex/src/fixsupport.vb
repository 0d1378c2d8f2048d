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

End Class
