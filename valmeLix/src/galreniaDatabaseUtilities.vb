''' <summary>
''' Schema lookups and the whole-server backup, restore, folder copy, dump and script-file jobs
''' that galreniaToolsMethods wraps for the main window's worker (menus 0032, 0033, 0039). The
''' tools run as talderexDBUpdate's backup does: mysqldump, mysql and openssl from the bin folder
''' under the settings' ServerPathDBS, one schema.table.@#$ file per table, encrypted with the
''' client's SSLKey certificate when asked. A failed step throws, so the wrapper returns False.
''' </summary>
Public Class galreniaDatabaseUtilities

    Dim talderexGV As New renriZa.renriZaVariables
    Private talderexDbsTool As New renriZa.talderexDatabaseTools

    ''' <summary>
    ''' INFORMATION_SCHEMA rows of one schema, read the same way as dbSyncTool.schema_table:
    ''' "tables" gives SELECT * of TABLES (name in column 2), "columns" the column_name of a table,
    ''' "partition" the partitioned TABLE_NAMEs (only tableof's when one is given).
    ''' </summary>
    Public Function schema_table(ByVal dbsName As String, Optional sqlstrof As String = "tables", Optional tableof As String = "") As DataTable
        Dim dt As New DataTable
        Try
            Dim sqlstr As String = ""
            Select Case sqlstrof.ToLower
                Case "columns" : sqlstr = "SELECT DISTINCT column_name FROM information_schema.columns WHERE table_name = @tableof AND TABLE_SCHEMA = @dbsName"
                Case "tables" : sqlstr = "SELECT * FROM INFORMATION_SCHEMA.tables WHERE TABLE_SCHEMA = @dbsName"
                Case "partition" : sqlstr = "SELECT DISTINCT TABLE_NAME FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = @dbsName AND PARTITION_NAME IS NOT NULL AND (@tableof = '' OR TABLE_NAME = @tableof)"
            End Select
            Using dbc As MySql.Data.MySqlClient.MySqlConnection = renriZa.renriZaVariables.talderexDbsConnection(False)
                dbc.Open()
                Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sqlstr, dbc)
                cmd.Parameters.AddWithValue("@tableof", If(tableof, ""))
                cmd.Parameters.AddWithValue("@dbsName", dbsName)
                Using dbr As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()
                    dt.Load(dbr)
                End Using
            End Using
            Return dt
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return dt
        End Try
    End Function

