' Handles the end of each background-worker stage on the update form and picks the next step from
' the stage name stored in galreniaDictionary("statusString"). Several stages lead into the next
' one: they rewrite that status, then call bw.RunWorkerAsync again with the next stage's
' arguments. The shape of e.Result differs by stage: text, a Boolean, or an object exposing Item1
' to Item3. Messages go to rtbLog and the sub-heading label. The Finally block then flushes the
' error log and sends notification mail based on the status as it stands after the switch.
Imports System.ComponentModel
Imports System.IO
Imports renriZa.renriZaVariables
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Net.Mail

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region "WORKER - Asychronous Run"
    ''' <summary>
    ''' Runs once a worker stage ends. Any exception raised while handling a stage goes to
    ''' talderexErrorHandler, and the Finally block still runs after the early Exit Sub.
    ''' </summary>
    Private Sub bw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw.RunWorkerCompleted
        Try
            lblMessage_SubHead.Text = ""
            Dim procComplete As String
            ' Both sides are lowered, so the stage name matches whatever its casing.
            Select Case galreniaDictionary("statusString").ToLower
                Case "talderexValidate".ToLower 'validate connection
                    If galreniaDictionary("startupString") <> "ServerOk" Then rtbWrite(galreniaDictionary("startupString"), True, True, "rtbLog") 'log error if connection is invalid
                    clientStatus = e.Result 'get server connection result
                    rtbWrite(e.Result, True, True, "rtbLog")

                    rtbWrite(mdiFrmCall(0), True, True, "rtbLog")
                    ' Reads the clientcheck flag row. Any status other than enable (in any case)
                    ' marks the run done through mdiFrmCall(6) and stops the chain. If no such row
                    ' exists, indexing Nothing throws and the Catch block takes over.
                    If fixdetTable.Select("talderexType = 'flag' AND talderexValue = 'clientcheck'").FirstOrDefault()("talderexStatus").ToString().ToLower <> "ENABLE".ToLower Then 'check if talderex master setting is set to ENABLE -> cancel sync -> update DONE in diamMain
                        mdiFrmCall(6) = True
                        lblMessage_SubHead.Text = "Completed!"
                        Exit Sub
                    End If
                    bw.WorkerReportsProgress = True
                    If bw.IsBusy <> True Then 'start the asynchronous operation 
                        ' The status is switched before the start, so the next completion lands in
                        ' the clientcheck case. Here pb2 spans four steps.
                        galreniaDictionary("statusString") = "clientcheck" 'status of the progress
                        pb2.Minimum = 0
                        pb2.Maximum = 4
                        pb2.Value = 0
                        pb1.Minimum = 0
                        pb1.Maximum = 1
                        pb1.Value = 0
                        Debug.Print("Status > Client Check")
                        Cursor.Current = Cursors.WaitCursor
                        bw.RunWorkerAsync(New Object() {listVersion, txtToPath.Text})
                    End If
                Case "clientcheck".ToLower

                    procComplete = "Completed!"
                    mdiFrmCall(6) = False
                    ' The result is read as pipe-separated text. Only a second field of exactly
                    ' "Y" sets the flag, e.g. "abc|Y". An empty result leaves the flag False.
                    If e.Result.Length > 0 Then If e.Result.Split("|")(1) = "Y" Then mdiFrmCall(6) = True

                    If mdiFrmCall(6) = False Then
                        procComplete = "Invalid Status - Verify"
                        rtbWrite(procComplete, True, True, "rtbLog")
                    ElseIf clientInternalCheck(mdiFrmCall(0)) = False Then
                        procComplete = "Invalid Details - Verify"
                        rtbWrite(procComplete, True, True, "rtbLog")
                    End If
                    lblMessage_SubHead.Text = procComplete

                    'update should follow the structure below ***
                Case "talderexDefUpdate".ToLower 'talderexDefault Update - customized utility needed to match talderexTable / could be all diamondMain to update standard procedure

                    ' Item3 of the result decides whether the activation stage follows, fed from
                    ' mdiFrmCall slots 5, 4 and 7.
                    If e.Result.Item3 Then
                        galreniaDictionary("statusString") = "updateActivate"
                        bw.RunWorkerAsync(New Object() {listVersion, mdiFrmCall(5), mdiFrmCall(4), mdiFrmCall(7)})
                    Else
                        lblMessage_SubHead.Text = "Completed!"
                    End If

                Case "updateActivate".ToLower 'customize standard procedure
                    ' The result is a Boolean here. When it is False, the label stays as cleared
                    ' at the top.
                    If e.Result Then
                        lblMessage_SubHead.Text = "Completed!"
                    End If


                Case "menuRestore".ToLower
                    ' On success, menuCreate follows against the same target path. On failure, the
                    ' message in Item2 is shown.
                    If e.Result.Item1 Then
                        galreniaDictionary("statusString") = "menuCreate"
                        bw.RunWorkerAsync(New String() {txtToPath.Text})
                    Else
                        lblMessage_SubHead.Text = e.Result.Item2
                    End If

                Case "menuCreate".ToLower
                    lblMessage_SubHead.Text = e.Result.Item2

                Case "talderexFixVerify".ToLower 'when fix requested - do a check on the db to see if cmsapp is running or not
                    Dim dbPathExCheck As Boolean = True
                    ' A Nothing result blocks the fix. So does text whose part before the first
                    ' dash is "failed", e.g. "Failed - path".
                    If e.Result Is Nothing Then rtbWrite("Please Contact Dealer", False, False, "rtbLog") : dbPathExCheck = False

                    If e.Result IsNot Nothing AndAlso e.Result.Split("-")(0).Trim.ToLower = "Failed".ToLower Then rtbWrite("Exit Program, Verify Infoplus Path and Try Again." & vbCrLf & " If Issue is Unresolved, Please Contact Dealer.", False, False, "rtbLog") : dbPathExCheck = False

                    If dbPathExCheck Then 'no error - continue
                        rtbWrite("Click ""Update"" to continue", False, False, "rtbLog")
                        galreniaDictionary("statusString") = "talderexFixProceed"
                        Cursor.Current = Cursors.WaitCursor
                        ' The log is cleared before the proceed stage starts. pb2 spans seven
                        ' steps here.
                        rtbLog.Text = ""
                        rtbLog.Refresh()

                        pb2.Minimum = 0
                        pb2.Maximum = 7
                        pb2.Value = 0
                        pb1.Minimum = 0
                        pb1.Maximum = 1
                        pb1.Value = 0
                        bw.RunWorkerAsync(New Object() {listVersion, txtToPath.Text, Application.StartupPath, mdiFrmCall(3), mdiFrmCall(2)})
                    End If

                Case "talderexFixProceed".ToLower
                    ' This is the last stage of the fix path, so only failures are reported and
                    ' nothing further is started.
                    If e.Result Is Nothing Then rtbWrite("Please Contact Dealer", False, False, "rtbLog")
                    If e.Result IsNot Nothing AndAlso e.Result.Split("-")(0).Trim.ToLower = "Failed".ToLower Then rtbWrite("Exit Program, Verify Infoplus Path and Try Again. " & vbCrLf & "If Issue is Unresolved, Please Contact Dealer.", False, False, "rtbLog")

                Case "clientDetInitialize".ToLower
                    lblMessage_SubHead.Text = e.Result.Item2

            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
            logWrite(rtbErrorLog, "rtbName")
            Dim logMessage As String = rtbLog.Text
            ' This switch sees the status after the Try block. A validate run that started
            ' clientcheck therefore falls under clientcheck here. Its label is still empty at that
            ' point, so no mail goes out.
            Select Case galreniaDictionary("statusString").ToLower
                ' e.Result is read as a Boolean. A False validation result mails admin.
                Case "talderexValidate".ToLower : If Not e.Result Then sendEmail("admin")
                Case "clientcheck".ToLower
                    ' Both calls belong to the single-line If, so admin and user are mailed only
                    ' when the client check ended as Completed!.
                    If lblMessage_SubHead.Text = "Completed!" Then sendEmail("admin") : sendEmail("user")
            End Select
        End Try
    End Sub


#End Region

End Class
