' Runs database fix and update work on a BackgroundWorker and relays its progress back to this
' form. bw_DoWork gets a type from talderexGV.galreniaReflection, creates an instance, and invokes
' the method named by the shared "statusString" entry, passing the worker and selected elements of
' the argument array; the return value becomes e.Result. The invoked code reports back through
' ProgressChanged, where the progress percentage is a message kind rather than a percentage.
' Exceptions in either handler go to talderexErrorHandler and are not rethrown.
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    Private Sub bw_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bw.DoWork
        Try
            Dim fixsupport As Type = talderexGV.galreniaReflection({"6517", "fixsupport"})
            Dim fixSuppInitialize As Object = Activator.CreateInstance(fixsupport)

            ' If the upper bound is below 3, the array grows by seven while keeping its entries;
            ' from an upper bound of 2 that gives 9, so slot 8, written by ProgressChanged case 5,
            ' exists.
            If UBound(mdiFrmCall) < 3 Then
                ReDim Preserve mdiFrmCall(UBound(mdiFrmCall) + 7)
            End If


            ' Both sides are lowercased, so the match ignores case; an unmatched status leaves
            ' e.Result as Nothing.
            Select Case renriZa.renriZaVariables.galreniaDictionary.Item("statusString").ToLower
                Case "talderexValidate".ToLower
                    ' The argument order differs per method: here element 3 is passed before
                    ' element 2.
                    e.Result = fixsupport.GetMethod("talderexValidate").Invoke(fixSuppInitialize, {bw, e.Argument(3), e.Argument(2)})

                Case "clientcheck".ToLower
                    e.Result = fixsupport.GetMethod("clientcheck").Invoke(fixSuppInitialize, {bw, e.Argument(0), e.Argument(1)})
                Case "talderexDefUpdate".ToLower
                    e.Result = fixsupport.GetMethod("talderexDefUpdate").Invoke(fixSuppInitialize, {bw, e.Argument(0), e.Argument(1), e.Argument(2)})
                Case "updateActivate".ToLower
                    e.Result = fixsupport.GetMethod("updateActivate").Invoke(fixSuppInitialize, {e.Argument(0), e.Argument(1), e.Argument(2)})
                Case "menuRestore".ToLower
                    e.Result = fixsupport.GetMethod("menuRestore").Invoke(fixSuppInitialize, {bw, e.Argument(0)})
                Case "menuCreate".ToLower
                    e.Result = fixsupport.GetMethod("menuCreate").Invoke(fixSuppInitialize, {bw, e.Argument(0)})
                Case "talderexFixVerify".ToLower
                    ' The fixed string "ipnsupport" is appended as the last argument.
                    e.Result = fixsupport.GetMethod("talderexFixVerify").Invoke(fixSuppInitialize, {bw, e.Argument(0), e.Argument(1), e.Argument(2), e.Argument(3), "ipnsupport"})
                Case "talderexFixProceed".ToLower
                    e.Result = fixsupport.GetMethod("talderexFixProceed").Invoke(fixSuppInitialize, {bw, e.Argument(0), e.Argument(1), e.Argument(3), e.Argument(4)})
                Case "clientDetInitialize".ToLower
                    ' The whole argument is passed as one value rather than picked apart.
                    e.Result = fixsupport.GetMethod("clientDetInitialize").Invoke(fixSuppInitialize, {bw, e.Argument})
            End Select


        Catch ex As Exception
            ' An exception from an invoked method lands here, and e.Result is never set.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub bw_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bw.ProgressChanged
        Try
            Dim workerStr() As String = Nothing
            Select Case e.ProgressPercentage
                Case 0
                    ' UserState is expected as four semicolon-separated fields; the second and
                    ' third are converted to Boolean.
                    workerStr = e.UserState.Split(";")
                    rtbWrite(workerStr(0), CType(workerStr(1), Boolean), CType(workerStr(2), Boolean), workerStr(3))
                Case 1
                    ' UserState has the form "name_op_amount": "+" adds the amount and "=" sets
                    ' it, so "x_+_10" raises the bar by 10; any other op is ignored.
                    If e.UserState.Split("_")(1) = "+" Then
                        pb1.Value += e.UserState.Split("_")(2)
                    ElseIf e.UserState.Split("_")(1) = "=" Then
                        pb1.Value = e.UserState.Split("_")(2)
                    End If
                Case 2
                    If e.UserState.Split("_")(1) = "+" Then
                        pb2.Value += e.UserState.Split("_")(2)
                    ElseIf e.UserState.Split("_")(1) = "=" Then
                        pb2.Value = e.UserState.Split("_")(2)
                    End If
                Case 3
                    Select Case e.UserState
                        Case "ipnfixLog"
                            rtbErrorLog.Refresh()
                    End Select
                Case 4
                    logWrite(rtbErrorLog, e.UserState)

                Case 5
                    ' The key before the first underscore is matched case-insensitively, and only
                    ' the second field is stored, so "clientStr_ABC" puts "ABC" in mdiFrmCall(2).
                    ' Slots 1 and 6 are never written here.
                    Select Case e.UserState.Split("_")(0).ToString.ToLower
                        Case "Label4".ToLower
                            mdiFrmCall(0) = e.UserState.Split("_")(1)
                        Case "clientStr".ToLower
                            mdiFrmCall(2) = e.UserState.Split("_")(1)
                        Case "currDateStr".ToLower
                            mdiFrmCall(3) = e.UserState.Split("_")(1)
                        Case "valStr".ToLower
                            mdiFrmCall(4) = e.UserState.Split("_")(1)
                        Case "typStr".ToLower
                            mdiFrmCall(5) = e.UserState.Split("_")(1)
                        Case "enddate".tolower
                            mdiFrmCall(7) = e.UserState.Split("_")(1)
                        Case "contract".tolower
                            mdiFrmCall(8) = e.UserState.Split("_")(1)
                    End Select
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
End Class
