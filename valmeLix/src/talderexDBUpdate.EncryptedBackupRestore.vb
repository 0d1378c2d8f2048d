' Backs up and restores MySQL schemas and tables as per-table files encrypted with openssl smime,
' and lets the user pick schemas and tables in two grids. Backup reads the rows flagged tblyn = 1
' in the tmp schemaTables table and pipes each mysqldump output straight into openssl, so the dump
' is not written to disk unencrypted. It writes one .@#$ file per table, plus a header file naming
' the key, into a timestamped folder under txtToPath. Restore walks the checked rows of dgvTable,
' decrypts each file into a temporary Decrypted folder, creates the schema if needed, feeds the
' SQL to mysql and then deletes the decrypted copy. Both build command lines through QuoteArgument
' and launch tools through CreateToolProcess, while the schema grid's header double-click sets
' tblyn for every row and so decides what the next backup includes.
Imports MySql.Data.MySqlClient
Imports System.IO

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region "Declaration : Public Variable(s)"
#End Region


#Region "DataBase Backup and Restore"
    ''' <summary>
    ''' Dumps each selected table through mysqldump and encrypts it with openssl in one pipeline; it
    ''' stops early with a logged message when no key file name is configured or the file is
    ''' missing.
    ''' </summary>
    Private Sub backUpDatabaseNew()
        Try
            lblMessage_SubHead.Text = "" 'Clear status
            rtbWrite("DataBackUp..........", False, True, "rtbLog")

            Dim mlocal As Boolean = False
            Dim mactive As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsActive", "talderexDbsDisconnect", "", "", "").Trim
            ' "enable" selects the talderexTerminal* settings, and anything else selects talderexServer*.
            ' For example, the host key becomes talderexTerminalHost or talderexServerHost.
            Dim talderexDbsActive As String = IIf(mactive.ToLower = "enable", "talderexTerminal", "talderexServer")
            If mlocal = True Then 'WorkAround
                talderexDbsActive = "talderexServer"
            End If
            ' Host and port come from the talderexDbsHost section and the id and password from
            ' talderexDbsCredential, each under the prefix chosen above.
            Dim talderexDbsHost As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsHost", talderexDbsActive & "Host", "", "", "").Trim
            Dim talderexDbsPort As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsHost", talderexDbsActive & "Port", "", "", "").Trim
            Dim talderexDbsId As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsCredential", talderexDbsActive & "Id", "", "", "").Trim
            Dim talderexDbsPw As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsCredential", talderexDbsActive & "Pw", "", "", "").Trim

            Dim mysqldump As String = IO.Path.Combine(CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "ServerPathDBS", "", "", "")), "bin", "mysqldump.exe")
            ' Each option is quoted on its own so that a password containing spaces or quotes
            ' still reaches mysqldump as a single argument.
            Dim mysqlConnect As String = QuoteArgument("-h" & talderexDbsHost) & " " & QuoteArgument("-P" & talderexDbsPort) & " " & QuoteArgument("-u" & talderexDbsId) & " " & QuoteArgument("-p" & talderexDbsPw)


            Dim arguments As String = ""
            Dim talderexBinPath As String = IO.Path.Combine(CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "ServerPathDBS", "", "", "")), "bin")
            Dim sslk As String = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistClient, "=", "Value", "General", "SSLKey", "", "", "1").Trim
            Dim sslk2 As String = sslk
            Dim sk As Boolean = True
            If sslk Is Nothing Or sslk.Length = 0 Then sk = False

            Dim sslkey As String
            ' The comparison lower-cases both sides, so a versionName of "SC" or "sc" reads the
            ' key folder from settingspathRSC; every other version looks for the key in the server
            ' bin folder.
            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName").ToLower
                Case "SC".ToLower
                    sslkey = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "settingspathRSC", "", "", ""))
                Case Else
                    sslkey = talderexBinPath
            End Select

            If Not System.IO.File.Exists(My.Computer.FileSystem.CombinePath(sslkey, sslk2)) Then
                sk = False
            End If
            If sk = False Then
                rtbWrite("No Valid File, Failed!", True, True, "rtbLog")
                lblMessage_SubHead.Text = "No Valid File, Failed!"
                Exit Sub
            End If

            Dim sslk3 As String = My.Computer.FileSystem.CombinePath(sslkey, sslk2)
            Dim backUpPath As String = txtToPath.Text
            ' The folder name is the clientName value, the letter D and a 14-digit timestamp, so a
            ' second backup run in a later second gets a new folder.
            Dim bckpFileName As String = renriZa.renriZaVariables.galreniaDictionary("clientName") + "D" + Now.ToString("yyyyMMddHHmmss")

            Dim backUpFolder As String = IO.Path.Combine(backUpPath, bckpFileName)
            If Not System.IO.Directory.Exists(backUpFolder) Then
                System.IO.Directory.CreateDirectory(backUpFolder)
            End If

            Dim bkUpFileName As String = ""
            ' The header file is named after the talderex database and the key name up to its
            ' first dot; with a key named client.pem it ends in ".client.@#$", which is the
            ' pattern restore skips.
            bkUpFileName = My.Computer.FileSystem.CombinePath(backUpFolder, talderexGV.talderexDatabaseName("talderex", False, "") & "." & sslk2.Split(".")(0) & ".@#$")

            'GenerateHead
            System.IO.File.Create(bkUpFileName).Dispose()
            ' The header holds only one line, the key's base name (client for client.pem).
            Dim mWriter = New StreamWriter(System.IO.File.Open(bkUpFileName, FileMode.OpenOrCreate))
            Using mWriter
                mWriter.WriteLine(sslk2.Split(".")(0))
            End Using
            mWriter.Close()


            'Database
            Dim mTable = New DataTable
            Dim qrySchemaTable As String = "SELECT * FROM " & talderexGV.talderexDatabaseName("tmp", False, "") & ".schemaTables WHERE tblyn = 1"
            mTable = talderexDbsTool.GetListTable(qrySchemaTable, 1, False)
            Dim vw As DataView = mTable.DefaultView
            ' The distinct schema count drives pb2, while pb1 counts individual table rows.
            vw.ToTable(True, {"tblschema"})
            pb2.Maximum = vw.ToTable(True, {"tblschema"}).Rows.Count
            pb2.Value = 0
            ' An empty selection only flags the backup button; the loop below then has nothing to
            ' do and the run still reports Completed.
            If mTable.Rows.Count = 0 Then
                renriZa.renriZaVariables.mdiParentForm.ep1.SetError(btnBackUp_Highlight, "Select Database!")
            End If

            pb1.Maximum = mTable.Rows.Count
            pb1.Value = 0

            For Each mDr As DataRow In mTable.Rows
                Select Case mDr("tblschema").ToString.ToLower
                    ' The mysql and sys system schemas are never dumped, even when flagged.
                    Case "mysql", "sys"

                    Case Else
                        rtbWrite(mDr("tblschema").ToString.ToLower & "." & mDr("tblname").ToString.ToLower, False, True, "rtbLog")
                        rtbWrite("..........", False, True, "rtbLog")

                        Dim mOptions As String = String.Empty
                        ' Every option ends in a space so the schema name can follow directly;
                        ' with Routines checked and Triggers unchecked this gives "--routines
                        ' --skip-triggers ".
                        If chkboxRoutines.Checked Then mOptions += "--routines "
                        If chkboxEvents.Checked Then mOptions += "--events "
                        If Not chkboxTriggers.Checked Then mOptions += "--skip-triggers "
                        If Not chkboxData.Checked Then mOptions += "--no-data "

                        arguments = mysqlConnect & " " & mOptions & QuoteArgument(mDr("tblschema").ToString.ToLower) & " " & QuoteArgument(mDr("tblname").ToString.ToLower)
                        bkUpFileName = My.Computer.FileSystem.CombinePath(backUpFolder, mDr("tblschema").ToString.ToLower & "." & mDr("tblname").ToString.ToLower & ".@#$")

                        Dim dump As Process = CreateToolProcess(talderexBinPath, "mysqldump.exe", arguments)
                        dump.StartInfo.RedirectStandardOutput = True
                        ' openssl encrypts stdin for the certificate in sslk3 using AES-256 and
                        ' writes DER output to the table's .@#$ file.
                        Dim encrypt As Process = CreateToolProcess(talderexBinPath, "openssl.exe", "smime -encrypt -binary -text -aes256 -out " & QuoteArgument(bkUpFileName) & " -outform DER " & QuoteArgument(sslk3))
                        encrypt.StartInfo.RedirectStandardInput = True
                        ' openssl is started first so its stdin is ready before mysqldump begins
                        ' writing output into the pipe.
                        encrypt.Start()
                        dump.Start()
                        dump.StandardOutput.BaseStream.CopyTo(encrypt.StandardInput.BaseStream)
                        ' Closing openssl's stdin signals end of input; without it openssl would
                        ' keep waiting and WaitForExit would never return.
                        encrypt.StandardInput.Close()
                        dump.WaitForExit()
                        encrypt.WaitForExit()
                        dump.Close()
                        encrypt.Close()

                        rtbWrite("Done!", True, True, "rtbLog")
                        pb1.Value += 1
                End Select
            Next
            rtbWrite("Completed!", True, True, "rtbLog")
            lblMessage_SubHead.Text = "Completed!"

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Decrypts each checked backup file listed in dgvTable and imports it with mysql into a schema
    ''' named by the file's first dot-separated part.
    ''' </summary>
    Private Sub restoreDatabaseNew()
        Try
            lblMessage_SubHead.Text = "" 'Clear status

            Dim mlocal As Boolean = False
            Dim mactive As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsActive", "talderexDbsDisconnect", "", "", "").Trim
            Dim talderexDbsActive As String = IIf(mactive.ToLower = "enable", "talderexTerminal", "talderexServer")

            If mlocal = True Then 'WorkAround
                talderexDbsActive = "talderexServer"
            End If

            Dim talderexBinPath As String = IO.Path.Combine(CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "ServerPathDBS", "", "", "")), "bin")
            Dim sslk2 As String = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistClient, "=", "Value", "General", "SSLKey", "", "", "1").Trim
            Dim sk As Boolean = True
            If sslk2 Is Nothing Or sslk2.Length = 0 Then sk = False

            ' The key is only looked for in the bin folder, regardless of versionName, and openssl
            ' later receives the bare name, resolved against its working directory, which is that
            ' same bin folder.
            If Not System.IO.File.Exists(My.Computer.FileSystem.CombinePath(talderexBinPath, sslk2)) Then
                sk = False
            End If
            If sk = False Then
                rtbWrite("No Valid File, Restore Failed!", True, True, "rtbLog")
                lblMessage_SubHead.Text = "No Valid File, Restore Failed!"
                Exit Sub
            End If

            Dim talderexDbsHost As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsHost", talderexDbsActive & "Host", "", "", "").Trim
            Dim talderexDbsPort As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsHost", talderexDbsActive & "Port", "", "", "").Trim
            Dim talderexDbsId As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsCredential", talderexDbsActive & "Id", "", "", "").Trim
            Dim talderexDbsPw As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsCredential", talderexDbsActive & "Pw", "", "", "").Trim

            Dim fnameOnly As String
            Dim cmdLineItem As String = ""

            ' Each option keeps a trailing space so the database name can be appended for every
            ' file.
            cmdLineItem = QuoteArgument("--host=" & talderexDbsHost) & " " & QuoteArgument("--port=" & talderexDbsPort) &
                    " " & QuoteArgument("--user=" & talderexDbsId) & " " & QuoteArgument("--password=" & talderexDbsPw) & " "

            ' Decrypted copies go to a fresh timestamped folder under the backup path so they can
            ' be deleted as a group at the end.
            Dim decrptPath As String = IO.Path.Combine(txtToPath.Text, "Decrypted" & Now.ToString("yyyyMMddHHmmss"))
            If Not System.IO.Directory.Exists(decrptPath) Then
                System.IO.Directory.CreateDirectory(decrptPath)
            End If

            Dim fileEntries As String() = Directory.GetFiles(txtToPath.Text, "*.@#$")

            Dim aProcess As String

            '---------This part will create database schema-----------------------------------------------------------------------------
            pb1.Maximum = fileEntries.Length
            pb1.Value = 0
            For Each drow As DataGridViewRow In dgvTable.Rows
                If CBool(drow.Cells("chkBoxT").Value) = True Then
                    fnameOnly = CStr(drow.Cells("fileName").Value)
                    ' For a file named shop.orders.@#$ the name without extension is shop.orders,
                    ' so index 1 is orders and index 0 below is shop; a name with no dot makes
                    ' index 1 throw, which the handler catches.
                    Dim mFile As String = IO.Path.GetFileNameWithoutExtension(fnameOnly).Split(".")(1)

                    ' Skips the header file written by backup, whose second part is the key's base
                    ' name rather than a table.
                    If mFile = sslk2.Split(".")(0) Then Continue For

                    rtbWrite(fnameOnly & "..........", False, True, "rtbLog")
                    Dim schema As String = IO.Path.GetFileNameWithoutExtension(fnameOnly).Split(".")(0)

                    ' Backticks inside the name are doubled so it stays one quoted identifier,
                    ' e.g. a`b becomes `a``b`.
                    ra = talderexDbsTool.talderexExecuteSQL("CREATE SCHEMA IF NOT EXISTS `" & schema.Replace("`", "``") & "`", 0, False)
                    Dim decrptFile As String = IO.Path.Combine(decrptPath, IO.Path.GetFileName(fnameOnly))
                    ' openssl reads the encrypted file, decrypts it with the private key and
                    ' writes plain SQL into the Decrypted folder.
                    aProcess = "smime -decrypt -in " & QuoteArgument(fnameOnly) & " -binary -inform DEM -inkey " & QuoteArgument(sslk2) & " -out " & QuoteArgument(decrptFile)
                    Dim decrypt As Process = CreateToolProcess(talderexBinPath, "openssl.exe", aProcess)
                    decrypt.Start()
                    decrypt.WaitForExit()
                    decrypt.Close()

                    Dim decrptFullPath As String = IO.Path.Combine(talderexBinPath, decrptFile)
                    ' The schema name is passed as mysql's default database so statements in the
                    ' dump without a schema prefix land in it.
                    aProcess = cmdLineItem & QuoteArgument(IO.Path.GetFileNameWithoutExtension(fnameOnly).Split(".")(0))
                    Dim import As Process = CreateToolProcess(talderexBinPath, "mysql.exe", aProcess)
                    import.StartInfo.RedirectStandardInput = True
                    import.Start()
                    ' When the decrypted file is missing, mysql still runs with empty input and
                    ' the entry is logged as Done.
                    If System.IO.File.Exists(decrptFullPath) Then
                        Using fs As FileStream = System.IO.File.OpenRead(decrptFullPath)
                            fs.CopyTo(import.StandardInput.BaseStream)
                        End Using
                    End If
                    ' Closing stdin ends mysql's input so it can exit; WaitForExit would otherwise
                    ' block.
                    import.StandardInput.Close()
                    import.WaitForExit()
                    import.Close()

                    ' The decrypted SQL is removed right after import so only encrypted copies
                    ' stay on disk.
                    If System.IO.File.Exists(decrptFullPath) Then
                        System.IO.File.Delete(decrptFullPath)
                    End If
                    rtbWrite("Done!", True, True, "rtbLog")
                    pb1.Value += 1
                Else
                    pb1.Value += 1
                End If
            Next
            If System.IO.Directory.Exists(decrptPath) Then
                ' Directory.Delete without recursion succeeds only on an empty folder; if anything
                ' is left, the exception goes to the error handler after all imports have run.
                System.IO.Directory.Delete(decrptPath)
            End If
            rtbWrite("Completed!", True, True, "rtbLog")
            lblMessage_SubHead.Text = "Completed!"

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an unstarted process with no window and no shell so callers can redirect its streams
    ''' before Start.
    ''' </summary>
    Friend Shared Function CreateToolProcess(binPath As String, exeName As String, arguments As String) As Process
        Dim toolPath As String = IO.Path.Combine(binPath, exeName)
        ' When the tool is absent from binPath the bare name is used, leaving the lookup to the
        ' operating system's executable search.
        If Not System.IO.File.Exists(toolPath) Then toolPath = exeName
        Dim p As Process = New Process()
        p.StartInfo.FileName = toolPath
        p.StartInfo.Arguments = arguments
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.UseShellExecute = False
        ' Relative file names in the arguments, such as the restore key, resolve against binPath.
        p.StartInfo.WorkingDirectory = binPath
        Return p
    End Function

    ''' <summary>
    ''' Quotes one argument for the standard Windows command-line parser, so the receiving tool sees
    ''' exactly the original string.
    ''' </summary>
    Friend Shared Function QuoteArgument(value As String) As String
        If value Is Nothing Then value = ""
        ' Values with no space, tab or quote pass through unchanged, backslashes included; an
        ' empty or null value becomes "" so it still counts as one argument.
        If value.Length > 0 AndAlso value.IndexOfAny({" "c, ControlChars.Tab, """"c}) < 0 Then Return value
        Dim sb As New System.Text.StringBuilder("""")
        Dim backslashes As Integer = 0
        For Each c As Char In value
            ' Backslashes are only counted here, since how many to emit depends on the character
            ' that follows them.
            If c = "\"c Then
                backslashes += 1
                Continue For
            End If
            If c = """"c Then
                ' Backslashes before a quote are doubled and one more escapes the quote: a\"b
                ' becomes "a\\\"b".
                sb.Append("\"c, backslashes * 2 + 1)
            Else
                ' Backslashes before any other character are literal and are copied as counted.
                sb.Append("\"c, backslashes)
            End If
            backslashes = 0
            sb.Append(c)
        Next
        ' Trailing backslashes are doubled so the closing quote is not escaped: C:\My Dir\ becomes
        ' "C:\My Dir\\".
        sb.Append("\"c, backslashes * 2)
        sb.Append(""""c)
        Return sb.ToString()
    End Function

#End Region



    ''' <summary>
    ''' Double-clicking the chkBoxS header checks every schema row with the left button and clears
    ''' them with the right, writing tblyn for all rows of schemaTables so the next backup follows
    ''' the choice.
    ''' </summary>
    Private Sub dgvSchema_ColumnHeaderMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvSchema.ColumnHeaderMouseDoubleClick
        Try
            If dgvSchema.RowCount = 0 Then Exit Sub
            If Not dgvSchema.Columns("chkBoxS").Index = e.ColumnIndex Then Exit Sub
            ' Deselecting the current cell and moving focus to dgvTable stops a pending edit in
            ' the checkbox column from overwriting the values set below.
            If Not dgvSchema.CurrentCell Is Nothing Then dgvSchema.CurrentCell.Selected = False

            dgvTable.Select()
            dgvTable.Focus()

            Select Case e.Button
                Case MouseButtons.Left
                    For Each row As DataGridViewRow In dgvSchema.Rows
                        row.Cells("chkBoxS").Value = True
                    Next
                    ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("tmp", False, "") & ".schemaTables SET `tblyn` = 1", 0, False)
                Case MouseButtons.Right
                    For Each row As DataGridViewRow In dgvSchema.Rows
                        row.Cells("chkBoxS").Value = False
                    Next
                    ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("tmp", False, "") & ".schemaTables SET `tblyn` = 0", 0, False)
            End Select

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' In workbench mode a double-click copies the schema name to txtSchema and, in QRY mode,
    ''' inserts "schema." at the caret in rtbQuery.
    ''' </summary>
    Private Sub dgvSchema_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvSchema.CellMouseDoubleClick
        Try
            If Not linkClickedStr = "lnklblWB" Then Exit Sub

            txtSchema.Text = CStr(dgvSchema.CurrentCell.Value) 'Schema Name
            txtTable.Text = ""
            Select Case cmbType.Text.ToUpper
                Case "QRY"
                    ' The caret is saved because assigning Text resets it; with the caret at 7 and
                    ' "shop." inserted, it is placed at 12.
                    Dim selStart As Integer = rtbQuery.SelectionStart
                    Dim concatenate As String = dgvSchema.CurrentCell.Value & "."
                    rtbQuery.Text = rtbQuery.Text.Insert(rtbQuery.SelectionStart, concatenate)
                    rtbQuery.SelectionStart = selStart + concatenate.Length
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Like the schema handler, but fills both the schema and the table boxes and inserts
    ''' "schema.table " with a trailing space so the next word can be typed straight away.
    ''' </summary>
    Private Sub dgvTable_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvTable.CellMouseDoubleClick
        Try
            If Not linkClickedStr = "lnklblWB" Then Exit Sub
            If dgvTable.CurrentRow Is Nothing Then Exit Sub
            txtSchema.Text = CStr(dgvTable.CurrentRow.Cells("tblschema").Value)
            txtTable.Text = CStr(dgvTable.CurrentCell.Value)

            Select Case cmbType.Text.ToUpper
                Case "QRY"
                    Dim selStart As Integer = rtbQuery.SelectionStart
                    Dim concatenate As String = dgvTable.CurrentRow.Cells("tblschema").Value & "." & dgvTable.CurrentCell.Value & " "
                    rtbQuery.Text = rtbQuery.Text.Insert(rtbQuery.SelectionStart, concatenate)
                    rtbQuery.SelectionStart = selStart + concatenate.Length
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub
End Class
