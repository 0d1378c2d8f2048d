Imports MySql.Data.MySqlClient
Imports MySqlBackup
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms.ListView
Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

    Public Function backupSyncDbs(syncTypeOf As String, trackTblAllOf As DataTable) As Boolean
        Try
            Dim cmdStr As String
            Dim cmdCredential As String
            Dim dbSchemas As DataTable
            Dim OutputFileName As String
            Dim trackCount As Integer
            Dim backupPath As String
            Dim cmdPath As String
            Dim trackDone As Integer

            trackCount = 0
            trackDone = 0

            backupPath = String.Empty
            ' The backup root is the configured server path, lower-cased, with "ipdatasync/backup"
            ' appended.
            backupPath &= talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            backupPath += "ipdatasync/backup"

            Dim isTerminal As Boolean = False
            Dim talderexDbsActive As String = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsActive", "talderexDbsDisconnect", "", "", "").Trim
            Dim [typeOf] As String = IIf(talderexDbsActive.ToLower = "enable", "talderexTerminal",
                                                                                    "talderexServer")

            If isTerminal Then
                [typeOf] = "talderexServer"
            End If

            Dim DbsHost = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsHost", [typeOf] & "Host", "", "", "").Trim)
            Dim DbsPort = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsHost", [typeOf] & "Port", "", "", "").Trim)
            Dim DbsId = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsCredential", [typeOf] & "Id", "", "", "").Trim)
            Dim DbsPw = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsCredential", [typeOf] & "Pw", "", "", "").Trim)
            cmdPath = Path.Combine(CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "ServerPathDBS", "", "", "")), "bin", "mysqldump.exe")

            ' Host, user and password are quoted separately, so values that contain spaces or
            ' quotes reach mysqldump as single arguments.
            cmdCredential = String.Format("-h{0} -u{1} -p{2}", QuoteArg(DbsHost), QuoteArg(DbsId), QuoteArg(DbsPw))
            cmdStr = ""
            ' One folder is made per run: client name, then the first letter of syncTypeOf, then a
            ' timestamp to the second. For example, "Upload" contributes "U". An empty syncTypeOf
            ' makes Substring throw, so the outer Catch returns False.
            OutputFileName = Path.Combine(backupPath, renriZa.renriZaVariables.galreniaDictionary("clientName") & syncTypeOf.Substring(0, 1) & Now.ToString("yyyyMMddHHmmss"))

            If Not Directory.Exists(OutputFileName) Then
                Directory.CreateDirectory(OutputFileName)
            End If

            Dim Outputfile As String = ""

            'Prepare the process to run
            Dim start As New ProcessStartInfo
            'Enter the executable to run, including the complete path
            start.FileName = cmdPath
            start.RedirectStandardError = True
            start.RedirectStandardInput = False
            ' Standard output is redirected so that OnDataReceived1 receives the dump line by
            ' line. The executable is run directly, with no shell and no window.
            start.RedirectStandardOutput = True
            start.StandardOutputEncoding = System.Text.Encoding.Default
            start.UseShellExecute = False
            start.CreateNoWindow = True
            start.ErrorDialog = False

            dbSchemas = New DataTable
            dbSchemas.Columns.Add("SCHEMA_NAME")

            ' The comparison is case-insensitive. Upload dumps only the local schema, download
            ' dumps only the remote schema, and any other value dumps all four schemas.
            Select Case syncTypeOf.ToLower
                Case "UPLOAD".ToLower
                    dbSchemas.Rows.Add("srv_local_tables")
                Case "DOWNLOAD".ToLower
                    dbSchemas.Rows.Add("srv_remote_tables")
                Case Else
                    dbSchemas.Rows.Add("srv_local_tables")
                    dbSchemas.Rows.Add("srv_remote_tables")
                    dbSchemas.Rows.Add("srv_lsync_tables")
                    dbSchemas.Rows.Add("srv_rsync_tables")
            End Select

            For Each SCHEMAS As DataRow In dbSchemas.Rows
                Select Case SCHEMAS.Item(0).ToString.ToLower
                    Case "mysql", "sys"
                        Continue For
                    Case Else
                        logString = SCHEMAS.Item("SCHEMA_NAME")
                        rtbWrite(logString, False, True, "actlog")
                        trackCount = trackTblAllOf.Rows.Count
                        trackDone = 0

                        ' The progress bar is reset for each schema and counts the tables in
                        ' trackTblAllOf.
                        Me.pb1.Maximum = trackTblAllOf.Rows.Count
                        Me.pb1.Value = 0

                        For Each tbl As DataRow In trackTblAllOf.Rows
                            ' Each call dumps a single table from one schema, with that schema's
                            ' routines, events and triggers included. Schema and table names are
                            ' lower-cased before quoting.
                            cmdStr = cmdCredential & "  --routines --events --triggers " & QuoteArg(SCHEMAS.Item("SCHEMA_NAME").ToString.ToLower) & " " & QuoteArg(tbl.Item("fldtblname").ToString.ToLower)

                            Outputfile = Path.Combine(OutputFileName, SCHEMAS.Item("SCHEMA_NAME").ToString.ToLower & "." & tbl.Item("fldtblname").ToString.ToLower & ".@#$")
                            ' The file is overwritten if it exists and is written as UTF-8. It
                            ' must be open before the process starts, because the output handler
                            ' writes to this field.
                            OutputStream = New System.IO.StreamWriter(Outputfile, False, System.Text.Encoding.UTF8)

                            start.Arguments = cmdStr
                            Dim proc As New Process

                            proc.StartInfo = start
                            AddHandler proc.OutputDataReceived, AddressOf OnDataReceived1

                            Try
                                proc.Start()
                            Catch
                                OutputStream.Close()
                                proc.Close()
                                Throw
                            End Try
                            proc.BeginOutputReadLine()
                            ' The parameterless WaitForExit also waits for the asynchronous output
                            ' reads to finish, so every line is written before the stream is
                            ' flushed and closed.
                            proc.WaitForExit()
                            OutputStream.Flush()
                            OutputStream.Close()

                            proc.Close()
                            trackDone += 1

                            pb1.Value += 1
                        Next

                        logString = " --> Done!"
                        rtbWrite(logString, True, False, "actlog")
                End Select
            Next

            Return True

        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Quotes a value with the usual Windows rules for splitting a command line. Backslashes are
    ''' literal unless they come before a quote. Before an embedded quote they are doubled and one
    ''' more is added, and a trailing run is doubled so it cannot escape the closing quote. For
    ''' example, a\"b becomes "a\\\"b", and C:\x\ becomes "C:\x\\". Nothing becomes "".
    ''' </summary>
    Private Shared Function QuoteArg(value As String) As String
        If value Is Nothing Then value = ""
        Dim sb As New System.Text.StringBuilder("""")
        Dim slashes As Integer = 0
        For Each ch As Char In value
            If ch = "\"c Then
                slashes += 1
            Else
                If ch = """"c Then
                    sb.Append("\"c, slashes * 2 + 1)
                Else
                    sb.Append("\"c, slashes)
                End If
                sb.Append(ch)
                slashes = 0
            End If
        Next
        sb.Append("\"c, slashes * 2)
        sb.Append(""""c)
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' A Nothing value marks the end of the stream and is ignored. Each line is turned back into
    ''' bytes with the default code page and read again as UTF-8 before it is written with a newline
    ''' to the current OutputStream.
    ''' </summary>
    Public Sub OnDataReceived1(ByVal Sender As Object, ByVal e As DataReceivedEventArgs)
        If e.Data IsNot Nothing Then

            Dim org As String
            org = e.Data
            Dim mybyte() As Byte
            mybyte = System.Text.Encoding.Default.GetBytes(org)
            org = System.Text.Encoding.UTF8.GetString(mybyte)
            OutputStream.WriteLine(org)
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The Boolean result is kept in a local variable and not used afterward.
        Dim o As Boolean = dump_simulateRecords("2020-11-01 23:10:10")
    End Sub
End Class
