' Stand-in for the vendor's web control panel: the HTTP(S) site that vallaDex.cPanelClass,
' galreniaFileManager, galreniaActivate, galreniaServiceCentre, dbSyncTool and SplashSupport reach
' through the "URL" group of the version list (Activate, ControlPanel, ServiceCentre, FixTool,
' IPSYNC, IPWEB, IPWEBFiles, localhost). It answers only the pages those callers request, in the
' formats they parse: records end with "#", fields are split by ",", details are key=value pairs.
' - The file manager's pages keep their data in a MariaDB schema of their own, made on start.
' - The sync pages keep files under the data folder (clients/<clientid>/uploadServer for
'   uploads, clients/<clientid>/downloadServer for what the client downloads) and run the
'   uploaded SQL into the server's databases.
' - Pages that would grant or confirm a licence always refuse, whatever they are sent.
' Every request needs the Basic credentials given on the command line, except the /localhost/
' tree, which stands for the client's own web server that the code reaches without credentials.
' Start: mono ControlPanel.exe port=8642 data=<folder> db="Server=127.0.0.1;Uid=<user>;Pwd=<pw>"
'        [user=ipsupport] [pass=cpanel-standin] [store=cpanel_standin] [mirror=srv_tmp_remote]
'        [shop=ipweb_shop]  (user/pass as in the settings; mirror is the client's remote mirror
'        database that the downloaded dumps insert into; shop is the web shop's database)
Module ControlPanel

    Private ReadOnly cfg As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"port", "8642"}, {"data", "cpanel-data"}, {"db", "Server=127.0.0.1;Uid=root"}, {"user", "ipsupport"},
        {"pass", "cpanel-standin"}, {"store", "cpanel_standin"}, {"mirror", "srv_tmp_remote"}, {"shop", "ipweb_shop"}}

    ' Columns of each store table, in the order the callers read them.
    Private ReadOnly kinds As New Dictionary(Of String, String()) From {
        {"activate", {"procId", "sigId", "basId", "tempId", "regId", "sysCNo", "sysLNo", "sysTNo", "sysFlag", "prodNo",
                      "clientName", "clientId", "updateDate", "systemPath", "systemName", "systemType", "warranty", "endDate"}},
        {"system", {"prodNo", "ammyyId", "anydeskId", "systemIP", "contrAmt", "contrDate", "receipt", "remark"}},
        {"users", {"AUserName", "AUserPassword", "AUserPermission", "AUserNote"}},
        {"activatecount", {"userName", "userDate", "updateDate", "sysTNo", "sysCNo", "sysLNo", "sysFlag", "clientId", "clientName",
                           "systemPath", "systemName", "systemType", "prodNo", "procId", "sigId", "basId", "tempId", "regId"}},
        {"activatereg", {"userName", "userDate", "updateDate", "sysFlag", "clientName", "prodNo", "procId", "sigId", "basId",
                         "tempId", "regId", "companyName", "companyAddress", "inchargeName", "contactNo1", "contactNo2",
                         "contactNo3", "emailId"}},
        {"validate", {"prodNo", "procId", "sigId", "basId", "updateDate", "clientName", "clientId", "sysCNo", "sysLNo", "sysTNo",
                      "sysFlag", "systemPath", "systemName", "systemType", "entryId"}},
        {"flag", {"talderexClass", "talderexType", "talderexValue", "talderexStatus", "talderexUClient", "talderexUSupport",
                  "talderexUAdmin", "talderexSupSys"}},
        {"log", {"autono", "prodNo", "versionNo", "systemPath", "systemName", "systemType", "startDate", "endDate", "statusFlag",
                 "clientId", "clientName"}}}
    Private ReadOnly keys As New Dictionary(Of String, String()) From {
        {"activate", {"prodNo"}}, {"system", {"prodNo"}}, {"users", {"AUserName"}}, {"flag", {"talderexClass", "talderexType"}}}
    ' The sixteen fields of galreniaActivateItem, in the order cPanelClass reads them.
    Private ReadOnly actFields As String() = kinds("activate").Take(16).ToArray
    Private ReadOnly psbFields As String() = {"procId", "sigId", "basId", "tempId", "regId", "prodNo", "clientName", "updateDate"}
    ' Tables the sync code never copies.
    Private ReadOnly noSync As String() = {"def_0001_sync_tables", "def_0002_sync_defaults", "trd_24h_posinvoicehold_det", "trd_24h_posinvoicehold_mst"}

    Sub Main(args As String())
        For Each a In args
            If a.IndexOf("="c) > 0 Then cfg(a.Substring(0, a.IndexOf("="c))) = a.Substring(a.IndexOf("="c) + 1)
        Next
        Dim store As New StringBuilder("CREATE DATABASE IF NOT EXISTS `" & cfg("store") & "`;")
        For Each k In kinds
            store.Append("CREATE TABLE IF NOT EXISTS `" & cfg("store") & "`.`" & k.Key & "` (id INT AUTO_INCREMENT PRIMARY KEY")
            For Each c In k.Value
                store.Append(", `" & c & "` " & If(keys.ContainsKey(k.Key) AndAlso keys(k.Key).Contains(c), "VARCHAR(190) NOT NULL", "TEXT"))
            Next
            If keys.ContainsKey(k.Key) Then store.Append(", UNIQUE KEY (`" & String.Join("`,`", keys(k.Key)) & "`)")
            store.Append(") DEFAULT CHARSET=utf8mb4;")
        Next
        RunScript(store.ToString, "")

        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & cfg("port") & "/")
        listener.Start()
        Console.WriteLine("ControlPanel stand-in listening on http://127.0.0.1:" & cfg("port") & "/")
        Do
            Serve(listener.GetContext())
        Loop
    End Sub

    Private Sub Serve(ctx As HttpListenerContext)
        Dim req = ctx.Request
        Dim status As Integer = 200
        Dim answer As String = Nothing
        Dim bytes As Byte() = Nothing
        Try
            Dim body As New MemoryStream
            req.InputStream.CopyTo(body)
            Dim urlPath = Uri.UnescapeDataString(req.Url.AbsolutePath)
            While urlPath.Contains("//")
                urlPath = urlPath.Replace("//", "/")
            End While
            Dim site = If(urlPath.StartsWith("/localhost/", StringComparison.OrdinalIgnoreCase), "localhost", "")
            If site = "" AndAlso req.Headers("Authorization") <> "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(cfg("user") & ":" & cfg("pass"))) Then
                status = 401
                ctx.Response.AddHeader("WWW-Authenticate", "Basic realm=""ControlPanel""")
                answer = "Unauthorized"
            ElseIf urlPath.EndsWith(".php", StringComparison.OrdinalIgnoreCase) Then
                answer = Page(Path.GetFileName(urlPath).ToLower, req.QueryString, req.ContentType, body.ToArray, Path.Combine(cfg("data"), site))
            ElseIf File.Exists(Path.Combine(cfg("data"), urlPath.TrimStart("/"c))) Then
                bytes = File.ReadAllBytes(Path.Combine(cfg("data"), urlPath.TrimStart("/"c)))
            End If
            If answer Is Nothing AndAlso bytes Is Nothing Then
                status = 404
                answer = "Not Found"
            End If
        Catch ex As Exception
            status = 500
            answer = ex.Message
        End Try
        If bytes Is Nothing Then bytes = Encoding.UTF8.GetBytes(answer)
        Console.WriteLine(req.HttpMethod & " " & req.RawUrl & " -> " & status & If(status = 500, " " & answer, ""))
        Try
            ctx.Response.StatusCode = status
            ctx.Response.ContentType = "text/plain; charset=utf-8"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Catch ex As Exception
            ' The client went away; the next request is served as usual.
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    Private Function Page(name As String, q As Specialized.NameValueCollection, contentType As String, body As Byte(), site As String) As String
        ' A client's files live under clients/<clientid>; requests without one use ipdatasync.
        Dim home = Path.Combine(site, If(Arg(q, "clientid") = "", "ipdatasync", Path.Combine("clients", Arg(q, "clientid"))))
        Select Case name
            ' The control panel's own store: lists, details, updates and deletes.
            Case "activatelist.php" : Return Records(Rows("activate", q), {"prodNo", "clientName", "sysTNo", "sysLNo", "warranty", "endDate"}, False)
            Case "activatedetail.php" : Return Records(Rows("activate", q, "prodNo"), kinds("activate"), True, True)
            Case "activatecountdetail.php" : Return Records(Rows("activatecount", q, "prodNo"), actFields, True, True)
            Case "systemdetail.php" : Return Records(Rows("system", q, "prodNo"), kinds("system"), True, True)
            Case "userlist.php" : Return Records(Rows("users", q), kinds("users"), False)
            Case "userdetail.php" : Return Records(Rows("users", q, "AUserName"), kinds("users"), False)
            Case "activatecountlist.php" : Return Records(Rows("activatecount", q, "prodNo"), kinds("activatecount").Take(12).ToArray, False)
            Case "activatecountdetailupdatedate.php" : Return Records(Rows("activatecount", q, "updateDate"), kinds("activatecount"), True, True)
            Case "activatereglist.php" : Return Records(Rows("activatereg", q, "prodNo"), kinds("activatereg").Take(9).ToArray, False)
            Case "activateregdetailupdatedate.php" : Return Records(Rows("activatereg", q, "updateDate"), kinds("activatereg"), True, True)
            Case "validatelist.php" : Return Records(Rows("validate", q, "prodNo"), kinds("validate"), False)
            Case "validatedetailupdatedate.php" : Return Records(Rows("validate", q, "updateDate"), kinds("validate"), True, True)
            Case "validateflagdetail.php" : Return Records(Rows("validate", q, "prodNo"), {"prodNo", "sysFlag"}, False)
            Case "fixflagfetchkey.php" : Return Records(Rows("flag", q), kinds("flag"), False)
            Case "fixlogfetch.php" : Return Records(Rows("log", q, "prodNo"), kinds("log"), False)
            Case "activatedetailpsb.php", "activatecountlistpsb.php", "activatereglistpsb.php"
                Dim found = Records(Rows(name.Replace("detailpsb.php", "").Replace("listpsb.php", ""), q, "procId", "sigId", "basId"), psbFields, False)
                Return If(found = "", "No Record", found)
            Case "activateupdate.php" : Return Upsert("activate", q, "Activate Updated")
            Case "systemupdate.php" : Return Upsert("system", q, "System Updated")
            Case "userupdate.php" : Return Upsert("users", q, "User Updated")
            Case "fixflagupdate.php" : Return Upsert("flag", q, "Flag Updated")
            Case "activatedelete.php" : Return If(Exec("DELETE FROM `activate` WHERE prodNo = @p0", cfg("store"), Arg(q, "prodNo")) > 0, "Activate Deleted", "No Record")
            Case "systemdelete.php" : Return If(Exec("DELETE FROM `system` WHERE prodNo = @p0", cfg("store"), Arg(q, "prodNo")) > 0, "System Deleted", "No Record")
            Case "userdelete.php" : Return If(Exec("DELETE FROM `users` WHERE AUserName = @p0", cfg("store"), Arg(q, "AUserName")) > 0, "User Deleted", "No Record")

            ' Pages that would grant or confirm a licence: always refused, whatever they are sent.
            Case "activateproductnonew.php", "activateproductnoexisting.php" : Return "Not Activated"
            Case "validateclearprodno.php" : Return "Validate Not Cleared"
            Case "validateentryprodno.php" : Return "Not Validated"
            Case "validateflagupdate.php", "validateflagentry.php" : Return "Validate Flag Not Updated"
            Case "activatecountinitnew.php", "activatecountinitexisting.php" : Return "Registration Refused"
            Case "updatekeyfetch.php", "updatekeygenerate.php" : Return ""
            Case "fixstatus.php" : Return "Status Refused"

            ' Sync pages.
            Case "fileupload.php"
                Dim latin = Encoding.GetEncoding(28591)
                Dim s = latin.GetString(body)
                Dim boundary = contentType.Substring(contentType.IndexOf("boundary=") + 9)
                Dim n = s.IndexOf("filename=""") + 10
                Dim fileName = Path.GetFileName(Encoding.UTF8.GetString(latin.GetBytes(s.Substring(n, s.IndexOf(""""c, n) - n))))
                ' The callers end the part's header lines with the platform's newline.
                Dim crlf = s.IndexOf(vbCrLf & vbCrLf, n), lf = s.IndexOf(vbLf & vbLf, n)
                Dim start = If(lf >= 0 AndAlso (crlf < 0 OrElse lf < crlf), lf + 2, crlf + 4)
                Dim folder = Path.Combine(home, "uploadServer", Arg(q, "filepath"))
                Directory.CreateDirectory(folder)
                Using f = File.Create(Path.Combine(folder, fileName))
                    f.Write(body, start, s.LastIndexOf(vbCrLf & "--" & boundary) - start)
                End Using
                Return "File Uploaded"
            Case "clearfolder.php"
                If Directory.Exists(Path.Combine(home, "uploadServer", Arg(q, "filepath"))) Then
                    For Each f In Directory.GetFiles(Path.Combine(home, "uploadServer", Arg(q, "filepath")), "*", SearchOption.AllDirectories)
                        File.Delete(f)
                    Next
                End If
                Return "Files Cleared"
            Case "fileimportremotedump.php"
                ' Every synced table of the server changed after syncdate, as inserts into the
                ' client's remote mirror; a file for each table, empty when nothing changed.
                Dim folder = Path.Combine(home, "downloadServer", "importremotedump")
                Directory.CreateDirectory(folder)
                For Each t As DataRow In Query("SELECT flddbname, fldtblname FROM def_0001_sync_tables", Arg(q, "fromdbname")).Rows
                    Using w As New StreamWriter(Path.Combine(folder, t("fldtblname") & ".sql"))
                        If Not noSync.Contains(t("fldtblname").ToString.ToLower) Then
                            WriteInserts(w, Query("SELECT * FROM `" & t("flddbname") & "`.`" & t("fldtblname") & "` WHERE updated_at > @p0", "", Arg(q, "syncdate")), "`" & cfg("mirror") & "`.`" & t("fldtblname") & "`", "INSERT")
                        End If
                    End Using
                Next
                Return "DumpCompleted"
            Case "fileimportpreviousdump.php"
                ' Each uploaded line is "SELECT ...;#table"; its rows go out as inserts into the mirror.
                Dim folder = Path.Combine(home, "downloadServer", "importpreviousdump")
                Directory.CreateDirectory(folder)
                Directory.CreateDirectory(Path.Combine(home, "uploadServer", "selectprevious"))
                For Each f In Directory.GetFiles(Path.Combine(home, "uploadServer", "selectprevious"))
                    Using w As New StreamWriter(Path.Combine(folder, Path.GetFileName(f)))
                        For Each line In File.ReadAllLines(f).Where(Function(l) l.Contains("#"))
                            WriteInserts(w, Query(line.Substring(0, line.LastIndexOf("#"c)), Arg(q, "fromdbname")), "`" & cfg("mirror") & "`.`" & line.Substring(line.LastIndexOf("#"c) + 1).Trim & "`", "INSERT")
                        Next
                    End Using
                Next
                Return "PreviousDumpCompleted"
            Case "filerestorersyncdump.php", "filerestoresyncdata.php"
                Directory.CreateDirectory(Path.Combine(home, "uploadServer", "dumpexportrsync"))
                For Each f In Directory.GetFiles(Path.Combine(home, "uploadServer", "dumpexportrsync"))
                    If File.ReadAllText(f).Trim <> "" Then RunScript(File.ReadAllText(f), Arg(q, "todbname"))
                    File.Delete(f)
                Next
                Return "rsyncRestored"
            Case "downloadfromserver.php"
                ' Every table of the web shop's database as one statement per line.
                Dim folder = Path.Combine(home, "downloadServer")
                Directory.CreateDirectory(folder)
                For Each t As DataRow In Query("SHOW FULL TABLES WHERE Table_type = 'BASE TABLE'", cfg("shop")).Rows
                    Using w As New StreamWriter(Path.Combine(folder, t(0) & ".sql"))
                        WriteInserts(w, Query("SELECT * FROM `" & t(0) & "`", cfg("shop")), "`" & cfg("shop") & "`.`" & t(0) & "`", "REPLACE")
                    End Using
                Next
                Return "Dump Completed"
        End Select
        Return Nothing
    End Function

    Private Function Arg(q As Specialized.NameValueCollection, key As String) As String
        Return If(q(key), "")
    End Function

    ' Rows of a store table whose named columns equal the request's values; an empty value matches all.
    Private Function Rows(kind As String, q As Specialized.NameValueCollection, ParamArray cols As String()) As DataTable
        Dim where As String = ""
        Dim values As New List(Of String)
        For Each c In cols
            If Arg(q, c) <> "" Then
                where &= " AND `" & c & "` = @p" & values.Count
                values.Add(Arg(q, c))
            End If
        Next
        Return Query("SELECT * FROM `" & kind & "` WHERE 1 = 1" & where & " ORDER BY id", cfg("store"), values.ToArray)
    End Function

    ' Each row as a record ended by "#", its fields joined by ","; as key=value pairs when pairs is True.
    Private Function Records(t As DataTable, fields As String(), pairs As Boolean, Optional first As Boolean = False) As String
        Dim sb As New StringBuilder
        For Each r As DataRow In t.Rows
            sb.Append(String.Join(",", fields.Select(Function(f) If(pairs, f & "=", "") & r(f).ToString)) & "#")
            If first Then Exit For
        Next
        Return sb.ToString
    End Function

    ' Adds the record named by the request's key values, or updates the columns the request carries.
    Private Function Upsert(kind As String, q As Specialized.NameValueCollection, done As String) As String
        If keys(kind).Any(Function(k) Arg(q, k) = "") Then Return "Not Updated"
        Dim cols = kinds(kind).Where(Function(c) q(c) IsNot Nothing).ToArray
        Exec("INSERT INTO `" & kind & "` (`" & String.Join("`,`", cols) & "`) VALUES (" & String.Join(",", cols.Select(Function(c, i) "@p" & i)) &
             ") ON DUPLICATE KEY UPDATE " & String.Join(",", cols.Select(Function(c) "`" & c & "` = VALUES(`" & c & "`)")), cfg("store"), cols.Select(Function(c) q(c)).ToArray)
        Return done
    End Function

    ' Rows as one statement a line, leaving out the columns the sync code never copies.
    Private Sub WriteInserts(w As TextWriter, t As DataTable, target As String, verb As String)
        Dim cols = t.Columns.Cast(Of DataColumn).Where(Function(c) Not {"listsno", "mautono", "dautono", "cud_status"}.Contains(c.ColumnName.ToLower)).ToArray
        For Each r As DataRow In t.Rows
            w.WriteLine(verb & " INTO " & target & " (`" & String.Join("`,`", cols.Select(Function(c) c.ColumnName)) & "`) VALUES (" &
                        String.Join(",", cols.Select(Function(c) SqlValue(r(c)))) & ");")
        Next
    End Sub

    Private Function SqlValue(v As Object) As String
        If IsDBNull(v) Then Return "NULL"
        If TypeOf v Is Date Then Return "'" & CDate(v).ToString("yyyy-MM-dd HH:mm:ss") & "'"
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        If TypeOf v Is Byte() Then Return If(CType(v, Byte()).Length = 0, "''", "0x" & BitConverter.ToString(CType(v, Byte())).Replace("-", ""))
        If TypeOf v Is IFormattable Then Return "'" & CType(v, IFormattable).ToString(Nothing, Globalization.CultureInfo.InvariantCulture) & "'"
        Return "'" & MySqlHelper.EscapeString(v.ToString).Replace(vbCr, "\r").Replace(vbLf, "\n") & "'"
    End Function

    Private Function Connect(database As String) As MySqlConnection
        Dim b As New MySqlConnectionStringBuilder(cfg("db"))
        If database <> "" Then b.Database = database
        b.ConvertZeroDateTime = True
        Dim cn As New MySqlConnection(b.ConnectionString)
        cn.Open()
        Return cn
    End Function

    Private Function Query(sql As String, database As String, ParamArray values As String()) As DataTable
        Using cn = Connect(database), cmd As New MySqlCommand(sql, cn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim t As New DataTable
            Using a As New MySqlDataAdapter(cmd)
                a.Fill(t)
            End Using
            Return t
        End Using
    End Function

    Private Function Exec(sql As String, database As String, ParamArray values As String()) As Integer
        Using cn = Connect(database), cmd As New MySqlCommand(sql, cn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Private Sub RunScript(sql As String, database As String)
        Using cn = Connect(database)
            Call New MySqlScript(cn, sql).Execute()
        End Using
    End Sub

End Module
