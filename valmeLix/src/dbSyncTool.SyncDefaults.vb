' Keeps the sync bookkeeping rows of the "def" database current for several terminals that push
' data to a shared MySQL server. After a push, updatePushStatusServerDefaults records global and
' per-terminal push data and moves this terminal's round flag through 0, 1 and 2; when every
' enabled terminal reaches 2, it resets the round start date and all flags.
' updateServerSyncTrackTable stamps updated_at on each listed sync table. The two link handlers
' disable the checked terminals, or re-enable this terminal only when it has no pending updates,
' and recount activeCounters. Each routine opens its own connection from talderexGV and runs its
' statements without a transaction, so a failure keeps earlier updates.
Imports System.Net.Mail
Imports System.Data
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports MySql.Data.Types
Imports Microsoft.VisualBasic
Imports System.IO.Path

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' updateType is matched case-insensitively; any value other than the two handled ones runs
    ''' nothing and still returns True. "pushDefaults" dereferences dTableDefaultsOf, so it needs a
    ''' snapshot of def_0002_sync_defaults. Every value read from that snapshot is from before this
    ''' call's own updates, which the flag arithmetic below allows for.
    ''' </summary>
    Function updatePushStatusServerDefaults(ByVal updateType As String, ByVal valueOf As String, Optional ByVal dTableDefaultsOf As DataTable = Nothing) As Boolean
        Dim MyConn1 As MySqlConnection = Nothing
        Try
            Dim MyCmd As MySqlCommand
            ' The Finally block disposes this connection even when opening or a later statement
            ' fails.
            MyConn1 = talderexGV.talderexDbsConnection(True)
            MyConn1.Open()
            MyCmd = New MySqlCommand
            MyCmd.Connection = MyConn1
            MyCmd.CommandType = CommandType.Text

            Dim ExstCmdString As String = String.Empty
            Dim talderexDefSyncName As String = talderexGV.talderexDatabaseName("def", True, "")
            Select Case updateType.ToLower
                Case "pushStatus".ToLower
                    ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `fldvalue` = @fldvalue WHERE fldgroup = 'pushStatus' AND fldid = 'Status'"
                    MyCmd.CommandText = ExstCmdString
                    MyCmd.Parameters.Clear()
                    ' If(valueOf, String.Empty) turns Nothing into an empty string, so the
                    ' parameter is never null.
                    MyCmd.Parameters.AddWithValue("@fldvalue", If(valueOf, String.Empty))
                    ' ra holds the affected-row count as text; UPDATE never inserts, so a missing
                    ' row just yields "0".
                    ra = CStr(MyCmd.ExecuteNonQuery)
                Case "pushDefaults".ToLower
                    Dim counterFlag As String
                    ' The global last-push date and counter are written first, before any flag
                    ' logic can fail.
                    ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `fldvalue` = @fldvalue WHERE fldgroup = 'lastPush' AND fldid = 'Date'"
                    MyCmd.CommandText = ExstCmdString
                    MyCmd.Parameters.Clear()
                    MyCmd.Parameters.AddWithValue("@fldvalue", If(valueOf, String.Empty))
                    ra = CStr(MyCmd.ExecuteNonQuery)
                    ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `fldvalue` = @fldvalue WHERE fldgroup = 'lastPush' AND fldid = 'Counter'"
                    MyCmd.CommandText = ExstCmdString
                    MyCmd.Parameters.Clear()
                    ' counterNo identifies this terminal; it is the fldid of both its counterFlag
                    ' row and its lastCounterPush row.
                    MyCmd.Parameters.AddWithValue("@fldvalue", renriZa.renriZaVariables.galreniaDictionary("counterNo"))
                    ra = CStr(MyCmd.ExecuteNonQuery)
                    ' When this terminal has no counterFlag row, FirstOrDefault yields Nothing and
                    ' ToUpper throws, so the Catch returns False while the two updates above stay
                    ' applied.
                    counterFlag = (From myRow1 As DataRow In dTableDefaultsOf.Select("fldgroup = 'syncdate' AND fldtype = 'counterFlag' AND fldid = '" & renriZa.renriZaVariables.galreniaDictionary("counterNo") & "'") Select flddescription = myRow1("flddescription").ToString()).FirstOrDefault.ToUpper()
                    If counterFlag.ToUpper() = "ENABLE" Then
                        ' activeCounters stays a string; the comparisons below convert it to a
                        ' number.
                        Dim activeCounters As String = (From myRow1 As DataRow In dTableDefaultsOf.Select("fldgroup = 'syncdate' AND fldid = 'activeCounters'") Select fldvalue = myRow1("fldvalue").ToString()).FirstOrDefault
                        ' This terminal's own row satisfies the filter because it is ENABLE, so
                        ' CopyToDataTable gets at least one row.
                        Dim dTableCountFlags As DataTable = dTableDefaultsOf.Select("fldgroup = 'syncdate' AND fldtype = 'counterFlag' AND flddescription = 'ENABLE'").CopyToDataTable
                        ' fldvalue is text, so a temporary Int32 expression column lets Compute
                        ' sum it as numbers; the column is removed right after the sum.
                        dTableCountFlags.Columns.Add("fldvalueInt", GetType(Integer))
                        dTableCountFlags.Columns("fldvalueInt").Expression = "Convert(fldvalue, 'System.Int32')"
                        Dim sumCounterFlags As Integer = dTableCountFlags.Compute("Sum(fldvalueInt)", "")
                        dTableCountFlags.Columns.Remove("fldvalueInt")

                        Select Case sumCounterFlags
                            Case Is < activeCounters
                                ' Flag 1 marks this terminal's first push in the current round.
                                ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `fldvalue` = '1' WHERE fldgroup = 'syncdate' AND fldtype = 'counterFlag' AND `fldid` = @fldid"
                                MyCmd.CommandText = ExstCmdString
                                MyCmd.Parameters.Clear()
                                MyCmd.Parameters.AddWithValue("@fldid", renriZa.renriZaVariables.galreniaDictionary("counterNo"))
                                ra = CStr(MyCmd.ExecuteNonQuery)
                            Case Is >= activeCounters
                                ' Flag 2 marks a later push in the same round.
                                ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `fldvalue` = '2' WHERE `fldgroup` = 'syncdate' AND `fldtype` = 'counterFlag' AND `fldid` = @fldid"
                                MyCmd.CommandText = ExstCmdString
                                MyCmd.Parameters.Clear()
                                MyCmd.Parameters.AddWithValue("@fldid", renriZa.renriZaVariables.galreniaDictionary("counterNo"))
                                ra = CStr(MyCmd.ExecuteNonQuery)
                                ' This value comes from the snapshot, so it is the flag from
                                ' before the update just executed.
                                Dim currentThisCounter As String = (From myRow1 As DataRow In dTableDefaultsOf.Select("`fldgroup` = 'syncdate' AND `fldtype` = 'counterFlag' AND `fldid` = '" & renriZa.renriZaVariables.galreniaDictionary("counterNo") & "'") Select fldvalue = myRow1("fldvalue").ToString()).FirstOrDefault
                                ' The summed total misses the 1-to-2 change just written. If the
                                ' total is one short of a full round and this terminal was at 1,
                                ' adding 1 accounts for that write.
                                If sumCounterFlags = (activeCounters * 2) - 1 And currentThisCounter = 1 Then
                                    sumCounterFlags += 1
                                End If
                        End Select


                        ' A full round means every enabled terminal holds flag 2 (activeCounters ×
                        ' 2).
                        If sumCounterFlags = activeCounters * 2 Then
                            ' The new start date is the smallest enabled lastCounterPush date in
                            ' the snapshot, so this terminal's date before this push is included.
                            ' If the column is text, MIN compares it as text.
                            Dim startDate As String = dTableDefaultsOf.Compute("MIN(fldvalue)", "fldgroup = 'lastCounterPush' AND flddescription = 'ENABLE' AND fldtype = 'Date'")
                            ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `fldvalue` = @fldvalue WHERE fldgroup = 'syncdate' AND fldid = 'startdate'"
                            MyCmd.CommandText = ExstCmdString
                            MyCmd.Parameters.Clear()
                            MyCmd.Parameters.AddWithValue("@fldvalue", startDate)
                            ra = CStr(MyCmd.ExecuteNonQuery)
                            ' All counterFlag rows, enabled or not, return to 0 to open the next
                            ' round.
                            ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `fldvalue` = '0' WHERE fldgroup = 'syncdate' AND fldtype = 'counterFlag'"
                            MyCmd.CommandText = ExstCmdString
                            MyCmd.Parameters.Clear()
                            ra = CStr(MyCmd.ExecuteNonQuery)
                        End If
                    End If

                    ' An enabled terminal stores the pushed value. A disabled one stays pinned to
                    ' the start date, which is the condition lnklblEnableCounter checks. Any other
                    ' flag text stores an empty string.
                    Dim updVal As String = String.Empty
                    Select Case counterFlag.ToUpper
                        Case "ENABLE"
                            updVal = valueOf
                        Case "DISABLE"
                            updVal = (From myRow1 As DataRow In dTableDefaultsOf.Select("fldgroup = 'syncdate' AND fldid = 'startdate'") Select fldvalue = myRow1("fldvalue").ToString()).FirstOrDefault.ToLower
                    End Select

                    ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `fldvalue` = @fldvalue WHERE fldid = @fldid AND fldgroup = 'lastCounterPush' AND fldtype = 'Date'"
                    MyCmd.CommandText = ExstCmdString
                    MyCmd.Parameters.Clear()
                    MyCmd.Parameters.AddWithValue("@fldvalue", If(updVal, String.Empty))
                    MyCmd.Parameters.AddWithValue("@fldid", renriZa.renriZaVariables.galreniaDictionary("counterNo"))
                    ra = CStr(MyCmd.ExecuteNonQuery)
            End Select

            MyCmd = Nothing
            MyConn1.Close()
            MyConn1.Dispose()
            Return True
        Catch ex As Exception
            ' The error goes to the activity log and to the shared handler, and False tells the
            ' caller the bookkeeping may be partial.
            rtbWrite(ex.Message, True, True, "actlog")
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
            If MyConn1 IsNot Nothing Then MyConn1.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sets updated_at to update_flagOf on every def_0001_sync_tables row named in trackTblOf's
    ''' fldtblname column, advancing pb1 once per row.
    ''' </summary>
    Function updateServerSyncTrackTable(ByVal update_flagOf As String, ByVal trackTblOf As DataTable) As Boolean
        Dim MyConn1 As MySqlConnection = Nothing
        Try
            Dim MyCmd As MySqlCommand
            MyConn1 = talderexGV.talderexDbsConnection(True)
            MyConn1.Open()
            MyCmd = New MySqlCommand
            MyCmd.Connection = MyConn1
            MyCmd.CommandType = CommandType.Text

            Dim ExstCmdString As String = String.Empty
            Dim talderexDefSyncName As String = talderexGV.talderexDatabaseName("def", True, "")

            ' The maximum equals the row count, so the bar ends full when every row is processed.
            pb1.Maximum = trackTblOf.Rows.Count
            pb1.Value = 0
            For Each row As DataRow In trackTblOf.Rows                                    'For Each : Update Sync Track Table ''
                ' Logs the second "_"-separated part of the name; for example
                ' "def_0001_sync_tables" logs "0001". A name without "_" throws, and rows updated
                ' earlier stay updated.
                logString = row("fldtblname").ToString.Split("_")(1) & ", "
                rtbWrite(logString, False, False, "actlog")
                ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0001_sync_tables` SET `updated_at` = @updated_at " &
                   "WHERE fldtblname = @fldtblname"
                MyCmd.CommandText = ExstCmdString
                MyCmd.Parameters.Clear()
                MyCmd.Parameters.AddWithValue("@updated_at", If(update_flagOf, String.Empty))
                MyCmd.Parameters.AddWithValue("@fldtblname", row("fldtblname").ToString)
                ' One UPDATE per table row; a name with no match affects zero rows and raises no
                ' error.
                ra = CStr(MyCmd.ExecuteNonQuery)
                pb1.Value = pb1.Value + 1
            Next
            MyCmd = Nothing
            MyConn1.Close()
            MyConn1.Dispose()
            Return True
        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
            If MyConn1 IsNot Nothing Then MyConn1.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Disables every terminal checked in clbTerminals: pins its last push to the start date, marks
    ''' its rows DISABLE and recounts activeCounters.
    ''' </summary>
    Private Sub lnklblDisableUpdate_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblDisableUpdate.LinkClicked
        Dim MyConn1 As MySqlConnection = Nothing
        Try
            Dim MyCmd As MySqlCommand
            Dim ExstCmd As String
            rtbLog.Text = ""
            Dim ExstCmdString As String = String.Empty
            Dim talderexDefSyncName As String = talderexGV.talderexDatabaseName("def", True, "")
            ExstCmd = "select * from `" & talderexDefSyncName & "`.`def_0002_sync_defaults`"
            ' This snapshot is used only for the start date; the count below reloads the table.
            Dim dTableDefaults As DataTable = talderexDbsTool.GetListTable(ExstCmd, 1, True)
            MyConn1 = talderexGV.talderexDbsConnection(True)
            MyConn1.Open()
            MyCmd = New MySqlCommand
            MyCmd.Connection = MyConn1
            MyCmd.CommandType = CommandType.Text

            ' A missing startdate row makes ToLower throw, so no terminal is changed.
            Dim startDate As String = (From myRow1 As DataRow In dTableDefaults.Select("fldgroup = 'syncdate' AND fldid = 'startdate'") Select fldvalue = myRow1("fldvalue").ToString()).FirstOrDefault.ToLower
            For Each cname In clbTerminals.CheckedItems
                ' Only a last push later than the start date is rolled back, by the database's
                ' comparison of fldvalue. This leaves the value equal to the start date, which
                ' re-enabling requires.
                ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `fldvalue` = @startDate " &
           "WHERE `fldgroup` = 'lastCounterPush' AND `fldid` = @fldid AND `fldvalue` > @startDate"
                MyCmd.CommandText = ExstCmdString
                MyCmd.Parameters.Clear()
                MyCmd.Parameters.AddWithValue("@startDate", startDate)
                MyCmd.Parameters.AddWithValue("@fldid", CStr(cname))
                ra = CStr(MyCmd.ExecuteNonQuery)

                ' With DISABLE on its counterFlag row, the terminal drops out of the flag sum and
                ' the active count.
                ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `flddescription` = 'DISABLE' " &
            "WHERE `fldgroup` = 'syncdate' AND `fldtype` = 'counterFlag' AND `fldid` = @fldid"
                MyCmd.CommandText = ExstCmdString
                MyCmd.Parameters.Clear()
                MyCmd.Parameters.AddWithValue("@fldid", CStr(cname))
                ra = CStr(MyCmd.ExecuteNonQuery)

                ' With DISABLE on its lastCounterPush row, the terminal drops out of the
                ' start-date MIN in updatePushStatusServerDefaults.
                ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `flddescription` = 'DISABLE' " &
                        "WHERE fldgroup = 'lastCounterPush' AND fldtype = 'Date' AND fldid = @fldid"
                MyCmd.CommandText = ExstCmdString
                MyCmd.Parameters.Clear()
                MyCmd.Parameters.AddWithValue("@fldid", CStr(cname))
                ra = CStr(MyCmd.ExecuteNonQuery)

                ' The table is loaded again on each pass, so the count includes the DISABLE rows
                ' written above.
                Dim counterEnable As String = talderexDbsTool.GetListTable(ExstCmd, 1, True).Compute("COUNT(fldvalue)", "fldgroup = 'syncdate' AND fldtype = 'counterFlag' AND flddescription = 'ENABLE'")

                ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `fldvalue` = @fldvalue WHERE fldgroup = 'syncdate' AND fldid = 'activeCounters'"
                MyCmd.CommandText = ExstCmdString
                MyCmd.Parameters.Clear()
                MyCmd.Parameters.AddWithValue("@fldvalue", counterEnable)
                ra = CStr(MyCmd.ExecuteNonQuery)
            Next
            ' Reported even when no terminal is checked and nothing changed.
            rtbWrite("Selected Counters Disabled Sucessfully.", True, True, "rtbLog")
            rtbWrite("Please check Sync Status.", True, True, "rtbLog")
            MyCmd = Nothing
            MyConn1.Close()
            MyConn1.Dispose()

        Catch ex As Exception
            ' Unlike the two functions, failures here are not written to actlog.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
            If MyConn1 IsNot Nothing Then MyConn1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on this terminal (counterNo), not on the checked list.
    ''' </summary>
    Private Sub lnklblEnableCounter_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblEnableCounter.LinkClicked

        Dim MyConn1 As MySqlConnection = Nothing
        Try
            Dim MyCmd As MySqlCommand
            Dim ExstCmd As String
            rtbLog.Text = ""
            pnlSyncSettings.Visible = False
            Dim ExstCmdString As String = String.Empty
            Dim talderexDefSyncName As String = talderexGV.talderexDatabaseName("def", True, "")

            ExstCmd = "select * from `" & talderexDefSyncName & "`.`def_0002_sync_defaults`"
            Dim dTableDefaults As DataTable = talderexDbsTool.GetListTable(ExstCmd, 1, True)

            ' The same lookup as in updatePushStatusServerDefaults; a missing row throws and goes
            ' to the handler.
            Dim counterFlag As String = (From myRow1 As DataRow In dTableDefaults.Select("fldgroup = 'syncdate' AND fldtype = 'counterFlag' AND fldid = '" & renriZa.renriZaVariables.galreniaDictionary("counterNo") & "'") Select flddescription = myRow1("flddescription").ToString()).FirstOrDefault.ToUpper()
            ' Flag text other than ENABLE or DISABLE does nothing.
            Select Case counterFlag.ToUpper
                Case "ENABLE"
                    rtbWrite("This Terminal is in Enabled Mode!", True, True, "rtbLog")
                Case "DISABLE"
                    Dim startDate As String = (From myRow1 As DataRow In dTableDefaults.Select("fldgroup = 'syncdate' AND fldid = 'startdate'") Select fldvalue = myRow1("fldvalue").ToString()).FirstOrDefault.ToLower
                    Dim counterLastPush As String = (From myRow1 As DataRow In dTableDefaults.Select("fldgroup = 'lastCounterPush' AND fldid = '" & renriZa.renriZaVariables.galreniaDictionary("counterNo") & "' AND fldtype = 'Date'") Select fldvalue = myRow1("fldvalue").ToString()).FirstOrDefault.ToLower
                    ' Both values are lowercased text, so the check is an exact string match
                    ' against the start date that disabling and disabled pushes store.
                    If counterLastPush = startDate Then
                        ' The connection is opened only in this branch; the Finally block
                        ' therefore tests for Nothing.
                        MyConn1 = talderexGV.talderexDbsConnection(True)
                        MyConn1.Open()
                        MyCmd = New MySqlCommand
                        MyCmd.Connection = MyConn1
                        MyCmd.CommandType = CommandType.Text

                        ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `flddescription` = 'ENABLE' " &
                        "WHERE `fldgroup` = 'syncdate' AND `fldtype` = 'counterFlag' AND `fldid` = @fldid"
                        MyCmd.CommandText = ExstCmdString
                        MyCmd.Parameters.Clear()
                        MyCmd.Parameters.AddWithValue("@fldid", renriZa.renriZaVariables.galreniaDictionary("counterNo"))
                        ra = CStr(MyCmd.ExecuteNonQuery)

                        ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `flddescription` = 'ENABLE' " &
                        "WHERE fldgroup = 'lastCounterPush' AND fldtype = 'Date' AND fldid = @fldid"
                        MyCmd.CommandText = ExstCmdString
                        MyCmd.Parameters.Clear()
                        MyCmd.Parameters.AddWithValue("@fldid", renriZa.renriZaVariables.galreniaDictionary("counterNo"))
                        ra = CStr(MyCmd.ExecuteNonQuery)

                        ' Reloaded after the ENABLE updates so the count includes this terminal.
                        Dim counterEnable As String = talderexDbsTool.GetListTable(ExstCmd, 1, True).Compute("COUNT(fldvalue)", "fldgroup = 'syncdate' AND fldtype = 'counterFlag' AND flddescription = 'ENABLE'")

                        ExstCmdString = "UPDATE `" & talderexDefSyncName & "`.`def_0002_sync_defaults` SET `fldvalue` = @fldvalue WHERE fldgroup = 'syncdate' AND fldid = 'activeCounters'"
                        MyCmd.CommandText = ExstCmdString
                        MyCmd.Parameters.Clear()
                        MyCmd.Parameters.AddWithValue("@fldvalue", counterEnable)
                        ra = CStr(MyCmd.ExecuteNonQuery)
                        MyCmd = Nothing
                        MyConn1.Close()
                        MyConn1.Dispose()
                        rtbWrite("Terminal Enabled.", True, True, "rtbLog")
                        rtbWrite("Please check Sync Status.", True, True, "rtbLog")
                    Else
                        ' A last push other than the start date counts as pending updates, so the
                        ' terminal stays disabled.
                        rtbWrite("There are pending updates. ", True, True, "rtbLog")
                        rtbWrite("Terminal must be up-to-date before enabling.", True, True, "rtbLog")
                        rtbWrite("Please Synchronise and try again", True, True, "rtbLog")
                    End If
            End Select

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally
            If MyConn1 IsNot Nothing Then MyConn1.Dispose()
        End Try
    End Sub

End Class
