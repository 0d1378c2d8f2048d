' Backs up and restores MySQL tables by running the mysqldump and mysql command-line tools from
' the bin folder under the configured ServerPathDBS path. The button handler checks for a target
' path and marks the current company and year row in the financial-year table with a SYNC value.
' It then calls backUpDatabaseNew or restoreDatabaseNew, depending on linkClickedStr, and marks
' the row OPEN again. backUpDatabase writes one dump file per selected table into a new
' timestamped folder, and restoreDatabase feeds the files ticked in dgvTable back through mysql's
' standard input. Both read host, port and credentials from mlistInitialize and report progress
' through rtbLog, pb1 and lblMessage_SubHead.
Imports System.Data
Imports System.IO
Imports renriZa
Imports renriZa.renriZaVariables
Imports MySql.Data.MySqlClient
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form


#Region "Buttons"
    Private Sub btnBackUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackUp_Highlight.Click
        Try
            Dim STR_Filename As String
            ' The old error is cleared first, so a "Select Location!" message from an earlier
            ' click does not stay once a path has been entered.
            renriZaVariables.mdiParentForm.ep1.SetError(lblToPath, "")
            ' An empty path ends the handler before any database update, so the SYNC marker is
            ' never written without an operation following it.
            If txtToPath.TextLength = 0 Then
                STR_Filename = String.Empty
                renriZaVariables.mdiParentForm.ep1.SetError(lblToPath, "Select Location!")
                txtToPath.Select()
                txtToPath.Focus()
                Exit Sub
            End If
            Dim ExistTableFinancialYear As Integer = 0
            ' A count above zero means the financial-year table exists in the talderex schema. Without
            ' it, no sync marking is done.
            ExistTableFinancialYear = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS" & _
                                                                     " WHERE TABLE_SCHEMA = '" & talderexGV.talderexDatabaseName("talderex") & "' AND " & _
                                                                     "TABLE_NAME = '" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear") & "'")
            If ExistTableFinancialYear > 0 Then
                ' The row is matched by companyId and databaseYear from galreniaDictionary, and
                ' flddescription becomes "SYNC," plus counterNo; for example, counter 7 gives
                ' 'SYNC,7'.
                ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("talderex") & "." & _
                                              talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear") & " " & _
                                                          "SET `flddescription`= 'SYNC," & galreniaDictionary.Item("counterNo") & "' WHERE " & _
                                                          "fldtype = '" & galreniaDictionary.Item("companyId") & "' AND " & _
                                                          "fldid = '" & galreniaDictionary.Item("databaseYear") & "'")
            End If
            ' Both sides are lowercased, so the match ignores case. A value that matches neither
            ' case still runs the SYNC and OPEN updates with nothing in between.
            Select Case linkClickedStr.ToLower
                Case "lnklblDump".ToLower
                    backUpDatabaseNew()
                Case "lnklblRestore".ToLower
                    restoreDatabaseNew()
            End Select
            ' The table is looked up again instead of reusing the first count, so the OPEN update
            ' depends on the table existing after the operation has run. It sits in the same Try,
            ' so an exception from the dispatch goes to talderexErrorHandler before this point is
            ' reached.
            ExistTableFinancialYear = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS" & _
                                                                     " WHERE TABLE_SCHEMA = '" & talderexGV.talderexDatabaseName("talderex") & "' AND " & _
                                                                     "TABLE_NAME = '" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear") & "'")
            If ExistTableFinancialYear > 0 Then
                ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("talderex") & "." & _
                                              talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear") & " " & _
                                                          "SET `flddescription`= 'OPEN' WHERE " & _
                                                          "fldtype = '" & galreniaDictionary.Item("companyId") & "' AND " & _
                                                          "fldid = '" & galreniaDictionary.Item("databaseYear") & "'")
            End If

            ' Clearing the path means the next click needs a new location.
            txtToPath.Text = String.Empty
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Dumps every row flagged in tmp.schemaTables, one mysqldump process per table, each into its
    ''' own file in a folder created for this run.
    ''' </summary>
    Private Sub backUpDatabase()
        Try
            lblMessage_SubHead.Text = ""
            rtbWrite("DataBackUp..........", False, True, "rtbLog")
            Dim configSSLtoDB As Boolean = False
            Dim configSSL, talderexHostServer, talderexPort, talderexId, talderexPw As String
            configSSL = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexDbsActive", "talderexDbsDisconnect").Trim
            ' The value "enable" selects the talderexTerminal host and credential keys. Any other value
            ' selects talderexServer.
            configSSL = IIf(configSSL.ToLower = "enable", "talderexTerminal", "talderexServer")
            If configSSLtoDB = True Then configSSL = "talderexServer"
            ' Keys are built from the chosen prefix plus a suffix, such as talderexServerHost and
            ' talderexServerPort under talderexDbsHost, and talderexServerId and talderexServerPw
            ' under talderexDbsCredential.
            talderexHostServer = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexDbsHost", configSSL & "Host").Trim
            talderexPort = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexDbsHost", configSSL & "Port").Trim
            talderexId = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexDbsCredential", configSSL & "Id").Trim
            talderexPw = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexDbsCredential", configSSL & "Pw").Trim
            Dim x As String = Path.Combine(talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "ServerPathDBS"), "bin", "mysqldump.exe")
            Dim str_cred As String = QuoteArgument("--host=" & talderexHostServer) & " " & QuoteArgument("--port=" & talderexPort) & " " & _
                                     QuoteArgument("--user=" & talderexId) & " " & QuoteArgument("--password=" & talderexPw)
            Dim cmdText As String = ""
            ' The folder is named clientName, then "D", then a 14-digit year-to-second stamp, so
            ' client "abc" gives a folder starting "abcD" inside the chosen path.
            Dim toPathBackup As String = IO.Path.Combine(txtToPath.Text, String.Concat(galreniaDictionary("clientName"), "D", Now.ToString("yyyyMMddHHmmss")))
            If Not System.IO.Directory.Exists(toPathBackup) Then System.IO.Directory.CreateDirectory(toPathBackup)
            Dim backupPathFile As String = ""


            Dim psi As New ProcessStartInfo()
            psi.FileName = x
            psi.RedirectStandardError = True
            psi.RedirectStandardInput = False
            psi.RedirectStandardOutput = True
            ' Redirecting standard output and standard error requires UseShellExecute to be False.
            psi.UseShellExecute = False
            psi.CreateNoWindow = True
            psi.ErrorDialog = False
            Dim dt As New DataTable
            ' Each row names a schema in tblschema and a table in tblname. Only rows with tblyn =
            ' 1 are backed up.
            dt = talderexDbsTool.GetListTable("SELECT * FROM " & talderexGV.talderexDatabaseName("tmp") & ".schemaTables WHERE tblyn = 1", 1)
            Dim view As DataView = dt.DefaultView
            view.ToTable(True, "tblschema")
            ' pb2 is sized to the number of distinct schemas.
            pb2.Maximum = view.ToTable(True, "tblschema").Rows.Count
            pb2.Value = 0
            ' With no rows, the error is shown on the button, but the method goes on, the loop
            ' does nothing, and "Completed!" is still logged.
            If dt.Rows.Count = 0 Then
                talderexGV.mdiParentForm.ep1.SetError(btnBackUp_Highlight, "Select Database!")
            End If
            ' pb1 counts every row, including mysql and sys rows that the loop skips without
            ' stepping the bar.
            pb1.Maximum = dt.Rows.Count
            pb1.Value = 0
            For Each dr As DataRow In dt.Rows
                Select Case dr.Item("tblschema").ToString.ToLower
                    ' The mysql and sys system schemas are never dumped.
                    Case "mysql", "sys"
                    Case Else
                        rtbWrite(dr.Item("tblschema").ToString.ToLower & "." & dr.Item("tblname").ToString.ToLower, False, True, "rtbLog")
                        rtbWrite("..........", False, True, "rtbLog")
                        Dim proc As New Process
                        ' Every process shares the same psi, so Arguments is set just before each
                        ' Start, and each run gets its own table's command line.
                        proc.StartInfo = psi

                        AddHandler proc.OutputDataReceived, AddressOf OnDataReceived1
                        Dim routineVar As String = String.Empty
                        ' Stored routines and events are dumped only when their boxes are ticked.
                        ' Triggers are included unless their box is cleared.
                        If chkboxRoutines.Checked Then
                            routineVar = routineVar & "--routines "
                        End If
                        If chkboxEvents.Checked Then
                            routineVar = routineVar & "--events "
                        End If
                        If Not chkboxTriggers.Checked Then
                            routineVar = routineVar & "--skip-triggers "
                        End If
                        ' For example, schema "shop" and table "orders" give the credentials, then
                        ' the option flags, then "shop orders", which tells mysqldump to dump only
                        ' table orders of database shop.
                        cmdText = str_cred & " " & routineVar & dr.Item("tblschema").ToString.ToLower & " " & dr.Item("tblname").ToString.ToLower
                        ' Files are named schema.table with the ".@#$" extension. restoreDatabase
                        ' looks for that extension and takes the schema from the text before the
                        ' first dot.
                        backupPathFile = My.Computer.FileSystem.CombinePath(toPathBackup, dr.Item("tblschema").ToString.ToLower & "." & dr.Item("tblname").ToString.ToLower & ".@#$")
                        ' The stream is opened before the process starts and is closed after
                        ' WaitForExit, or when an error ends the run early.
                        Dim exitCode As Integer = -1
                        Dim errText As String = String.Empty
                        OutputStream = New StreamWriter(backupPathFile, False, System.Text.Encoding.UTF8)
                        Try
                            psi.Arguments = cmdText
                            proc.Start()
                            ' Standard output is delivered line by line to OnDataReceived1, while
                            ' standard error is read to its end on this thread, so neither pipe is
                            ' left to fill up and stall the process.
                            proc.BeginOutputReadLine()
                            errText = proc.StandardError.ReadToEnd()
                            ' The parameterless WaitForExit also waits for the asynchronous output
                            ' to reach its end, so the Flush that follows comes after every line
                            ' has been delivered.
                            proc.WaitForExit()
                            OutputStream.Flush()
                            exitCode = proc.ExitCode
                        Finally
                            ' These closes run even when Start or a read throws. The exception
                            ' then reaches the outer Catch, which ends the loop for all remaining
                            ' tables.
                            OutputStream.Close()
                            proc.Close()
                        End Try
                        ' An exit code of 0 logs "Done!". Any other code logs "Failed!" with the
                        ' trimmed error text from mysqldump.
                        If exitCode = 0 Then
                            rtbWrite("Done!", True, True, "rtbLog")
                        Else
                            rtbWrite("Failed! " & errText.Trim, True, True, "rtbLog")
                        End If
                        pb1.Value += 1
                End Select
            Next
            rtbWrite("Completed!", True, True, "rtbLog")
            lblMessage_SubHead.Text = "Completed!"
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Restores each grid row whose chkBoxT cell is ticked by creating its schema if needed and
    ''' piping the file's bytes into mysql.
    ''' </summary>
    Private Sub restoreDatabase()
        Try
            lblMessage_SubHead.Text = ""
            Dim myprocess = New Process()
            myprocess.StartInfo.CreateNoWindow = True
            myprocess.StartInfo.UseShellExecute = False
            myprocess.StartInfo.WorkingDirectory = IO.Path.Combine(talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "ServerPathDBS"), "bin")
            myprocess.StartInfo.FileName = IO.Path.Combine(myprocess.StartInfo.WorkingDirectory, "mysql.exe")
            myprocess.StartInfo.RedirectStandardInput = True
            myprocess.StartInfo.RedirectStandardOutput = True
            Dim configSSLtoDB As Boolean = False
            Dim configSSL, talderexHostServer, talderexPort, talderexId, talderexPw As String
            configSSL = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexDbsActive", "talderexDbsDisconnect").Trim
            configSSL = IIf(configSSL.ToLower = "enable", "talderexTerminal", "talderexServer")
            If configSSLtoDB = True Then configSSL = "talderexServer"
            talderexHostServer = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexDbsHost", configSSL & "Host").Trim
            talderexPort = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexDbsHost", configSSL & "Port").Trim
            talderexId = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexDbsCredential", configSSL & "Id").Trim
            talderexPw = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexDbsCredential", configSSL & "Pw").Trim
            ' The trailing space lets the schema name be appended as the last argument for each
            ' file.
            Dim x As String = QuoteArgument("--host=" & talderexHostServer) & " " & QuoteArgument("--port=" & talderexPort) & " " & _
                              QuoteArgument("--user=" & talderexId) & " " & QuoteArgument("--password=" & talderexPw) & " "
            ' pb1's maximum is the number of matching files in txtToPath, but the bar steps once
            ' per grid row, whether the row is ticked or not.
            Dim fileEntries As String() = Directory.GetFiles(txtToPath.Text, "*.@#$")
            pb1.Maximum = fileEntries.Length
            pb1.Value = 0
            For Each dr1 As DataGridViewRow In dgvTable.Rows
                If dr1.Cells("chkBoxT").Value Then
                    Dim dumpFileName As String = dr1.Cells("fileName").Value
                    rtbWrite(dumpFileName & "..........", False, True, "rtbLog")
                    ' For example, "shop.orders.@#$" loses its extension to become "shop.orders",
                    ' and the part before the first dot gives the schema "shop".
                    Dim schemaName As String = System.IO.Path.GetFileNameWithoutExtension(dumpFileName).Split(".")(0)
                    ' Doubling any backtick keeps the name a single quoted identifier, and IF NOT
                    ' EXISTS leaves an existing schema untouched.
                    ra = talderexDbsTool.talderexExecuteSQL("CREATE SCHEMA IF NOT EXISTS `" & schemaName.Replace("`", "``") & "`")
                    ' Passing the schema as the default database makes any unqualified statements
                    ' in the dump apply to that schema.
                    myprocess.StartInfo.Arguments = x & QuoteArgument(schemaName)
                    ' The same Process object is started again for each row, once the previous run
                    ' has been closed.
                    myprocess.Start()
                    Dim stdin As StreamWriter = myprocess.StandardInput
                    Dim stdout As StreamReader = myprocess.StandardOutput

                    ' Path.Combine returns dumpFileName unchanged when it is a rooted path. A bare
                    ' name is resolved against the bin folder, not against txtToPath.
                    Using dumpFile As FileStream = File.OpenRead(System.IO.Path.Combine(myprocess.StartInfo.WorkingDirectory, dumpFileName))
                        dumpFile.CopyTo(stdin.BaseStream)
                    End Using
                    ' Closing standard input gives mysql end-of-file. Without it, mysql would keep
                    ' waiting for input and WaitForExit would never return.
                    stdin.Close()
                    ' Standard output is read to its end so its pipe cannot fill and block mysql
                    ' before it exits.
                    stdout.ReadToEnd()
                    myprocess.WaitForExit()
                    myprocess.Close()
                    rtbWrite("Done!", True, True, "rtbLog")
                    pb1.Value += 1
                Else
                    pb1.Value += 1

                End If
            Next
            rtbWrite("Completed!", True, True, "rtbLog")
            lblMessage_SubHead.Text = "Completed!"
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
#End Region
End Class
