Imports System.Reflection
Imports MySql.Data.MySqlClient

''' <summary>
''' The main window's background menus: posting, backup, restore, the script file and the
''' confirmed defaults menus, clicked by key with their dialogs answered, and the financial year
''' marked SYNC while the worker runs and OPEN after.
''' </summary>
Public Class WorkerMenuTests

    Private Shared Function Scalar(sql As String, ParamArray values() As String) As String
        Using cnn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex")
            cnn.Open()
            Dim cmd As New MySqlCommand(sql, cnn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return If(cmd.ExecuteScalar, "").ToString
        End Using
    End Function

    Private Shared Function YearState() As String
        ' The current year's description for type 01: "SYNC,50" while a worker runs and "OPEN"
        ' after, as the tests assert.
        Return Scalar("SELECT flddescription FROM srv_talderex_6500.talderex_0011_financialyear WHERE fldtype = '01' AND fldid = 'talderex_curr'")
    End Function

    ' The year that choosing company 01 (menu 0010, Current Year) leaves; until a year is chosen the
    ' worker's SYNC/OPEN marking finds no year row.
    Private Shared Function OpenInCurrentYear() As talderexMdiParent
        Dim window As talderexMdiParent = MainWindow.Open()
        ' Set after Open, so these values stand whatever the window put there while opening.
        renriZaVariables.galreniaDictionary("financialYear") = "Current Year"
        renriZaVariables.galreniaDictionary("databaseYear") = "talderex_curr"
        Return window
    End Function

    ' A table of the test's own in srv_tmp with two rows.
    Private Shared Function OwnTable() As String
        ' The random ten characters keep each test's table apart. Its two rows let the dump show
        ' "(2,'two')" and the restore read back "one,two".
        Dim name As String = "w9_" & Guid.NewGuid.ToString("N").Substring(0, 10)
        Scalar("CREATE TABLE srv_tmp." & name & " (id INT PRIMARY KEY, txt VARCHAR(20)); INSERT INTO srv_tmp." & name & " VALUES (1, 'one'), (2, 'two')")
        Return name
    End Function

    ' Waits for the window's worker, pumping the window's messages so that its completion runs;
    ' meanwhile calls during.
    Private Shared Sub WaitForWorker(window As talderexMdiParent, Optional during As Action = Nothing)
        ' The worker is the window's private _bw field, read by reflection.
        Dim worker = CType(GetType(talderexMdiParent).GetField("_bw", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window), ComponentModel.BackgroundWorker)
        ' A two-minute cap. A worker still busy then is left running, and the test's own
        ' assertions report the outcome.
        Dim deadline As Date = Now.AddMinutes(2)
        ' With the UI thread's synchronization context, BackgroundWorker clears IsBusy in its
        ' completion callback posted to this thread. That callback only runs during DoEvents, so
        ' without pumping the loop would run to the deadline.
        Do While worker.IsBusy AndAlso Now < deadline
            ' during runs on each pass, about every 50 ms, so it can sample state while the worker
            ' works.
            during?.Invoke()
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        ' A last pump lets messages posted by the completion handler take effect before the caller
        ' reads the window.
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub PostingMenusRunTheirPostingAfterTheIndexDialogAndLeaveTheYearOpen()
        Dim status As New List(Of String)
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = OpenInCurrentYear()
                                 ' Each posting leaves its name in tsbStatus; only the part before
                                 ' ':' is compared.
                                 Dim statusBar = Find(Of StatusStrip)(window, "StatusStrip1").Items("tsbStatus")
                                 ' 0030 runs twice, once with the SP setting as found and once
                                 ' with it ENABLE.
                                 For Each key As String In {"0030", "0031", "0035", "6801", "SR01", "9611", "0030"}
                                     ' The last run of 0030 with its SP setting ENABLE
                                     If status.Count = 6 Then Scalar("UPDATE srv_01_def.def_0000_defaults SET fldvalue = 'ENABLE' WHERE fldgroup = '0034' AND flddescription = 'Accounts Bulk Post SP'")
                                     MenuItem(window, key).PerformClick()
                                     WaitForWorker(window)
                                     status.Add(statusBar.Text)
                                 Next
                                 window.Dispose()
                             End Sub, "1", "1", "1", "1", "1", "1", "1")
        ' Puts the setting back so the next run starts from DISABLE. With ENABLE, 0030 reports
        ' spAccountsPost rather than bulkPostingAccounts.
        Scalar("UPDATE srv_01_def.def_0000_defaults SET fldvalue = 'DISABLE' WHERE fldgroup = '0034' AND flddescription = 'Accounts Bulk Post SP'")
        Assert.Empty(messages)
        Assert.Equal({"bulkPostingAccounts", "bulkPostingInventory", "trialPostingAccounts", "bulkPostingBooking", "bulkPostingSerial", "spTempPost", "spAccountsPost"},
                     status.Select(Function(s) s.Split(":"c)(0)))
        Assert.Equal("OPEN", YearState())
    End Sub

    <Fact>
    Public Sub BackUpSecureAndDumpModesWriteTheirFiles()
        Dim table As String = OwnTable()
        ' Temp folders named after the table keep runs apart.
        Dim secure As String = Path.Combine(Path.GetTempPath, "w9secure" & table), dump As String = Path.Combine(Path.GetTempPath, "w9dump" & table)
        Dim clientFiles As Integer
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 ' Counted before the backup, so the SECURE copy can be compared
                                 ' with the client folder file for file.
                                 clientFiles = Directory.GetFiles(New renriZaVariables().talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath", "", "", ""), "*", SearchOption.AllDirectories).Length
                                 MenuItem(window, "0032").PerformClick()
                                 WaitForWorker(window)
                                 MenuItem(window, "0032").PerformClick()
                                 WaitForWorker(window)
                                 ' Confirmed, then the backup dialog cancelled: no backup runs.
                                 MenuItem(window, "0032").PerformClick()
                                 WaitForWorker(window)
                                 window.Dispose()
                             End Sub, "confirm", "SECURE|" & secure, "confirm", "DUMP|" & dump, "confirm")
        Scalar("DROP TABLE srv_tmp." & table)
        ' Each backup makes one subfolder, and Single fails unless there is exactly one. The
        ' table's file is named schema.table with the @#$ extension.
        Dim dumped As String = File.ReadAllText(Path.Combine(Directory.GetDirectories(dump).Single, "srv_tmp." & table & ".@#$"))
        Dim secured As Integer = Directory.GetFiles(Directory.GetDirectories(secure).Single, "*", SearchOption.AllDirectories).Length
        Directory.Delete(secure, True)
        Directory.Delete(dump, True)
        Assert.Empty(messages)
        ' The SECURE backup must hold as many files as the client folder had.
        Assert.Equal(clientFiles, secured)
        Assert.Contains("CREATE TABLE `" & table & "`", dumped)
        Assert.Contains("(2,'two')", dumped)
        Assert.Equal("OPEN", YearState())
    End Sub

    <Fact>
    Public Sub EncryptedBackUpThenRestoreBringsADroppedTableBack()
        Dim table As String = OwnTable()
        Dim backup As String = Path.Combine(Path.GetTempPath, "w9encrypt" & table), restore As String = Path.Combine(Path.GetTempPath, "w9restore" & table)
        Dim states As New HashSet(Of String)
        Dim encrypted As String = Nothing
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = OpenInCurrentYear()
                                 MenuItem(window, "0032").PerformClick()
                                 ' YearState is sampled during the run, and the set keeps each
                                 ' distinct value once.
                                 WaitForWorker(window, Sub() states.Add(YearState()))
                                 ' The restore folder holds the backup's key header (the file that holds its own
                                 ' key name) and the own table's file only.
                                 Dim folder As String = Directory.GetDirectories(backup).Single
                                 Directory.CreateDirectory(restore)
                                 ' A file srv_talderex_6500.K.@#$ is kept when its trimmed text is
                                 ' K, the second dot field of its name without the extension.
                                 Dim header = Directory.GetFiles(folder, "srv_talderex_6500.*").Where(Function(f) File.ReadAllText(f).Trim = Path.GetFileNameWithoutExtension(f).Split("."c)(1))
                                 ' restoreFiles must be 2, so exactly one header file may match.
                                 For Each f As String In header.Concat(Directory.GetFiles(folder, "srv_tmp." & table & ".*"))
                                     File.Copy(f, Path.Combine(restore, Path.GetFileName(f)))
                                 Next
                                 ' Read before the restore to show that the table's file is not
                                 ' plain SQL, with no "INSERT INTO".
                                 encrypted = File.ReadAllText(Path.Combine(restore, "srv_tmp." & table & ".@#$"))
                                 ' Dropped so the rows can only come back through the restore.
                                 Scalar("DROP TABLE srv_tmp." & table)
                                 MenuItem(window, "0033").PerformClick()
                                 WaitForWorker(window)
                                 window.Dispose()
                             End Sub, "confirm", "ENCRYPT|" & backup, "confirm", restore)
        Dim rows As String = Scalar("SELECT GROUP_CONCAT(txt ORDER BY id) FROM srv_tmp." & table)
        Scalar("DROP TABLE srv_tmp." & table)
        Dim restoreFiles As Integer = Directory.GetFiles(restore).Length
        Directory.Delete(backup, True)
        Directory.Delete(restore, True)
        Assert.Empty(messages)
        Assert.Equal(2, restoreFiles)
        Assert.DoesNotContain("INSERT INTO", encrypted)
        Assert.Equal("one,two", rows)
        ' Contains, since the sampled set may hold other values; SYNC,50 must have been seen at
        ' least once.
        Assert.Contains("SYNC,50", states)
        Assert.Equal("OPEN", YearState())
    End Sub

    <Fact>
    Public Sub ScriptFileRunsItsSqlOrBacksUpItsTables()
        Dim table As String = "w9_" & Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim folder As String = Path.Combine(Path.GetTempPath, "w9script" & table)
        Dim scriptLeft As Boolean, backedUp As String() = Nothing
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 ' The script file is scrypt.txt in the ToolsPath folder.
                                 Dim script As String = New renriZaVariables().talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\scrypt.txt"
                                 File.WriteAllText(script, "CREATE TABLE srv_tmp." & table & " (id INT);" & vbLf & "INSERT INTO srv_tmp." & table & " VALUES (7);")
                                 ' No wait follows this click. scriptLeft is read at once and must
                                 ' be False, so the file is gone when PerformClick returns.
                                 MenuItem(window, "0039").PerformClick()
                                 scriptLeft = File.Exists(script)
                                 ' A line BackupTables;schema;table makes 0039 back the table up
                                 ' instead of running SQL; folder is the answer given for where.
                                 File.WriteAllText(script, "BackupTables;srv_tmp;" & table)
                                 MenuItem(window, "0039").PerformClick()
                                 WaitForWorker(window)
                                 File.Delete(script)
                                 window.Dispose()
                             End Sub, "confirm", "confirm", folder)
        ' "7" shows that the first script's two statements ran.
        Dim rows As String = Scalar("SELECT GROUP_CONCAT(id) FROM srv_tmp." & table)
        Scalar("DROP TABLE srv_tmp." & table)
        Assert.Empty(messages)
        Assert.Equal("7", rows)
        Assert.False(scriptLeft)
        Dim dumped As String = File.ReadAllText(Path.Combine(Directory.GetDirectories(folder).Single, "srv_tmp." & table & ".@#$"))
        Directory.Delete(folder, True)
        ' The backup of the table the script made holds its row (7).
        Assert.Contains("(7)", dumped)
    End Sub

    <Fact>
    Public Sub DefaultsMenusWriteTheMissingTerminalCompanyAndSettingRows()
        Dim mark As String = "W9" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' The company details (0012): stored once, under branchNo, as the main window reads them.
        Dim details As String = "SELECT CONCAT(SUM(fldid = ''), '/', COUNT(*)) FROM srv_01_def.def_0000_defaults WHERE fldgroup = '0012'", before As String = Nothing
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 Dim dict = renriZaVariables.galreniaDictionary
                                 ' Saved so each key can be put back right after its menu.
                                 Dim product As String = dict("productId"), companyOf As String = dict("companyId")
                                 ' A terminal of another product, a company and a setting that have no rows yet
                                 dict("productId") = mark
                                 ' With productId set to mark, 9605 must write a terminal row for
                                 ' it, read back as "50,SC,01".
                                 MenuItem(window, "9605").PerformClick()
                                 dict("productId") = product
                                 dict("companyId") = mark
                                 ' The same for a company with companyId set to mark, read back as
                                 ' "SC,Options".
                                 MenuItem(window, "9606").PerformClick()
                                 dict("companyId") = companyOf
                                 Dim row As New talderexRAFiles With {.fldGroup = "0034", .fldType = "Boolean", .fldId = "01", .fldDescription = mark, .fldValue = "ENABLE"}
                                 ' Added so 0038 meets a setting that has no row yet; removed
                                 ' right after so later tests do not see it.
                                 renriZaVariables.mlistCustom.Add(row)
                                 ' Taken just before 0038, so only that menu's change is measured.
                                 before = Scalar(details)
                                 MenuItem(window, "0038").PerformClick()
                                 renriZaVariables.mlistCustom.Remove(row)
                                 window.Dispose()
                             End Sub, "confirm", "confirm", "confirm")
        Dim terminal As String = Scalar("SELECT CONCAT_WS(',', fldgroup, fldtype, flddescription) FROM srv_talderex_6500.talderex_6500_terminal WHERE fldid = @p0", mark)
        Dim company As String = Scalar("SELECT CONCAT_WS(',', fldgroup, fldtype) FROM srv_talderex_6500.talderex_6500_company WHERE fldid = @p0", mark)
        Dim setting As String = Scalar("SELECT fldvalue FROM srv_01_def.def_0000_defaults WHERE fldgroup = '0034' AND flddescription = @p0", mark)
        Dim after As String = Scalar(details)
        ' One call for all cleanup, with mark bound to @p0 in all three deletes. The last delete
        ' also removes 0012 rows with a non-empty fldid.
        Scalar("DELETE FROM srv_talderex_6500.talderex_6500_terminal WHERE fldid = @p0; DELETE FROM srv_talderex_6500.talderex_6500_company WHERE fldid = @p0; " &
               "DELETE FROM srv_01_def.def_0000_defaults WHERE flddescription = @p0 OR (fldgroup = '0012' AND fldid <> '')", mark)
        Assert.Empty(messages)
        Assert.Equal("50,SC,01", terminal)
        Assert.Equal("SC,Options", company)
        Assert.Equal("ENABLE", setting)
        Assert.Equal("8/" & before.Split("/"c)(1), after)
    End Sub

End Class
