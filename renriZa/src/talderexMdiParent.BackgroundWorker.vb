' Runs long posting, backup, restore and file jobs on the BackgroundWorker bw, and handles the
' parent form's tab, panel and link events. The job is picked by the code in mdiFrmCall(0), and
' generalStringVar supplies its argument. For some codes, DoWork marks the current financial-year
' row as SYNC before the job and sets it back to OPEN in its Finally block. The posting branch
' returns its status string in e.Result, which RunWorkerCompleted shows in the status strip. The
' tab mouse-move handler stores the index of the hovered tab in _hotTabIndex, and the close-menu
' handlers read it to choose which tabs to dispose.
Imports MySql.Data.MySqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports System.ComponentModel

Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

#Region "Subs for MDI"

    ''' <summary>
    ''' The work runs in two Select blocks over the same code. The first marks the year row. The
    ''' second builds the job class by reflection and calls one method by name through GetMethod and
    ''' Invoke. Invoke returns an Object, which is assigned to the String postStatus.
    ''' </summary>
    Private Sub bw_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bw.DoWork
        ' yearSynced is set only once the SYNC update has returned, so Finally reopens only a row
        ' this call changed. Codes 0039 and 9611 are not in the first list, so they never mark or
        ' reopen the row.
        Dim yearSynced As Boolean = False
        Dim updatePost As Integer
        Dim ovipnClass As New talderexDatabaseTools
        Try
            'Variable
            Dim cipnClass As Type
            Dim ovipnObject As Object
            Dim sSQLCommand As String
            Dim postStatus As String = String.Empty

            'Worker
            updatePost = 0

            'Check form
            Select Case mdiFrmCall(0)
                ' The row is matched on companyId and databaseYear, and its description becomes
                ' "SYNC," followed by counterNo. Appending "" turns a missing Nothing value into
                ' an empty string before MySqlHelper.EscapeString escapes the quotes.
                Case "0030", "0031", "0035", "6801", "SR01", "J001", "0032", "0033"
                    'Update yearend if yes enable consolidate to talderex year and chart of accounts
                    updatePost = ovipnClass.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("talderex", False, "") & "." & _
                                                           talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "0011", "", "TableFinancialYear", "", "") & " " & _
                                                           "SET `flddescription`= 'SYNC," & MySqlHelper.EscapeString(renriZaVariables.galreniaDictionary("counterNo") & "") & "' WHERE " & _
                                                           "fldtype = '" & MySqlHelper.EscapeString(renriZaVariables.galreniaDictionary("companyId") & "") & "' AND " & _
                                                           "fldid = '" & MySqlHelper.EscapeString(renriZaVariables.galreniaDictionary("databaseYear") & "") & "'", 0, False)
                    ' If the update throws, execution jumps to Catch before this line. yearSynced
                    ' then stays False and Finally leaves the row alone.
                    yearSynced = True
            End Select

            'Check form
            Select Case mdiFrmCall(0)
                ' Posting branch: each code reads an ENABLE switch from the defaults table, then
                ' calls either an sp method with "pcurrent" or a bulk or trial method.
                Case "0030", "0031", "0035", "6801", "SR01", "J001", "9611"
                    'Load class object
                    cipnClass = talderexGV.galreniaReflection("6519", "galreniaPostingMethods")

                    'Create Instance
                    ovipnObject = Activator.CreateInstance(cipnClass)

                    'Parameter object
                    Dim postSettings() As Object
                    Dim postSP As String
                    Dim postSettingValue As String = Nothing

                    'Extended Posting
                    postSP = talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "0034", "", "TableDefaults", "", "")
                    ' The lookup returns a table name whose text before the first underscore names
                    ' the database. For example, "abc_defaults" resolves the database for "abc"
                    ' and becomes that database's name followed by ".abc_defaults".
                    postSP = talderexGV.talderexDatabaseName(postSP.Split("_")(0), False, "") & "." & postSP

                    Select Case mdiFrmCall(0)
                        Case "0030"
                            postSettingValue = ovipnClass.talderexScalarDataValue("fldvalue", postSP, "fldgroup = '0034' AND flddescription = 'Accounts Bulk Post SP'", False)
                            ' Only the exact text "ENABLE" selects the stored-procedure path. A
                            ' missing row, or any other value or casing, takes the Else path.
                            If postSettingValue = "ENABLE" Then
                                ' For code 0030, the sp path also passes generalStringVar.
                                postSettings = New Object() {"pcurrent", generalStringVar}
                                postStatus = cipnClass.GetMethod("spAccountsPost").Invoke(ovipnObject, postSettings)
                            Else
                                postStatus = cipnClass.GetMethod("bulkPostingAccounts").Invoke(ovipnObject, New Object() {})
                            End If
                        Case "0031"
                            postSettingValue = ovipnClass.talderexScalarDataValue("fldvalue", postSP, "fldgroup = '0034' AND flddescription = 'Inventory Bulk Post SP'", False)
                            If postSettingValue = "ENABLE" Then
                                postSettings = New Object() {"pcurrent"}
                                postStatus = cipnClass.GetMethod("spInventoryPost").Invoke(ovipnObject, postSettings)
                            Else
                                postStatus = cipnClass.GetMethod("bulkPostingInventory").Invoke(ovipnObject, New Object() {})
                            End If
                        Case "0035"
                            postSettingValue = ovipnClass.talderexScalarDataValue("fldvalue", postSP, "fldgroup = '0034' AND flddescription = 'Trial Balance Post SP'", False)
                            If postSettingValue = "ENABLE" Then
                                postSettings = New Object() {"pcurrent"}
                                postStatus = cipnClass.GetMethod("spTrialPost").Invoke(ovipnObject, postSettings)
                            Else
                                ' For code 0035, generalStringVar goes to the non-sp trial method.
                                postSettings = New Object() {generalStringVar}
                                postStatus = cipnClass.GetMethod("trialPostingAccounts").Invoke(ovipnObject, postSettings)
                            End If
                        Case "6801"
                            ' Codes 6801, SR01 and J001 read the same 'Trial Balance Post SP'
                            ' setting as 0035, so one switch governs all four.
                            postSettingValue = ovipnClass.talderexScalarDataValue("fldvalue", postSP, "fldgroup = '0034' AND flddescription = 'Trial Balance Post SP'", False)
                            If postSettingValue = "ENABLE" Then
                                postSettings = New Object() {"pcurrent"}
                                postStatus = cipnClass.GetMethod("spTextilePost").Invoke(ovipnObject, postSettings)
                            Else
                                postStatus = cipnClass.GetMethod("bulkPostingBooking").Invoke(ovipnObject, New Object() {})
                            End If
                        Case "SR01"
                            postSettingValue = ovipnClass.talderexScalarDataValue("fldvalue", postSP, "fldgroup = '0034' AND flddescription = 'Trial Balance Post SP'", False)
                            If postSettingValue = "ENABLE" Then
                                postSettings = New Object() {"pcurrent"}
                                postStatus = cipnClass.GetMethod("spSerialPost").Invoke(ovipnObject, postSettings)
                            Else
                                postStatus = cipnClass.GetMethod("bulkPostingSerial").Invoke(ovipnObject, New Object() {})
                            End If
                        Case "J001"
                            postSettingValue = ovipnClass.talderexScalarDataValue("fldvalue", postSP, "fldgroup = '0034' AND flddescription = 'Trial Balance Post SP'", False)
                            ' J001 has no Else, so when the setting is not ENABLE no method runs
                            ' and e.Result gets the empty postStatus.
                            If postSettingValue = "ENABLE" Then
                                postSettings = New Object() {"pcurrent"}
                                postStatus = cipnClass.GetMethod("spServicePost").Invoke(ovipnObject, postSettings)
                            End If
                        Case "9611"
                            ' Code 9611 reads no setting and always calls spTempPost.
                            postSettings = New Object() {"pcurrent"}
                            postStatus = cipnClass.GetMethod("spTempPost").Invoke(ovipnObject, postSettings)
                    End Select

                    'Return process value
                    e.Result = postStatus

                ' In this branch, postStatus is never copied into e.Result, so RunWorkerCompleted
                ' sees Nothing and clears the status text.
                Case "0032", "0033", "0039"
                    'Load class object
                    cipnClass = talderexGV.galreniaReflection("6516", "galreniaToolsMethods")

                    'Create Instance
                    ovipnObject = Activator.CreateInstance(cipnClass)

                    'Check method
                    Dim checkMethod As String = mdiFrmCall(0)
                    Select Case checkMethod
                        Case "0032"
                            ' The first comma-separated token is lowercased and compared with
                            ' lowercased literals, so the match ignores case. For example,
                            ' "Dump,x" gives "dump" and calls talderexBackUpDump. A token that
                            ' matches no case calls nothing.
                            Dim octrlFunction As String = (generalStringVar.Split(",")(0)).ToLower
                            Select Case octrlFunction
                                Case "ENCRYPT".ToLower
                                    ' Only the ENCRYPT call passes a second argument, Nothing,
                                    ' alongside the full generalStringVar.
                                    postStatus = cipnClass.GetMethod("talderexBackUpAllDatabases").Invoke(ovipnObject, New Object() {generalStringVar, Nothing})
                                Case "SECURE".ToLower
                                    postStatus = cipnClass.GetMethod("talderexBackUpCopyFolder").Invoke(ovipnObject, New Object() {generalStringVar})
                                Case "DUMP".ToLower
                                    postStatus = cipnClass.GetMethod("talderexBackUpDump").Invoke(ovipnObject, New Object() {generalStringVar})
                            End Select

                        Case "0033"
                            postStatus = cipnClass.GetMethod("talderexRestoreAllDatabases").Invoke(ovipnObject, New Object() {generalStringVar})

                        Case "0039"
                            postStatus = cipnClass.GetMethod("talderexExecuteFile").Invoke(ovipnObject, New Object() {generalStringVar})
                    End Select
            End Select

        Catch ex As Exception
            ' The exception is handled here rather than rethrown, so RunWorkerCompleted sees no
            ' error and a Result that may be unset.
            renriZaVariables.talderexErrorHandler(ex)
        Finally
            'Updated yearend back to open once the job set it to SYNC, whether or not the job completed
            If yearSynced Then
                ' Because this runs in Finally, the row returns to OPEN after success, after a
                ' caught exception, or after a job that returned early.
                updatePost = ovipnClass.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("talderex", False, "") & "." & _
                                                       talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "0011", "", "TableFinancialYear", "", "") & " " & _
                                                       "SET `flddescription`= 'OPEN' WHERE " & _
                                                       "fldtype = '" & MySqlHelper.EscapeString(renriZaVariables.galreniaDictionary("companyId") & "") & "' AND " & _
                                                       "fldid = '" & MySqlHelper.EscapeString(renriZaVariables.galreniaDictionary("databaseYear") & "") & "'", 0, False)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' BackgroundWorker raises ProgressChanged on the thread that started it, so the controls can
    ''' be set here directly. The status text is read from the shared dictionary entry statusString
    ''' rather than from e.UserState.
    ''' </summary>
    Private Sub bw_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bw.ProgressChanged
        Try
            'Set the percentage completed
            tsbPg.Value = e.ProgressPercentage

            'Set label of the percentage
            pgText.Text = e.ProgressPercentage & "%"

            'Set the string of the status
            tsbStatus.Text = renriZaVariables.galreniaDictionary("statusString")

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Resets the progress bar and its label, then decides what the status strip shows.
    ''' </summary>
    Private Sub bw_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw.RunWorkerCompleted
        Try
            tsbPg.Value = 0
            pgText.Text = String.Empty

            ' A Nothing result, as from the tools branch or after an exception, clears the status.
            If e.Result IsNot Nothing Then
                ' "TRUE" means success and clears the text. Any other string, including an empty
                ' one, is shown as the status message.
                If e.Result = "TRUE" Then
                    tsbStatus.Text = String.Empty
                Else
                    tsbStatus.Text = e.Result
                End If
            Else
                tsbStatus.Text = String.Empty
            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Recomputed on every move, so _hotTabIndex holds the tab under the cursor, or -1 when none
    ''' is. The context-menu handlers run after the last move and use this value.
    ''' </summary>
    Private Sub TabForms_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabForms.MouseMove
        Try
            _hotTabIndex = -1
            ' CType throws if sender is not a TabControlEx, and the Catch handles it.
            Dim tabControlIsender As TabControlEx = CType(sender, TabControlEx)
            For i As Integer = 0 To tabControlIsender.TabPages.Count - 1
                If tabControlIsender.GetTabRect(i).Contains(e.Location) Then
                    _hotTabIndex = i
                    Exit For
                End If
            Next

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Closes every tab from index 1 up except the hovered one. Index 0 is never closed.
    ''' </summary>
    Private Sub CloseAllButToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseAllButToolStripMenuItem.Click
        Try
            Dim tabPageToClose As TabPage
            Dim objectToClose As Form

            ' Walks backwards, so disposing a page only shifts pages that have already been
            ' visited. With [home,A,B,C] and _hotTabIndex 2: i=3 closes C, i=2 is skipped, and i=1
            ' closes A, leaving [home,B].
            For i As Integer = TabForms.TabPages.Count - 1 To 1 Step -1

                ' When _hotTabIndex is -1 or 0, no index in the loop matches it, so every tab but
                ' the home tab is closed.
                If Not i = _hotTabIndex Then
                    tabPageToClose = TabForms.TabPages(i)
                    objectToClose = tabPageToClose.Tag
                    ' Each page's Tag holds the child Form shown in it. The form is disposed
                    ' before its page.
                    objectToClose.Dispose()
                    tabPageToClose.Dispose()
                End If
            Next
            ' After the loop, index 1 is the tab that was kept, as long as the hovered tab was not
            ' the home tab; when it was, no tab is left but the home tab.
            If TabForms.TabPages.Count > 1 Then
                TabForms.SelectedTab = TabForms.TabPages(1)
                objectToClose = TabForms.SelectedTab.Tag
                ' Selecting the form after making its tab current brings that kept child to the
                ' front.
                objectToClose.Select()
            End If
            ' Mono: MdiChildActivate, as in ActiveMdiChild_FormClosed.
            If MdiChildren.Length = 0 Then ActivateMdiChild(Nothing)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Closes every page except the one named tabHome. It keys on the name, not the index as the
    ''' other close handlers do.
    ''' </summary>
    Private Sub CloseAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseAllToolStripMenuItem.Click
        Try
            Dim tabPageToClose As TabPage
            Dim objectToClose As Form

            ' Mono: TabPages enumerates the live collection, so a page disposed in the loop skips
            ' the next one; the loop walks a copy.
            For Each tbp As TabPage In TabForms.TabPages.Cast(Of TabPage).ToList
                If tbp.Name <> "tabHome" Then
                    tabPageToClose = tbp
                    objectToClose = tabPageToClose.Tag
                    objectToClose.Dispose()
                    tabPageToClose.Dispose()
                End If
            Next
            ' Mono: MdiChildActivate, as in ActiveMdiChild_FormClosed.
            If MdiChildren.Length = 0 Then ActivateMdiChild(Nothing)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Closes only the hovered tab. Because the loop starts at 1, the tab at index 0 can never be
    ''' closed here.
    ''' </summary>
    Private Sub CloseThisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseThisToolStripMenuItem.Click
        Try
            Dim tabPageToClose As TabPage
            Dim objectToClose As Form

            ' The upper bound is fixed when the loop starts. At most one i equals _hotTabIndex, so
            ' the pages that shift after the disposal are not read again.
            For i As Integer = 1 To TabForms.TabPages.Count - 1 Step 1

                ' When _hotTabIndex is -1 or 0, nothing is closed.
                If i = _hotTabIndex Then
                    tabPageToClose = TabForms.TabPages(i)
                    objectToClose = tabPageToClose.Tag
                    objectToClose.Dispose()
                    tabPageToClose.Dispose()
                End If
            Next
            ' Mono: MdiChildActivate, as in ActiveMdiChild_FormClosed.
            If MdiChildren.Length = 0 Then ActivateMdiChild(Nothing)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub talderexMdiParent_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' Stretches the loading panel to the form's width once the form is first displayed.
            pnlLoading.Width = Me.Width
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub pnlipLogo_Click(sender As Object, e As EventArgs) Handles pnlipLogo.Click
        Try
            Dim websiteAddress As String = "https://www.vendor-site.example/"
            ' Process.Start on a web address opens it with the system's default handler, usually
            ' the browser.
            Process.Start(websiteAddress)

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub LinkLabel1_Click(sender As Object, e As EventArgs) Handles lnklblselrelix.Click
        Try
            Dim websiteAddress As String = "https://www.vendor-site.example/"
            ' Same action as the logo click.
            Process.Start(websiteAddress)

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub btnSlide_Click(sender As Object, e As EventArgs) Handles btnSlide.Click
        Try
            ' Widths 25 and 150 are the collapsed and expanded states. Any width other than 25
            ' counts as expanded, so the next click collapses the panel.
            If pnlSideBase.Width = 25 Then
                pnlSideBase.Width = 150
                btnSlide.Text = "<<"
            Else
                pnlSideBase.Width = 25
                btnSlide.Text = ">>"
            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

#End Region

End Class