#Region "Backup and Restore"
    ''' <summary>ENCRYPT: every table of every schema (or of arrStringOf's schemas), encrypted.</summary>
    Public Sub _BackUpAllDatabases(ByVal BackupDirectory As String, Optional ByVal arrStringOf() As String = Nothing)
        Dim schemas As String() = If(arrStringOf, allSchemas())
        backupSchemas(backupFolderOf(BackupDirectory, "D"), schemas, "--routines --events --triggers ", sslCertificate())
    End Sub

    ''' <summary>DUMP: every table of every schema, as plain mysqldump text.</summary>
    Public Sub _talderexBackUpDumpNew(ByVal BackupDirectory As String)
        backupSchemas(backupFolderOf(BackupDirectory, "P"), allSchemas(), "--routines --events --triggers ", "")
    End Sub

    ''' <summary>SECURE: a copy of the client folder (settings, user and menu files).</summary>
    Public Sub _BackUpCopyFolder(ByVal BackupVariables As String)
        Dim clientPath As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath", "", "", "")
        My.Computer.FileSystem.CopyDirectory(clientPath, backupFolderOf(BackupVariables, "S"), True)
    End Sub

    ''' <summary>
    ''' Restores every schema.table.@#$ file of resDirectory (only databaseOf's when given) with
    ''' mysql into its schema. A folder holding the key header file written by an encrypted backup
    ''' is decrypted first with the client's SSLKey private key.
    ''' </summary>
    Public Sub _RestoreAllDatabases(ByVal resDirectory As String, ByVal databaseOf As String)
        Dim binPath As String = toolBinPath()
        Dim headerFile As String = String.Empty
        For Each f As String In IO.Directory.GetFiles(resDirectory, "*.@#$")
            Dim parts As String() = IO.Path.GetFileNameWithoutExtension(f).Split("."c)
            If parts.Length = 2 AndAlso parts(0) = renriZa.renriZaVariables.talderexDatabaseName("talderex", False, "") AndAlso New IO.FileInfo(f).Length < 256 Then
                If IO.File.ReadAllText(f).Trim = parts(1) Then headerFile = f
            End If
        Next
        Dim decrptPath As String = IO.Path.Combine(resDirectory, "Decrypted" & Now.ToString("yyyyMMddHHmmss"))
        If headerFile.Length > 0 Then IO.Directory.CreateDirectory(decrptPath)
        Dim sslKey As String = IO.Path.Combine(binPath, CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistClient, "=", "Description", "General", "SSLKey", "", "", "1")).Trim)
        For Each f As String In IO.Directory.GetFiles(resDirectory, "*.@#$")
            Dim parts As String() = IO.Path.GetFileNameWithoutExtension(f).Split("."c)
            If f = headerFile OrElse parts.Length < 2 Then Continue For
            If (databaseOf & "").Length > 0 AndAlso parts(0).ToLower <> databaseOf.ToLower Then Continue For
            Dim sqlFile As String = f
            If headerFile.Length > 0 Then
                sqlFile = IO.Path.Combine(decrptPath, IO.Path.GetFileName(f))
                runTool(binPath, "openssl.exe", "smime -decrypt -binary -inform DER -in " & talderexDBUpdate.QuoteArgument(f) & " -inkey " & talderexDBUpdate.QuoteArgument(sslKey) & " -out " & talderexDBUpdate.QuoteArgument(sqlFile), Nothing, Nothing)
            End If
            Dim ra As Integer = talderexDbsTool.talderexExecuteSQL("CREATE SCHEMA IF NOT EXISTS `" & parts(0).Replace("`", "``") & "`", 0, False)
            Using fs As IO.FileStream = IO.File.OpenRead(sqlFile)
                runTool(binPath, "mysql.exe", connectArguments() & talderexDBUpdate.QuoteArgument(parts(0)), fs, Nothing)
            End Using
            If headerFile.Length > 0 Then IO.File.Delete(sqlFile)
        Next
        If headerFile.Length > 0 Then IO.Directory.Delete(decrptPath)
    End Sub

    ''' <summary>
    ''' Runs the tools folder's scrypt.txt (";"-separated). BackupDbs;schema;..., BackupTables;
    ''' schema;table;..., BackupQuery;schema;table;where, BackupStructure;schema;... and
    ''' BackupTrigger;schema;... dump into resDirectory as plain text; any other file is run as
    ''' an SQL script through talderexExecuteSQLScript (which deletes it after).
    ''' </summary>
    Public Sub _ExecuteScyptFile(ByVal resDirectory As String)
        Dim scryptFile As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\scrypt.txt"
        Dim fromFile As String() = IO.File.ReadAllText(scryptFile).Split(";"c).Select(Function(s) s.Trim).Where(Function(s) s.Length > 0).ToArray
        Select Case fromFile(0).ToLower
            Case "BackupDbs".ToLower
                backupSchemas(resDirectory, fromFile.Skip(1).ToArray, "--routines --events --triggers ", "")
            Case "BackupStructure".ToLower
                backupSchemas(resDirectory, fromFile.Skip(1).ToArray, "--no-data ", "")
            Case "BackupTrigger".ToLower
                backupSchemas(resDirectory, fromFile.Skip(1).ToArray, "--no-data --no-create-info --triggers ", "")
            Case "BackupTables".ToLower
                IO.Directory.CreateDirectory(resDirectory)
                For Each tbl As String In fromFile.Skip(2)
                    dumpTable(resDirectory, fromFile(1), tbl, "--triggers ", "")
                Next
            Case "BackupQuery".ToLower
                IO.Directory.CreateDirectory(resDirectory)
                dumpTable(resDirectory, fromFile(1), fromFile(2), talderexDBUpdate.QuoteArgument("--where=" & fromFile(3)) & " ", "")
            Case Else
                Dim ra As Integer = talderexDbsTool.talderexExecuteSQLScript(scryptFile, False, ";")
        End Select
    End Sub

    'Folder of a backup: the folder after the mode in "MODE,folder" (the BackUp dialog's strings),
    'else the settings' BackupPath; then clientName, a kind letter and a timestamp as the form does
    Private Function backupFolderOf(ByVal variablesOf As String, ByVal kindOf As String) As String
        Dim parts As String() = (variablesOf & "").Split(","c)
        Dim folder As String = If(parts.Length > 1 AndAlso parts(1).Trim.Length > 0, parts(1).Trim,
                                  talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "BackupPath", "", "", ""))
        Return IO.Path.Combine(folder, renriZa.renriZaVariables.galreniaDictionary("clientName") & kindOf & Now.ToString("yyyyMMddHHmmss"))
    End Function

    Private Function allSchemas() As String()
        Dim dt As DataTable = talderexDbsTool.GetListTable("SELECT SCHEMA_NAME FROM INFORMATION_SCHEMA.SCHEMATA WHERE SCHEMA_NAME NOT IN ('mysql', 'sys', 'information_schema', 'performance_schema')", 1, False)
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) r("SCHEMA_NAME").ToString).ToArray
    End Function

    'The SSLKey certificate, looked up as talderexDBUpdate.backUpDatabaseNew does, with the header
    'file that marks the backup as encrypted; a missing certificate fails the backup
    Private Function sslCertificate() As String
        Dim sslk As String = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistClient, "=", "Value", "General", "SSLKey", "", "", "1")).Trim
        Dim sslFolder As String = toolBinPath()
        If renriZa.renriZaVariables.galreniaDictionary("versionName").ToLower = "sc" Then
            sslFolder = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "settingspathRSC", "", "", "")
        End If
        Dim sslCert As String = IO.Path.Combine(sslFolder, sslk)
        If sslk.Length = 0 OrElse Not IO.File.Exists(sslCert) Then Throw New IO.FileNotFoundException("No Valid File, Failed!", sslCert)
        Return sslCert
    End Function

    Private Sub backupSchemas(ByVal folderOf As String, ByVal schemasOf As String(), ByVal optionsOf As String, ByVal sslCertOf As String)
        IO.Directory.CreateDirectory(folderOf)
        If sslCertOf.Length > 0 Then
            Dim keyName As String = IO.Path.GetFileName(sslCertOf).Split("."c)(0)
            IO.File.WriteAllText(IO.Path.Combine(folderOf, renriZa.renriZaVariables.talderexDatabaseName("talderex", False, "") & "." & keyName & ".@#$"), keyName & vbCrLf)
        End If
        For Each schema As String In schemasOf
            For Each row As DataRow In schema_table(schema, "tables", "").Rows
                If row("TABLE_TYPE").ToString = "BASE TABLE" Then dumpTable(folderOf, schema, row("TABLE_NAME").ToString, optionsOf, sslCertOf)
            Next
        Next
    End Sub

    'One table into folder\schema.table.@#$, piped through openssl smime when a certificate is given
    Private Sub dumpTable(ByVal folderOf As String, ByVal schemaOf As String, ByVal tableOf As String, ByVal optionsOf As String, ByVal sslCertOf As String)
        Dim binPath As String = toolBinPath()
        Dim outFile As String = IO.Path.Combine(folderOf, schemaOf & "." & tableOf & ".@#$")
        Dim arguments As String = connectArguments() & optionsOf & talderexDBUpdate.QuoteArgument(schemaOf) & " " & talderexDBUpdate.QuoteArgument(tableOf)
        If sslCertOf.Length = 0 Then
            Using fs As IO.FileStream = IO.File.Create(outFile)
                runTool(binPath, "mysqldump.exe", arguments, Nothing, fs)
            End Using
        Else
            Dim encrypt As Process = talderexDBUpdate.CreateToolProcess(binPath, "openssl.exe", "smime -encrypt -binary -text -aes256 -out " & talderexDBUpdate.QuoteArgument(outFile) & " -outform DER " & talderexDBUpdate.QuoteArgument(sslCertOf))
            encrypt.StartInfo.RedirectStandardInput = True
            encrypt.Start()
            Try
                runTool(binPath, "mysqldump.exe", arguments, Nothing, encrypt.StandardInput.BaseStream)
            Finally
                encrypt.StandardInput.Close()
                encrypt.WaitForExit()
            End Try
            If encrypt.ExitCode <> 0 Then Throw New Exception("openssl " & outFile & " failed")
            encrypt.Close()
        End If
    End Sub

    'Starts a tool of the bin folder, feeds it inputOf, copies its output to outputOf, and throws
    'when it ends with an error
    Private Sub runTool(ByVal binPath As String, ByVal exeName As String, ByVal arguments As String, ByVal inputOf As IO.Stream, ByVal outputOf As IO.Stream)
        Dim p As Process = talderexDBUpdate.CreateToolProcess(binPath, exeName, arguments)
        p.StartInfo.RedirectStandardInput = inputOf IsNot Nothing
        p.StartInfo.RedirectStandardOutput = outputOf IsNot Nothing
        p.Start()
        If inputOf IsNot Nothing Then
            inputOf.CopyTo(p.StandardInput.BaseStream)
            p.StandardInput.Close()
        End If
        If outputOf IsNot Nothing Then p.StandardOutput.BaseStream.CopyTo(outputOf)
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New Exception(exeName & " " & arguments.Split(" "c).Last & " failed")
        p.Close()
    End Sub

    Private Function toolBinPath() As String
        Return IO.Path.Combine(CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "ServerPathDBS", "", "", "")), "bin")
    End Function

    'Host, port and credential of the active database, chosen as talderexDBUpdate's backup does
    Private Function connectArguments() As String
        Dim mactive As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsActive", "talderexDbsDisconnect", "", "", "").Trim
        Dim talderexDbsActive As String = IIf(mactive.ToLower = "enable", "talderexTerminal", "talderexServer")
        Dim valueOf = Function(groupOf As String, idOf As String) CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", groupOf, talderexDbsActive & idOf, "", "", "")).Trim
        Return talderexDBUpdate.QuoteArgument("--host=" & valueOf("talderexDbsHost", "Host")) & " " & talderexDBUpdate.QuoteArgument("--port=" & valueOf("talderexDbsHost", "Port")) & " " &
               talderexDBUpdate.QuoteArgument("--user=" & valueOf("talderexDbsCredential", "Id")) & " " & talderexDBUpdate.QuoteArgument("--password=" & valueOf("talderexDbsCredential", "Pw")) & " "
    End Function
#End Region

End Class
