' Reads the sync defaults table def_0002_sync_defaults from the "def" database into a DataTable
' and selects rows by fldgroup, fldid, fldtype and flddescription. One link writes a push status
' report to rtbLog, another lists enabled counters in clbTerminals, and a third gates a sync
' before running it. That gate requires typed confirmation text, an "open" financial-year status
' and no push running at another counter, then dispatches to syncData or UploadDownloadData by
' this counter's activation type. Each handler re-reads the table on every click, and the handlers
' that lock pnlMenu restore it in Finally, even on failure.
Imports renriZa
Imports vallaDex
Imports MySql.Data.MySqlClient
Imports MySqlBackup

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

    Private talderexGV As New renriZaVariables
    ''' <summary>
    ''' Runs the table and scalar queries for every handler in this form.
    ''' </summary>
    Private WithEvents talderexDbsTool As New talderexDatabaseTools

    Dim cPnl As New cPanelClass
    ''' <summary>
    ''' Holds the string array passed as the first constructor argument; its first element becomes
    ''' trnType.
    ''' </summary>
    Dim mdiFrmCall As String() = {""}
    Private trnType As String = String.Empty
    Private ra As String = String.Empty
    Private countInt As Integer = 0
    Private linkClickedStr As String = String.Empty

    Private syncCancelFlag As Boolean = False
    Private logString As String = String.Empty
    ''' <summary>
    ''' Set from the flddescription of this counter's activate/productid row, upper-cased, and kept
    ''' between clicks; it is compared lower-cased when choosing the sync action.
    ''' </summary>
    Private syncType As String = String.Empty
    ''' <summary>
    ''' parString(0) must be a String array whose first element is the transaction type, and
    ''' parString(1) must be an talderexRAFiles. A bad or short argument list throws before
    ''' InitializeComponent, leaving the form without its controls.
    ''' </summary>
    Public Sub New(ByVal ParamArray parString() As Object)

        Try
            mdiFrmCall = CType(parString(0), String())
            userSpec = CType(parString(1), renriZa.talderexRAFiles)

            trnType = mdiFrmCall(0)

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            talderexGV.setFormStyleOf(Me)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    Private Sub linklblExit_Click(sender As Object, e As EventArgs) Handles linklblExit.Click
        Try
            ' Mono: the label still handles this mouse-up after Click returns, and a label disposed
            ' by the close then ends the program; the form closes once the click is handled.
            BeginInvoke(Sub() Me.Close())
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub lnllblSyncStatus_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnllblSyncStatus.LinkClicked

        Try

            pnlMenu.Enabled = False

            Dim databaseName As String = ""
            Dim syncDBString As String = ""

            Dim syncCounter As String
            Dim pushDate As String
            Dim viewedDate As String = ""

            Dim selectedSyncCounter As String
            Dim selectedSyncDate As String
            Dim pushState As String

            rtbLog.Text = ""
            pnlSyncSettings.Visible = False

            ' pb1 is bumped after the database name, the table load, the Compute call and the
            ' report body (four steps), and is then forced to its maximum of 5; pb2 counts the two
            ' report sections.
            pb1.Maximum = 5
            pb1.Value = 0
            pb2.Maximum = 2
            pb2.Value = 0

            databaseName = talderexGV.talderexDatabaseName("def", True, "")
            pb1.Value = pb1.Value + 1
            syncDBString = "select * from `" & databaseName & "`.`def_0002_sync_defaults`"
            Dim dtSyncdefaults As DataTable

            dtSyncdefaults = talderexDbsTool.GetListTable(syncDBString, 1, True)
            pb1.Value = pb1.Value + 1

            ' Compute returns an Object; if no lastCounterPush Date row exists it returns DBNull,
            ' the cast to String throws, and the Catch reports the failure.
            pushDate = CType(dtSyncdefaults.Compute("MAX(fldvalue)", "fldgroup = 'lastCounterPush' AND fldtype = 'Date'"), String)

            pb1.Value = pb1.Value + 1
            ' If no row matches, FirstOrDefault returns Nothing and the indexer throws. The Catch
            ' reports it, and the Finally re-enables pnlMenu.
            viewedDate = dtSyncdefaults.Select("fldid = '" & renriZa.renriZaVariables.galreniaDictionary("counterNo") &
                                               "' AND fldgroup = 'lastCounterPush' AND fldtype = 'Date'").FirstOrDefault()("fldvalue").ToString.ToLower

            ' This is a string comparison, not a date comparison, so it orders pushes correctly
            ' only if fldvalue holds dates whose text order matches date order, such as
            ' zero-padded year-month-day.
            If pushDate > viewedDate Then
                rtbWrite("Updates may be available", True, True, "rtbLog")
            Else
                rtbWrite("Syncronise Up-to-date", True, True, "rtbLog")
            End If
            rtbWrite("*********************", True, True, "rtbLog")
            rtbWrite("", True, True, "rtbLog")
            rtbWrite("Sync Date --- " & dtSyncdefaults.Select("fldgroup = 'syncDate' AND fldid = 'startdate' and fldtype = 'Date'").FirstOrDefault()("fldvalue").ToString.ToLower, True, True, "rtbLog")
            rtbWrite("*********************", True, True, "rtbLog")
            rtbWrite("", True, True, "rtbLog")

            pb2.Value = pb2.Value + 1

            rtbWrite("Last Sync Parameters ", True, True, "rtbLog")
            selectedSyncCounter = ""
            ' Reads the current push status, lower-cased, which decides the parameter group
            ' reported below.
            pushState = dtSyncdefaults.Select("fldgroup = 'pushStatus' AND fldid = 'Status' AND fldDescription = 'Current Push Status'").FirstOrDefault()("fldvalue").ToString.ToLower

            ' A completed push reports the counter and date from the lastPush group; any other
            ' state reports them from pushStatus, the push still in progress or left unfinished.
            If pushState = "Completed".ToLower Then
                selectedSyncCounter = "lastPush"
            Else
                selectedSyncCounter = "pushStatus"
            End If

            syncCounter = dtSyncdefaults.Select("fldgroup = '" & selectedSyncCounter & "' AND fldid = 'Counter'").FirstOrDefault()("fldvalue").ToString.ToLower

            selectedSyncDate = dtSyncdefaults.Select("fldgroup = '" & selectedSyncCounter & "' AND fldid = 'Date'").FirstOrDefault()("fldvalue").ToString.ToLower


            rtbWrite("State --- " & pushState, True, True, "rtbLog")
            rtbWrite("Counter No --- " & syncCounter, True, True, "rtbLog")
            rtbWrite("Date --- " & selectedSyncDate, True, True, "rtbLog")
            rtbWrite("*********************", True, True, "rtbLog")
            rtbWrite("", True, True, "rtbLog")

            pb2.Value = pb2.Value + 1

            rtbWrite("Remote Counters", True, True, "rtbLog")

            ' One row per terminal counter; fldid is the counter number and flddescription marks
            ' it enabled.
            Dim drCounters() As DataRow = dtSyncdefaults.Select("fldgroup = 'syncdate' and fldtype = 'counterFlag'")
            For Each dr As DataRow In drCounters
                rtbWrite("Counter No " & dr("fldid"), False, True, "rtbLog")

                ' Only the exact text ENABLE counts as Active; any other value, including
                ' different casing, is reported as inActive.
                If dr("flddescription") = "ENABLE" Then
                    rtbWrite(" --- Active, ", False, True, "rtbLog")
                Else
                    rtbWrite(" --- inActive, ", False, True, "rtbLog")
                End If
                rtbWrite(dr("fldvalue") & ", ", False, True, "rtbLog")

                ' If a listed counter has no lastCounterPush Date row, this throws after part of
                ' its line is written, and the remaining counters are skipped.
                viewedDate = dtSyncdefaults.Select("fldid = '" & dr("fldid") & "' " &
                                                   "AND fldgroup = 'lastCounterPush' AND fldtype = 'Date'").FirstOrDefault()("fldvalue").ToString.ToLower

                rtbWrite("Updated on --- " & viewedDate, True, True, "rtbLog")

            Next

            pb1.Value = pb1.Value + 1
            pb1.Value = pb1.Maximum
            pb2.Value = pb2.Maximum
            rtbWrite(".............Sucsessfully completed...........", True, True, "rtbLog")

            pnlMenu.Enabled = True


        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
            ' Repeats the re-enable from the Try so the menu also comes back when a lookup above
            ' throws.
            pnlMenu.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Fills clbTerminals with the enabled counters only and shows the settings panel for them.
    ''' </summary>
    Private Sub lnklblDisableCounter_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblDisableCounter.LinkClicked
        Try
            ' lnklblDisableUpdate stays off until the list is rebuilt; if loading throws, the
            ' empty Finally leaves it disabled.
            lnklblDisableUpdate.Enabled = False
            Dim databaseName As String = ""
            Dim syncDBString As String = ""

            Dim dtSyncdefaults As DataTable

            rtbLog.Text = ""
            pnlSyncSettings.Visible = True

            databaseName = talderexGV.talderexDatabaseName("def", True, "")

            syncDBString = "select * from `" & databaseName & "`.`def_0002_sync_defaults`"


            dtSyncdefaults = talderexDbsTool.GetListTable(syncDBString, 1, True)

            ' Clears the list first, so each click rebuilds it from fresh rows instead of
            ' appending duplicates.
            clbTerminals.Items.Clear()
            Dim drCounters() As DataRow = dtSyncdefaults.Select("fldgroup = 'syncdate' AND fldtype = 'counterFlag' AND flddescription = 'ENABLE'")
            For Each dr As DataRow In drCounters
                clbTerminals.Items.Add(dr("fldid"))
            Next

            lnklblDisableUpdate.Enabled = True

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub linklblSyncData_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linklblSyncData.LinkClicked
        Dim allowSync As Boolean = False
        Try
            Dim dtSyncdefaults As DataTable

            Dim syncStatus As String
            Dim syncCounter As String
            Dim viewedDate As String
            Dim pushDate As String

            rtbLog.Text = ""
            actlog.Text = ""
            pnlMenu.Enabled = False

            ' The confirmation check ignores case: "proceed" or "ForceSync" also pass.
            Select Case txtConfirm.Text.ToUpper
                Case "PROCEED", "FORCESYNC"
                    allowSync = True
            End Select

            If allowSync = False Then
                rtbWrite("Type Confirmation Text.....", True, True, "rtbLog")
                rtbWrite("PROCEED", True, True, "rtbLog")
                rtbWrite("And try again.", True, True, "rtbLog")
            End If

            If allowSync = True Then
                ' Looks up flddescription for this company and database year in the financial year
                ' table; sync is allowed only when it reads "open" in any case.
                Dim databaseyear As String = talderexDbsTool.talderexScalarDataValue("flddescription",
                                                                 CType(talderexGV.talderexListObject(renriZaVariables.dlistInfoplus,
                                                                    "=", "Value", "0011", "", "TableFinancialYear", "", ""), String),
                                                                 "fldtype = '" & renriZaVariables.galreniaDictionary("companyId") & "' AND " _
                                                                 & "fldid = '" & renriZaVariables.galreniaDictionary("databaseYear") & "'", False)

                If databaseyear.ToLower <> "OPEN".ToLower Then
                    rtbWrite("Sync Status not Open", True, True, "rtbLog")
                    rtbWrite("Try Reset Sync Status or", True, True, "rtbLog")
                    rtbWrite("try again later.", True, True, "rtbLog")
                    allowSync = False
                End If
            End If

            ' The table is loaded below only when allowSync is still True, and every later use of
            ' it also requires allowSync.
            dtSyncdefaults = Nothing

            If allowSync = True Then
                Dim databaseName As String = ""
                Dim syncDBString As String = ""

                rtbLog.Text = ""

                pnlSyncSettings.Visible = False

                databaseName = talderexGV.talderexDatabaseName("def", True, "")

                syncDBString = "select * from `" & databaseName & "`.`def_0002_sync_defaults`"


                dtSyncdefaults = talderexDbsTool.GetListTable(syncDBString, 1, True)

                ' A push marked Running blocks sync only when another counter owns it; a Running
                ' push owned by this counter is allowed to go on.
                syncStatus = dtSyncdefaults.Select("fldgroup = 'pushStatus' AND fldid = 'Status'").FirstOrDefault()("fldvalue").ToString.ToLower

                syncCounter = dtSyncdefaults.Select("fldgroup = 'pushStatus' AND fldid = 'Counter'").FirstOrDefault()("fldvalue").ToString

                If syncStatus = "Running".ToLower Then
                    If syncCounter <> renriZaVariables.galreniaDictionary("counterNo") Then
                        allowSync = False
                        rtbWrite("Sync in Progress at terminal " & syncCounter, True, True, "rtbLog")
                        rtbWrite("Please try later!", True, True, "rtbLog")
                    End If
                End If

            End If

            If allowSync = True Then
                ' Takes the action (Synchronise, Upload or Download) from the activate/productid
                ' row for this counter.
                syncType = dtSyncdefaults.Select("fldgroup = 'activate' AND fldtype = 'productid' AND fldid = '" &
                                                 renriZaVariables.galreniaDictionary("counterNo") & "'").FirstOrDefault()("flddescription").ToString.ToUpper
            End If

            ' Leaving here still runs Finally, so pnlMenu is re-enabled on every refused attempt.
            If allowSync = False Then
                Exit Sub
            End If

            ' An activation type outside the three cases does nothing and leaves the log as
            ' written so far.
            Select Case syncType.ToLower
                Case "Synchronise".ToLower
                    ' This match ignores case, like the gate above. FORCESYNC skips the
                    ' up-to-date check and goes straight to syncData.
                    If txtConfirm.Text.ToUpper = "PROCEED" Then
                        pushDate = CType(dtSyncdefaults.Compute("MAX(fldvalue)", "fldgroup = 'lastCounterPush' AND fldtype = 'Date'"), String)

                        viewedDate = dtSyncdefaults.Select("fldid = '" & renriZa.renriZaVariables.galreniaDictionary("counterNo") &
                                                           "' AND fldgroup = 'lastCounterPush' AND fldtype = 'Date'").FirstOrDefault()("fldvalue").ToString.ToLower

                        ' Same text-order date comparison as the status report; when this counter
                        ' already holds the latest push, sync is refused until FORCESYNC is typed.
                        If pushDate > viewedDate Then
                            rtbWrite("Updates may be available", True, True, "rtbLog")
                        Else
                            allowSync = False
                            rtbWrite("Up-to-date", True, True, "rtbLog")
                            rtbWrite("Type Confirmation Text.....", True, True, "rtbLog")
                            rtbWrite("FORCESYNC", True, True, "rtbLog")
                            rtbWrite("And try again.", True, True, "rtbLog")
                        End If
                    End If

                    If allowSync = True Then
                        syncData(dtSyncdefaults)
                    End If

                ' Upload and Download share one routine and skip the up-to-date check that
                ' Synchronise performs.
                Case "Upload".ToLower
                    UploadDownloadData(dtSyncdefaults)
                Case "Download".ToLower
                    UploadDownloadData(dtSyncdefaults)
            End Select
            pnlMenu.Enabled = True

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            ' The message also goes to rtbLog, so the user sees why the sync stopped.
            rtbWrite(ex.Message, True, True, "rtbLog")
            pnlMenu.Enabled = True
        Finally
            pnlMenu.Enabled = True
        End Try
    End Sub

End Class
