' Handles three jobs for the sync form: resetting a stuck sync status, asking a running sync to
' stop, and taking an encrypted backup of each table before a sync. The reset handler reads the
' status stored for the current company and database year, asks the user through a message box,
' and writes 'OPEN' back. It then calls syncDeletedRecords once or twice, starting from a date
' picked from the sync defaults table. Cancellation is cooperative: the Cancel button only sets
' the shared syncCancelFlag, and loops such as the backup loop poll syncCancel between units of
' work. The backup pipes mysqldump output into openssl smime, one encrypted file per table, under
' a timestamped folder.
Imports System
Imports System.Data
Imports System.IO
Imports System.Timers
Imports System.Windows.Forms
Imports MySql.Data
Imports valmeLix.sqlDbsImportExport
Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reset is offered only when the stored status reads 'SYNC,&lt;counter&gt;' and that counter
    ''' equals this terminal's counterNo. Every other status gets an OK-only message, so the update
    ''' block below runs only after a Yes answer.
    ''' </summary>
    Private Sub lnklblResetStatus_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblResetStatus.LinkClicked
        Try
            Dim answer As DialogResult
            ' Both logs are cleared so the reset's output starts on an empty view.
            rtbLog.Text = "" : actlog.Text = ""
            Dim statusText As String = String.Empty
            Dim buttons As MessageBoxButtons = MessageBoxButtons.OK

            ' The status is the flddescription of the financial-year table row keyed by company id
            ' (fldtype) and database year (fldid).
            Dim syncStatus As String = talderexDbsTool.talderexScalarDataValue("flddescription", talderexGV.talderexListObject(RenriZa.renriZaVariables.dlistRalviria, "=", "Value", "0011", "", "TableFinancialYear", "", ""), "fldtype = '" & RenriZa.renriZaVariables.galreniaDictionary.Item("companyId") & "' AND " & _
                                                                                         "fldid = '" & RenriZa.renriZaVariables.galreniaDictionary.Item("databaseYear") & "'", False)
            ' The comparison ignores case, so 'open', 'Open' and 'OPEN' all take this branch.
            Select Case syncStatus.ToLower
                Case "OPEN".ToLower
                    statusText &= "No Changes to make (Status - " & syncStatus & ")" & vbCrLf
                    buttons = MessageBoxButtons.OK
                Case Else
                    ' A status such as 'SYNC,3' splits into 'SYNC' and '3'. Element 1 is the
                    ' terminal reported as running the sync.
                    Select Case syncStatus.Split(",")(0).ToLower
                        Case "SYNC".ToLower
                            ' Example: status 'SYNC,3' on counter 3 offers Yes/No. On counter 5 it
                            ' tells the user to reset from terminal 3 instead.
                            If syncStatus.Split(",")(1) = RenriZa.renriZaVariables.galreniaDictionary.Item("counterNo") Then
                                statusText &= "Data Syncronization not complete. " & vbCrLf
                                statusText &= vbCrLf
                                statusText &= "Internet Connection was possibly disrupted " & vbCrLf
                                statusText &= "or the process was terminated manually." & vbCrLf
                                statusText &= vbCrLf
                                statusText &= "Restarting the Sync Process should resolve " & vbCrLf
                                statusText &= "the matter automatically." & vbCrLf
                                statusText &= vbCrLf
                                statusText &= "However, if you wish to manually override " & vbCrLf
                                statusText &= "(make sure Internet is Connected), " & vbCrLf
                                statusText &= "Data inconsistency might occur." & vbCrLf
                                statusText &= vbCrLf
                                statusText &= "Do you wish to continue reset?" & vbCrLf
                                buttons = MessageBoxButtons.YesNo

                            Else
                                statusText &= "Sync in Progress at Terminal - " & syncStatus.Split(",")(1) & vbCrLf
                                statusText &= "Please try Reset from Terminal - " & syncStatus.Split(",")(1)
                                buttons = MessageBoxButtons.OK
                            End If
                        Case Else
                            statusText &= "No Changes to make (Status - " & syncStatus & ")" & vbCrLf
                            buttons = MessageBoxButtons.OK
                    End Select
            End Select
            ' Only the YesNo buttons can return Yes. OK and No both fall through the Select Case
            ' with nothing changed.
            answer = MessageBox.Show(statusText, renriZa.renriZaVariables.galreniaDictionary.Item("messageTitle"), buttons, MessageBoxIcon.Warning)
            Select Case answer
                Case DialogResult.Yes
                    ' Each step logs a label first and a result suffix afterwards.
                    logString = "Reset Sync Status" : rtbWrite(logString, False, True, "actlog") : rtbWrite(logString, False, True, "rtbLog")
                    ' Writes 'OPEN' into the same row read above, so a later click reports 'No
                    ' Changes to make'.
                    ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(RenriZa.renriZaVariables.dlistRalviria, "=", "Value", "0011", "", "TableFinancialYear", "", "") & " " & _
                                                  "SET `flddescription`= 'OPEN' WHERE " & _
                                                  "fldtype = '" & RenriZa.renriZaVariables.galreniaDictionary.Item("companyId") & "' AND " & _
                                                  "fldid = '" & RenriZa.renriZaVariables.galreniaDictionary.Item("databaseYear") & "'", 0, False)
                    logString = " --> Done" : rtbWrite(logString, True, False, "actlog")
                    ' After the status reset, syncDeletedRecords runs from a date taken from
                    ' def_0002_sync_defaults.
                    logString = "Reset Changes" : rtbWrite(logString, False, True, "actlog")
                    Dim defaultDbs As String = talderexGV.talderexDatabaseName("def", True, "")
                    Dim tmpSql As String = "select * from `" & defaultDbs & "`.`def_0002_sync_defaults`"
                    ' The defaults table is loaded once, and the lookups below filter it in memory
                    ' with DataTable.Select.
                    Dim lclValue As DataTable = talderexDbsTool.GetListTable(tmpSql, 1, True)

                    ' This counter's counterFlag row picks the date source. ENABLE takes the
                    ' shared 'startdate' row, DISABLE takes this counter's 'lastCounterPush' Date
                    ' row, and any other value leaves sendDate empty.
                    Dim lastSyncStatusFlag As String = (From row In lclValue.Select("fldgroup = 'syncdate' AND fldtype = 'counterFlag' AND fldid = '" & RenriZa.renriZaVariables.galreniaDictionary.Item("counterNo") & "'")).FirstOrDefault()("flddescription").ToString.ToUpper
                    Dim sendDate As String = String.Empty
                    Select Case lastSyncStatusFlag.ToUpper
                        Case "ENABLE"
                            sendDate = (From row In lclValue.Select("fldgroup = 'syncdate' AND fldid = 'startdate'")).FirstOrDefault()("fldvalue").ToString.ToLower
                        Case "DISABLE"
                            sendDate = (From row In lclValue.Select("fldgroup = 'lastCounterPush' AND fldid = '" & RenriZa.renriZaVariables.galreniaDictionary.Item("counterNo") & "' AND fldtype = 'Date'")).FirstOrDefault()("fldvalue").ToString.ToLower
                    End Select
                    ' This first call passes False. A False result stops the reset through Exit
                    ' Try, and the status has already been set to OPEN by then.
                    If syncDeletedRecords(sendDate, False) = False Then
                        logString = " --> Failed" : rtbWrite(logString, True, False, "actlog") : rtbWrite(logString, True, True, "rtbLog")
                        Exit Try
                    End If
                    ' The second call, passing True, runs only when the
                    ' talderexDbsDisconnectRemote setting reads 'disable' in any case.
                    Dim talderexDbsHostDisconnect As String = talderexGV.talderexListObject(RenriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsActive", "talderexDbsDisconnectRemote", "", "", "").ToLower
                    If talderexDbsHostDisconnect = "DISABLE".ToLower Then
                        If syncDeletedRecords(sendDate, True) = False Then
                            logString = " --> Failed" : rtbWrite(logString, True, False, "actlog") : rtbWrite(logString, True, True, "rtbLog")
                            Exit Try
                        End If
                    End If
                    logString = " --> Done" : rtbWrite(logString, True, False, "actlog") : rtbWrite(logString, True, False, "rtbLog")
                    ' logWrite is given 'terminate' on both this success path and the Catch path.
                    logWrite(actlog, "terminate")
            End Select
        Catch ex As Exception
            ' actlog receives the exception message, while rtbLog gets ' --> Failed'. The error
            ' then goes to the shared handler.
            logString = " --> Failed" : rtbWrite(ex.Message, True, False, "actlog") : rtbWrite(logString, True, True, "rtbLog")
            logWrite(actlog, "terminate")
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Only sets the flag and relabels the button, and running work stops when it next calls
    ''' syncCancel. Further clicks while the flag is set do nothing more.
    ''' </summary>
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Try
            If syncCancelFlag = False Then
                syncCancelFlag = True : btnCancel.Text = "Cancelling....."
                logString = "Attempting to Terminate Data Sync....." : rtbWrite(logString, True, True, "actlog") : rtbWrite(logString, True, True, "rtbLog")
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' While the flag is set, this pumps pending window messages and logs 'Sync Terminated by
    ''' User'. Callers stop their work when it returns True. The flag is not cleared here.
    ''' </summary>
    Public Function syncCancel() As Boolean
        Try
            If syncCancelFlag Then
                Application.DoEvents()
                logString = "Sync Terminated by User" : rtbWrite(logString, True, True, "actlog") : rtbWrite(logString, True, True, "rtbLog")
            End If
            Return syncCancelFlag
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            ' An error is reported as not cancelled, so the caller carries on.
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Wraps one command-line argument in quotes. Backslashes stay literal unless they come before
    ''' a quote, and every embedded quote is escaped. Example: a\"b becomes "a\\\"b", because the
    ''' single backslash before the quote turns into three.
    ''' </summary>
    Private Shared Function quoteArgument(value As String) As String
        Dim sb As New System.Text.StringBuilder("""")
        Dim slashes As Integer = 0
        For Each c As Char In value
            If c = "\"c Then
                slashes += 1
            Else
                ' Backslashes pending before a quote become 2n+1 so the quote stays literal.
                ' Before any other character they are written out unchanged.
                If c = """"c Then sb.Append("\"c, slashes * 2 + 1) Else sb.Append("\"c, slashes)
                sb.Append(c) : slashes = 0
            End If
        Next
        ' Trailing backslashes are doubled so they don't escape the closing quote, so dir\ becomes
        ' "dir\\".
        sb.Append("\"c, slashes * 2).Append(""""c)
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Returns True when every table is dumped, and also for Administrator users, who skip the
    ''' backup entirely. Returns False when the certificate file is missing, when the user cancels,
    ''' or when any step throws.
    ''' </summary>
    Public Function backupSyncDbsNew(syncTypeOf As String, trackTblAllOf As DataTable) As Boolean
        Dim ra As Boolean = False

        Try
            If userSpec.fldGroup.ToLower = "Administrator".ToLower Then Return True

            Dim backupCount, curcnt As Integer
            curcnt = 0 : backupCount = 0

            Dim serverDirectory, backupDirectory, backupSyncFile As String

            serverDirectory = String.Empty
            ' Backups go under <serverpath>/ipdatasync/backup, with one timestamped subfolder per
            ' run.
            serverDirectory &= talderexGV.talderexListObject(RenriZa.renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            serverDirectory &= "ipdatasync/backup"

            Dim useServerBackup As Boolean = False
            Dim inDbsDisconnect As String = talderexGV.talderexListObject(RenriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsActive", "talderexDbsDisconnect", "", "", "").Trim
            ' Connection settings come from the Terminal or Server group. For example, 'enable'
            ' reads talderexTerminalHost, talderexTerminalPort, talderexTerminalId and
            ' talderexTerminalPw.
            Dim backupType As String = IIf(inDbsDisconnect.ToLower = "enable", "talderexTerminal", "talderexServer")
            If useServerBackup Then backupType = "talderexServer"
            Dim serverHost As String = talderexGV.talderexListObject(RenriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsHost", backupType & "Host", "", "", "").Trim
            Dim serverPort As String = talderexGV.talderexListObject(RenriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsHost", backupType & "Port", "", "", "").Trim
            Dim serverUser As String = talderexGV.talderexListObject(RenriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsCredential", backupType & "Id", "", "", "").Trim
            Dim serverPassword As String = talderexGV.talderexListObject(RenriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsCredential", backupType & "Pw", "", "", "").Trim
            Dim mysqldumpPath As String = Path.Combine(talderexGV.talderexListObject(RenriZa.renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "ServerPathDBS", "", "", ""), "bin", "mysqldump.exe")
            ' Each option is quoted as a whole, so a value with spaces or quotes reaches mysqldump
            ' as a single argument.
            Dim connArgs As String = String.Format("{0} {1} {2} {3}", quoteArgument("-h" & serverHost), quoteArgument("-P" & serverPort), quoteArgument("-u" & serverUser), quoteArgument("-p" & serverPassword))
            Dim dbsCommand As String = ""
            Dim strDirectory As String = Path.Combine(talderexGV.talderexListObject(RenriZa.renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "ServerPathDBS", "", "", ""), "bin")

            ' The certificate names the recipient for openssl smime and is resolved in the mysql
            ' bin folder, which is also openssl's working directory. If it is absent, no backup is
            ' taken and False is returned.
            Dim sslCertFile As String = talderexGV.talderexListObject(RenriZa.renriZaVariables.dlistClient, "=", "Value", "General", "SSLKey", "", "", "1").Trim
            Dim hasSslCert As Boolean = True
            If (sslCertFile Is Nothing) Or sslCertFile.Length = 0 Then hasSslCert = False
            If Not System.IO.File.Exists(My.Computer.FileSystem.CombinePath(strDirectory, sslCertFile)) Then
                hasSslCert = False
            End If
            If hasSslCert = False Then Return ra

            ' The folder name is clientName, then the first letter of syncTypeOf, then a
            ' yyyyMMddHHmmss stamp. For example, client 'abc' with 'Upload' gives 'abcU' followed
            ' by the stamp.
            backupDirectory = Path.Combine(serverDirectory, _
                                               renriZa.renriZaVariables.galreniaDictionary.Item("clientName") & _
                                               syncTypeOf.Substring(0, 1) & _
                                               Now.ToString("yyyyMMddHHmmss"))
            If Not System.IO.Directory.Exists(backupDirectory) Then
                System.IO.Directory.CreateDirectory(backupDirectory)
            End If
            backupSyncFile = ""
            ' An empty marker file is created first, named after the main database and the
            ' certificate's base name. For example, 'client.pem' gives '<db>.client.@#$'.
            backupSyncFile = My.Computer.FileSystem.CombinePath(backupDirectory, talderexGV.talderexDatabaseName("talderex", False, "") & "." & sslCertFile.Split(".")(0) & ".@#$")
            System.IO.File.Create(backupSyncFile).Close()

            ' mysqldump's stdout is redirected so it can be streamed into openssl.
            Dim psi As New System.Diagnostics.ProcessStartInfo()
            psi.FileName = mysqldumpPath
            psi.RedirectStandardError = False : psi.RedirectStandardInput = False : psi.RedirectStandardOutput = True
            psi.UseShellExecute = False : psi.CreateNoWindow = True
            psi.WorkingDirectory = strDirectory
            psi.ErrorDialog = False
            ' openssl.exe in the bin folder is used if present. Otherwise the bare name is
            ' resolved through PATH.
            Dim sslApp As String = Path.Combine(strDirectory, "openssl.exe")
            If Not System.IO.File.Exists(sslApp) Then sslApp = "openssl"
            ' One Process object is reused: it is started with new arguments for each table and
            ' closed afterward.
            Dim p As New System.Diagnostics.Process
            p.StartInfo.CreateNoWindow = True
            p.StartInfo.FileName = sslApp
            p.StartInfo.UseShellExecute = False
            p.StartInfo.WorkingDirectory = strDirectory
            p.StartInfo.RedirectStandardInput = True : p.StartInfo.RedirectStandardOutput = True

            ' Tables are dumped from their own database and again from the srv_* databases chosen
            ' by direction. With 2 tracked tables, 'download' gives 2 + 2 = 4 dumps, while any
            ' other type than upload or download gives 2 + 2×4 = 10.
            Dim dbsSelect As String() = Nothing
            Select Case syncTypeOf.ToLower
                Case "UPLOAD".ToLower : dbsSelect = {"srv_local_tables"}
                Case "DOWNLOAD".ToLower : dbsSelect = {"srv_remote_tables"}
                Case Else : dbsSelect = {"srv_local_tables", "srv_remote_tables", "srv_lsync_tables", "srv_rsync_tables"}
            End Select
            Dim trackTbl As New DataTable
            trackTbl.Columns.Add("flddbname")
            trackTbl.Columns.Add("fldtblname")
            For Each row1 As DataRow In trackTblAllOf.Rows
                trackTbl.Rows.Add(row1("flddbname"), row1("fldtblname"))
            Next
            For Each db As String In dbsSelect
                For Each row1 As DataRow In trackTblAllOf.Rows
                    trackTbl.Rows.Add(db, row1("fldtblname"))
                Next
            Next

            backupCount = trackTbl.Rows.Count
            curcnt = 0
            ' The progress bar counts one step per dump.
            pb1.Maximum = trackTbl.Rows.Count : pb1.Value = 0

            For Each row As DataRow In trackTbl.Rows
                ' Cancellation is checked before each table, so a dump already in progress
                ' finishes but no further table starts.
                If syncCancel() Then Return False
                logString = row("fldtblname") : rtbWrite(logString, False, True, "actlog")
                ' --routines --events --triggers add stored routines, events and triggers to the
                ' dump. Database and table names are lowercased, as are the file names.
                dbsCommand = connArgs & _
                             "  --routines --events --triggers " & _
                             quoteArgument(row("flddbname").ToString.ToLower) & " " & quoteArgument(row("fldtblname").ToString.ToLower)

                backupSyncFile = My.Computer.FileSystem.CombinePath(backupDirectory, row("flddbname").ToString.ToLower & "." & _
                                                                                             row("fldtblname").ToString.ToLower & ".@#$")
                psi.Arguments = dbsCommand
                ' openssl reads the SQL from stdin and writes it AES-256 encrypted as DER S/MIME
                ' to <db>.<table>.@#$ for the certificate's recipient.
                p.StartInfo.Arguments = "smime -encrypt -binary -text -aes256 -out " & quoteArgument(backupSyncFile) & " -outform DER " & quoteArgument(sslCertFile)
                ' openssl starts before mysqldump so its stdin is ready to receive the copied
                ' stream.
                p.Start()
                Try
                    Using dump As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
                        ' The whole dump is copied into openssl's stdin before waiting, so
                        ' mysqldump does not stall on a full output pipe.
                        dump.StandardOutput.BaseStream.CopyTo(p.StandardInput.BaseStream)
                        dump.WaitForExit()
                        ' A nonzero mysqldump exit turns into an exception that names the database
                        ' and table.
                        If dump.ExitCode <> 0 Then
                            Throw New Exception("mysqldump exited with code " & dump.ExitCode & " for " & row("flddbname").ToString & "." & row("fldtblname").ToString)
                        End If
                    End Using
                Catch
                    ' openssl is killed if still running and released, then the exception is
                    ' rethrown to the outer Catch.
                    If Not p.HasExited Then p.Kill()
                    p.Close()
                    Throw
                End Try
                ' Closing stdin ends openssl's input so it can finish the file before WaitForExit
                ' returns.
                p.StandardInput.Close()
                p.WaitForExit() : p.Close() : curcnt += 1
                pb1.Value += 1 : logString = " --> Done!" : rtbWrite(logString, True, False, "actlog")

            Next
            ra = True
            Return True
        Catch ex As Exception
            ' ra is set True only just before the success return, so this path returns False.
            rtbWrite(ex.Message, True, True, "actlog")
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return ra
        Finally
        End Try
    End Function
End Class
