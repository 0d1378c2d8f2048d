''' <summary>
''' The main window's jobs, through the window as the program builds it after the login.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' The eight keys are clicked in turn, and each returned form's full type name is recorded
    ''' before the form is closed, so every click happens with no other module form left open. The
    ''' expected array is compared position by position with the key array's order: "9620" must
    ''' yield valmeLix.talderexDBUpdate, and "60" the last name, valmeLix.talderexSetup.
    ''' </summary>
    <Fact>
    Public Sub EachModuleMenuKeyOpensItsFormInATab()
        ' The list is filled inside the RunUi lambda and read after RunUi returns, so the
        ' assertions run outside the UI run.
        Dim opened As New List(Of String)
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 ' Each test that clicks a module menu key calls PassedActivation
                                 ' after opening the window and before the first click.
                                 PassedActivation()
                                 For Each key As String In {"9620", "9621", "9622", "9623", "9624", "9625", "9626", "60"}
                                     Dim moduleForm As Form = ClickMenu(window, key)
                                     opened.Add(moduleForm.GetType.FullName)
                                     ' The form is closed before the next key is clicked, so the
                                     ' next ClickMenu result is the newly opened form and not one
                                     ' left over from the previous key.
                                     moduleForm.Close()
                                 Next
                                 ' The window is disposed inside the lambda because the run owns
                                 ' the controls that the test created.
                                 window.Dispose()
                             End Sub)
        ' RunUi returns the message texts shown during the run; the report test below finds its
        ' "Report file not found" text there. An empty list therefore means no message was raised
        ' while the eight forms opened and closed.
        Assert.Empty(messages)
        Assert.Equal({"valmeLix.talderexDBUpdate", "valmeLix.dbSyncTool", "valmeLix.talderexDBCompare", "vallaDex.galreniaFileManager",
                      "vallaDex.settingsPanel", "vallaDex.galreniaActivate", "vallaDex.galreniaServiceCentre", "valmeLix.talderexSetup"}, opened)
    End Sub

    ' Activation's Close link and the sync tool's Exit link, clicked by the mouse, close their form
    ' (twice, opened again between) and leave the main window open: another menu item opens, and no
    ' exception reaches the message loop (in the program, the application framework ends it then).
    <Theory>
    <InlineData("9625", "lnklblClose")>
    <InlineData("9621", "linklblExit")>
    Public Sub ExitLinkClosesItsFormAndTheMainWindowStays(key As String, link As String)
        ' failures, closed and other are declared outside the lambda so that the values written
        ' during the UI run can be asserted afterwards.
        Dim failures As New List(Of String), closed As New List(Of Boolean), other As Form = Nothing
        ' The handler records the message of each exception that reaches
        ' Application.ThreadException, so an exception thrown by a link click fails the test here
        ' instead of being lost.
        Dim record As Threading.ThreadExceptionEventHandler = Sub(sender, e) failures.Add(e.Exception.Message)
        Dim messages = RunUi(Sub()
                                 ' The handler is attached inside the run and removed at its end,
                                 ' so later tests in the same process do not add to this list.
                                 AddHandler Application.ThreadException, record
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 PassedActivation()
                                 ' Two rounds check that the menu still opens the form after an
                                 ' earlier instance of it was closed and disposed.
                                 For i As Integer = 1 To 2
                                     Dim moduleForm As Form = ClickMenu(window, key)
                                     ' The link is looked up by the name given in InlineData, and
                                     ' a mouse click is used rather than PerformClick.
                                     MouseClick(Find(Of LinkLabel)(moduleForm, link))
                                     ' The test waits until the form reports itself disposed, so a
                                     ' close that completes later in the message loop, rather than
                                     ' inside the click, still counts as True.
                                     WaitFor(Function() moduleForm.IsDisposed)
                                     closed.Add(moduleForm.IsDisposed)
                                 Next
                                 ' A different menu key is clicked after both closes; its form
                                 ' must be a talderexDBCompare, which shows the window still takes
                                 ' menu clicks.
                                 other = ClickMenu(window, "9622")
                                 ' The window's state is recorded third, so the expected {True,
                                 ' True, False} reads as two closed forms followed by a main
                                 ' window that is still open.
                                 closed.Add(window.IsDisposed)
                                 window.Dispose()
                                 RemoveHandler Application.ThreadException, record
                             End Sub)
        Assert.Empty(failures)
        Assert.Empty(messages)
        Assert.Equal({True, True, False}, closed)
        Assert.IsType(Of valmeLix.talderexDBCompare)(other)
    End Sub

    ' A key pressed on a control, as the keyboard raises KeyDown (Mono's grid takes Return there too).
    Private Sub PressKey(target As Control, key As Keys)
        ' GetMethod on Control finds the protected virtual OnKeyDown, and Invoke dispatches it to
        ' the target's own override. A DataGridView or TextBox therefore runs its own key handling
        ' as well as any KeyDown handlers, just as a real key press would.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {New KeyEventArgs(key)})
        ' What the key posted runs, as the message loop runs it after each key.
        Application.DoEvents()
    End Sub

    Private Function Scalar(sql As String, ParamArray values() As String) As String
        Using cnn As New MySql.Data.MySqlClient.MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex")
            cnn.Open()
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, cnn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            ' ExecuteScalar returns Nothing for UPDATE, INSERT and DELETE statements and for a
            ' query with no rows, and the If turns that into ""; a DBNull result also reads as "".
            Return If(cmd.ExecuteScalar, "").ToString
        End Using
    End Function

    ''' <summary>
    ''' An InvalidOperationException from MenuItem counts as "no such menu", so the result is False
    ''' rather than an error; any other exception still propagates.
    ''' </summary>
    Private Function HasMenu(window As talderexMdiParent, key As String) As Boolean
        Try
            Return MenuItem(window, key) IsNot Nothing
        Catch ex As InvalidOperationException
            Return False
        End Try
    End Function

    Private Sub ExitEditor(window As talderexMdiParent)
        ' The Exit button is clicked on the editor's toolstrip in window.optionlist1. The tests
        ' call this before they check stored values, because what they assert on is what Exit has
        ' saved.
        CType(Find(Of ToolStrip)(window.optionlist1, "toolStrip1").Items("tsbExit"), ToolStripButton).PerformClick()
    End Sub

    ''' <summary>
    ''' The first row of settings group 0034 is toggled with Enter on the grid, and both the shown
    ''' value and the database value are checked after Exit. Any value other than "ENABLE" is
    ''' expected to become "ENABLE".
    ''' </summary>
    <Fact>
    Public Sub SettingsEditorTogglesASettingAndSavesItToTheDatabase()
        Dim description As String = Nothing, before As String = Nothing, shown As String = Nothing
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 MenuItem(window, "0034").PerformClick()
                                 Dim grid = Find(Of DataGridView)(window.optionlist1, "dgvCurrent")
                                 ' The row's description is kept as the key for the SELECT and
                                 ' UPDATE statements that run after the UI run has ended.
                                 description = grid.Rows(0).Cells("flddescription").Value
                                 before = grid.Rows(0).Cells("fldvalue").Value
                                 PressKey(grid, Keys.Enter)
                                 shown = grid.Rows(0).Cells("fldvalue").Value
                                 ExitEditor(window)
                                 window.Dispose()
                             End Sub)
        ' The stored value is read before the row is restored, so the assertion sees what Exit
        ' wrote.
        Dim saved As String = Scalar("SELECT fldvalue FROM srv_01_def.def_0000_defaults WHERE fldgroup = '0034' AND flddescription = @p0", description)
        ' The previous value is written back before any assertion runs, so a failed assertion
        ' still leaves the row as it was found.
        Scalar("UPDATE srv_01_def.def_0000_defaults SET fldvalue = @p1 WHERE fldgroup = '0034' AND flddescription = @p0", description, before)
        Assert.Empty(messages)
        ' For example, if before is "DISABLE", the grid must show "ENABLE" after Enter, and the
        ' database must then hold "ENABLE" as well.
        Assert.Equal(If(before = "ENABLE", "DISABLE", "ENABLE"), shown)
        Assert.Equal(shown, saved)
    End Sub

    ''' <summary>
    ''' A text setting, ServerPort in group appServer, is edited through the editor's text box. The
    ''' test then checks the settings file on disk, its record count, and the in-memory settings
    ''' list. The file's original bytes are written back in Finally.
    ''' </summary>
    <Fact>
    Public Sub SettingsEditorSavesAnEditedTextSettingToTheSettingsFile()
        ' before holds the settings file's record count, taken before the edit, so the test can
        ' show that the edit changed a value and did not add a record.
        Dim settingsFile As String = Nothing, shipped As Byte() = Nothing, inMemory As String = Nothing, before As Integer
        Dim saved As List(Of talderexRAFiles) = Nothing, messages As List(Of String)
        Try
            messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 settingsFile = renriZaVariables.talderexFileName("initialize", 1, 2, "", "")
                                 ' The raw bytes are kept so the file can be restored exactly,
                                 ' whatever the record reader and writer would do to it.
                                 shipped = File.ReadAllBytes(settingsFile)
                                 before = talderexRAFiles.talderexStreamRead(settingsFile).Count
                                 MenuItem(window, "9604").PerformClick()
                                 Dim grid = Find(Of DataGridView)(window.optionlist1, "dgvCurrent")
                                 ' The row is found by its fldid; First throws if the grid has no
                                 ' ServerPort row.
                                 Dim row = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("fldid").Value = "ServerPort")
                                 ClickCell(row.Cells("fldDescription"))
                                 ' Enter on a text setting opens its text box; Enter there stores the typed text
                                 PressKey(grid, Keys.Enter)
                                 Dim typed = Find(Of TextBox)(window.optionlist1, "mText")
                                 typed.Text = "8651"
                                 PressKey(typed, Keys.Enter)
                                 ExitEditor(window)
                                 ' The value is read from renriZaVariables.mlistInitialize after
                                 ' Exit, so the assertion shows that the saved value also reached
                                 ' the in-memory list and not only the file.
                                 inMemory = New renriZaVariables().talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "appServer", "ServerPort", "", "", "")
                                 window.Dispose()
                             End Sub)
            ' The file is read after the run but before Finally restores it.
            saved = talderexRAFiles.talderexStreamRead(settingsFile)
        Finally
            ' If shipped is Nothing, the file was never read, so there is nothing to write back
            ' and settingsFile may also be unset.
            If shipped IsNot Nothing Then File.WriteAllBytes(settingsFile, shipped)
        End Try
        Assert.Empty(messages)
        ' Single requires exactly one appServer/ServerPort record, so a duplicate written by the
        ' save would also fail here.
        Assert.Equal("8651", saved.Single(Function(r) r.fldGroup = "appServer" AndAlso r.fldId = "ServerPort").fldValue)
        ' An equal count shows that the value was replaced in place rather than appended as a new
        ' record.
        Assert.Equal(before, saved.Count)
        Assert.Equal("8651", inMemory)
    End Sub

    ' The editor opened again after an edit made with Enter on the last row (0015's Inventory
    ' System, an option picked with Enter on the last option), then closed: 0013 opens whole.
    <Fact>
    Public Sub SettingsEditorOpensAgainAfterAnEditOnTheLastRow()
        ' The stored value is read before the Try block so that Finally can restore it, whether
        ' the run or the assertions fail.
        Dim before As String = Scalar("SELECT fldvalue FROM srv_01_def.def_0000_defaults WHERE fldgroup = '0015' AND flddescription = 'Inventory System'")
        Dim chosen As String = Nothing, shown As String = Nothing
        Try
            Dim messages = RunUi(Sub()
                                     Dim window As talderexMdiParent = MainWindow.Open()
                                     MenuItem(window, "0015").PerformClick()
                                     Dim grid = Find(Of DataGridView)(window.optionlist1, "dgvCurrent")
                                     Dim options = Find(Of DataGridView)(window.optionlist1, "dgvOptions")
                                     ' The last row's value cell is made current before Enter,
                                     ' which is the case the test covers.
                                     grid.CurrentCell = grid.Rows(grid.Rows.Count - 1).Cells("fldValue")
                                     PressKey(grid, Keys.Enter)
                                     options.CurrentCell = options.Rows(options.Rows.Count - 1).Cells("fldValue")
                                     ' The chosen option's text is taken before Enter, and it is
                                     ' later compared with the stored value.
                                     chosen = options.CurrentCell.Value
                                     PressKey(options, Keys.Enter)
                                     ExitEditor(window)
                                     ' Group 0013 opens in the same editor, and the grid found for
                                     ' 0015 is read again afterwards, so its rows must now be
                                     ' those of 0013.
                                     MenuItem(window, "0013").PerformClick()
                                     shown = String.Join(",", grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("fldDescription").Value))
                                     ExitEditor(window)
                                     window.Dispose()
                                 End Sub)
            Assert.Empty(messages)
            ' The three descriptions are compared in their grid order; a missing or extra row
            ' fails the test.
            Assert.Equal("Default Period,Financial Year,Closing Date", shown)
            Assert.Equal(chosen, Scalar("SELECT fldvalue FROM srv_01_def.def_0000_defaults WHERE fldgroup = '0015' AND flddescription = 'Inventory System'"))
        Finally
            ' The value is restored through a parameter, so it is written back exactly as it was
            ' read.
            Scalar("UPDATE srv_01_def.def_0000_defaults SET fldvalue = @p0 WHERE fldgroup = '0015' AND flddescription = 'Inventory System'", before)
        End Try
    End Sub

    ' Company 01 chosen twice (0010: the terminal's row shown, then Exit, which saves it): the
    ' edition that the terminal row holds comes back, and the menus of that edition stay.
    <Fact>
    Public Sub ChoosingTheCompanyTwiceKeepsTheMenus()
        ' Each round records four fields joined by commas: the terminal row's value, companyId,
        ' versionName, and whether menu key 9620 exists.
        Dim kept As New List(Of String)
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 For i As Integer = 1 To 2
                                     MenuItem(window, "0010").PerformClick()
                                     ' The row is found before Exit and read after it, so the
                                     ' recorded value is what the row holds once Exit has saved.
                                     Dim row = Find(Of DataGridView)(window.optionlist1, "dgvCurrent").Rows(0)
                                     ExitEditor(window)
                                     kept.Add(row.Cells("fldValue").Value & "," & renriZaVariables.galreniaDictionary("companyId") & "," &
                                              renriZaVariables.galreniaDictionary("versionName") & "," & HasMenu(window, "9620"))
                                 Next
                                 window.Dispose()
                             End Sub)
        Assert.Empty(messages)
        ' Both rounds must match, so choosing the company a second time changes neither the
        ' edition nor the menus.
        Assert.Equal({"Stand-in Company,01,SC,True", "Stand-in Company,01,SC,True"}, kept)
    End Sub

    ' Reset on 0015 reloads the group's rows from the settings file (customT1.xml: Inventory
    ' System is Periodic), and they are stored.
    <Fact>
    Public Sub SettingsEditorResetStoresTheFileRows()
        Dim before As String = Scalar("SELECT fldvalue FROM srv_01_def.def_0000_defaults WHERE fldgroup = '0015' AND flddescription = 'Inventory System'")
        ' The value is set to Perpetual before the run, so that a Reset that brings back the
        ' file's Periodic value is visible in the database.
        Scalar("UPDATE srv_01_def.def_0000_defaults SET fldvalue = 'Perpetual' WHERE fldgroup = '0015' AND flddescription = 'Inventory System'")
        Try
            Dim messages = RunUi(Sub()
                                     Dim window As talderexMdiParent = MainWindow.Open()
                                     MenuItem(window, "0015").PerformClick()
                                     ' Reset is clicked on the editor's toolstrip, and Exit
                                     ' follows so that the reloaded rows are stored.
                                     CType(Find(Of ToolStrip)(window.optionlist1, "toolStrip1").Items("tsbReset"), ToolStripButton).PerformClick()
                                     ExitEditor(window)
                                     window.Dispose()
                                 End Sub)
            Assert.Empty(messages)
            ' Periodic is expected because the reset rows come from the settings file, not from
            ' the database value set above.
            Assert.Equal("Periodic", Scalar("SELECT fldvalue FROM srv_01_def.def_0000_defaults WHERE fldgroup = '0015' AND flddescription = 'Inventory System'"))
        Finally
            Scalar("UPDATE srv_01_def.def_0000_defaults SET fldvalue = @p0 WHERE fldgroup = '0015' AND flddescription = 'Inventory System'", before)
        End Try
    End Sub

    ' 6800 Textile Settings opens with its rows, the group rows (type 06) looked up by the
    ' group table's field list, and closes.
    <Fact>
    Public Sub TextileSettingsOpenWithTheirGroupRows()
        Dim shown As String = Nothing
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 MenuItem(window, "6800").PerformClick()
                                 Dim grid = Find(Of DataGridView)(window.optionlist1, "dgvCurrent")
                                 ' The first row's value cell is made current before the rows are
                                 ' read, in the same way as the editor is used before an edit.
                                 grid.CurrentCell = grid.Rows(0).Cells("fldValue")
                                 ' Each row becomes "type:description", for example "06:Cutting
                                 ' Master", and the rows are joined with commas.
                                 shown = String.Join(",", grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("fldType").Value & ":" & r.Cells("fldDescription").Value))
                                 ExitEditor(window)
                                 window.Dispose()
                             End Sub)
        Assert.Empty(messages)
        ' StartsWith checks only the first two rows, so more rows after Tailor do not fail the
        ' test.
        Assert.StartsWith("06:Cutting Master,06:Tailor,", shown)
    End Sub

    ' 6800 by mouse and keyboard, for two groups of the test's own: Cutting Master clicked, Return,
    ' a part of the first group's name typed, Return, the group chosen in the code list and Return;
    ' Tailor clicked, Return, the second group's code typed and Return. Saved on Exit, each value
    ' is in the row it was entered on, and so the editor shows them when opened again. Escape in the
    ' code box then leaves Cutting Master's value as it was.
    <Fact>
    Public Sub SettingsEditorKeepsReturnEditsInTheirRows()
        ' Each code is "0650-T" followed by six uppercase hex characters, for example
        ' "0650-TA1B2C3", so each run uses group codes no earlier run left behind.
        Dim codes As String() = {"0650-T" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper, "0650-T" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper}
        ' The expected text "code0,code1" requires the type-06 rows to be exactly Cutting Master
        ' and then Tailor, in description order.
        Dim values = Function() Scalar("SELECT GROUP_CONCAT(fldvalue ORDER BY flddescription) FROM srv_01_def.def_0000_defaults WHERE fldgroup = '6800' AND fldtype = '06'")
        ' The group's rows as shipped, put back after (a Return edit may have landed in any of them).
        Dim before As String = Scalar("SELECT GROUP_CONCAT(CONCAT(mautono, '=', fldvalue) SEPARATOR ';') FROM srv_01_def.def_0000_defaults WHERE fldgroup = '6800'")
        Dim reopened As String = Nothing
        ' The two codes bind to @p0 and @p1. MySQL's SUBSTRING counts from 1, so position 7 takes
        ' the same six characters as .NET's Substring(6). For "0650-TA1B2C3", the first group is
        ' named "Cutting A1B2C3".
        Scalar("INSERT INTO srv_01_mst.mst_06_group (fldaccgroupid, fldaccgroupname) VALUES (@p0, CONCAT('Cutting ', SUBSTRING(@p0, 7))), (@p1, 'Tailoring')", codes)
        Try
            Dim messages = RunUi(Sub()
                                     Dim window As talderexMdiParent = MainWindow.Open()
                                     MenuItem(window, "6800").PerformClick()
                                     Dim grid = Find(Of DataGridView)(window.optionlist1, "dgvCurrent")
                                     Dim mcode = Find(Of TextBox)(window.optionlist1, "mcode")
                                     Dim lookup As lstMasterCodeList = window.lstMasterCodeList1
                                     ' The lookup's private _bw BackgroundWorker is read by
                                     ' reflection so the test can wait until the background search
                                     ' has finished.
                                     Dim worker = CType(GetType(lstMasterCodeList).GetField("_bw", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(lookup), ComponentModel.BackgroundWorker)
                                     ' The row function searches by description each time it is
                                     ' called, so after the editor reopens it finds the rows the
                                     ' grid holds at that moment.
                                     Dim row = Function(name As String) grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("fldDescription").Value = name)
                                     ClickCell(row("Cutting Master").Cells("fldDescription"))
                                     PressKey(grid, Keys.Enter)
                                     ' Part of the first group's name is typed, "Cutting " plus
                                     ' the code's last six characters, so the lookup must search
                                     ' by name rather than by exact code.
                                     mcode.Text = "Cutting " & codes(0).Substring(6)
                                     PressKey(mcode, Keys.Enter)
                                     Dim list = Find(Of DataGridView)(lookup, "codeListGrid")
                                     ' The test waits for the worker to finish and for the list to
                                     ' have rows before a row is chosen.
                                     WaitFor(Function() Not worker.IsBusy AndAlso list.Rows.Count > 0)
                                     ' The first listed row is made current at cell 2 before Enter
                                     ' chooses it.
                                     list.CurrentCell = list.Rows(0).Cells(2)
                                     PressKey(list, Keys.Enter)
                                     ' The first Enter chooses the row in the list; this second
                                     ' Enter, in the code box, stores the chosen code in the row.
                                     PressKey(mcode, Keys.Enter)
                                     ClickCell(row("Tailor").Cells("fldDescription"))
                                     PressKey(grid, Keys.Enter)
                                     ' For Tailor, the full code is typed, so Enter in the code
                                     ' box stores it without going through the list.
                                     mcode.Text = codes(1)
                                     PressKey(mcode, Keys.Enter)
                                     ' Return on a row that holds a value, then Escape in the code box, keeps the value.
                                     ClickCell(row("Cutting Master").Cells("fldDescription"))
                                     PressKey(grid, Keys.Enter)
                                     ' The Escape press is the case where Cutting Master's saved
                                     ' value must survive a Return that was not completed.
                                     PressKey(mcode, Keys.Escape)
                                     ExitEditor(window)
                                     MenuItem(window, "6800").PerformClick()
                                     ' The values are read after reopening, so they come from what
                                     ' Exit saved and not from the first editing session.
                                     reopened = row("Cutting Master").Cells("fldValue").Value & "," & row("Tailor").Cells("fldValue").Value
                                     ExitEditor(window)
                                     window.Dispose()
                                 End Sub)
            Assert.Empty(messages)
            ' The database must hold the codes in the rows where they were entered.
            Assert.Equal(String.Join(",", codes), values())
            Assert.Equal(String.Join(",", codes), reopened)
        Finally
            For Each kept As String In before.Split(";"c)
                ' Each pair is split at its first '=', so a value that itself contains '=' stays
                ' whole; for example, "12=0650-T1" updates mautono 12 to "0650-T1".
                Scalar("UPDATE srv_01_def.def_0000_defaults SET fldvalue = @p1 WHERE mautono = @p0", kept.Split("="c)(0), kept.Substring(kept.IndexOf("=") + 1))
            Next
            ' The two inserted groups are deleted by their codes, which bind to @p0 and @p1.
            Scalar("DELETE FROM srv_01_mst.mst_06_group WHERE fldaccgroupid IN (@p0, @p1)", codes)
        End Try
    End Sub

    ' Four module forms open in tabs; the tab menu's Close All leaves only Home.
    <Fact>
    Public Sub CloseAllLeavesOnlyHome()
        Dim left As String() = Nothing
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 ' The forms ClickMenu returns are not kept here; only the tabs
                                 ' they leave behind matter.
                                 For Each key As String In {"9620", "9621", "9622", "60"}
                                     ClickMenu(window, key)
                                 Next
                                 Dim tabs = Find(Of TabControl)(window, "TabForms")
                                 ' Close All is clicked on the tab control's context menu.
                                 tabs.ContextMenuStrip.Items("CloseAllToolStripMenuItem").PerformClick()
                                 ' The names of the tab pages that remain are collected, and only
                                 ' tabHome must be left.
                                 left = tabs.TabPages.Cast(Of TabPage).Select(Function(t) t.Name).ToArray
                                 window.Dispose()
                             End Sub)
        Assert.Empty(messages)
        Assert.Equal({"tabHome"}, left)
    End Sub

    ' The last module form closed by each of the window's ways: its Exit link, the tab's close
    ' button, Close All and Close This. The home panel then shows with no further click (Mono raises
    ' no MdiChildActivate for it) and its link opens a form; while another form stays open, that
    ' form's tab is shown and the home panel stays hidden.
    <Fact>
    Public Sub HomePanelShowsOnceTheLastModuleFormCloses()
        ' Each close records "home panel visible, type name of the selected tab's Tag". VB's
        ' TypeName gives "Nothing" when there is no Tag, which yields "True,Nothing".
        Dim shown As New List(Of String), opened As Form = Nothing
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 PassedActivation()
                                 Dim home = Find(Of Panel)(window, "pnlHome")
                                 Dim tabs = Find(Of TabControl)(window, "TabForms")
                                 ' closeBy runs the given close action, waits until the form is
                                 ' disposed, and only then records the panel's state, so the
                                 ' record reflects the finished close.
                                 Dim closeBy = Sub(moduleForm As Form, close As Action)
                                                   close()
                                                   WaitFor(Function() moduleForm.IsDisposed)
                                                   shown.Add(home.Visible & "," & TypeName(tabs.SelectedTab.Tag))
                                               End Sub
                                 Dim exitLink = Sub(moduleForm As Form) closeBy(moduleForm, Sub() MouseClick(Find(Of LinkLabel)(moduleForm, "lnklblExit_Font_7")))
                                 ' The update form is left open during the first close, so the
                                 ' first record is "False,talderexDBUpdate": the home panel stays
                                 ' hidden and the update form's tab is selected.
                                 Dim update As Form = ClickMenu(window, "9620")
                                 exitLink(ClickMenu(window, "9622"))
                                 ' The window's btnClose closes the update form, which is then the
                                 ' last one open, so the home panel must show.
                                 closeBy(update, Sub() MouseClick(Find(Of Button)(window, "btnClose")))
                                 exitLink(ClickMenu(window, "9622"))
                                 closeBy(ClickMenu(window, "9622"), Sub() tabs.ContextMenuStrip.Items("CloseAllToolStripMenuItem").PerformClick())
                                 ' Close This acts on a tab chosen through the pointer, so a mouse
                                 ' move is raised over the middle of tab 1 first. For a tab at
                                 ' X=100 with Width=80, the pointer goes to x=140.
                                 closeBy(ClickMenu(window, "9622"), Sub()
                                                                        Dim tab As Rectangle = tabs.GetTabRect(1)
                                                                        Raise(tabs, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, tab.X + tab.Width \ 2, tab.Y + tab.Height \ 2, 0))
                                                                        tabs.ContextMenuStrip.Items("CloseThisToolStripMenuItem").PerformClick()
                                                                    End Sub)
                                 ' The home panel link is chosen by the menu key ",9622," inside
                                 ' its record's fldValue, and only a visible link is taken.
                                 MouseClick(AllLinks(home).First(Function(l) l.Visible AndAlso TypeOf l.Tag Is talderexRAFiles AndAlso CType(l.Tag, talderexRAFiles).fldValue.Contains(",9622,")))
                                 ' The test waits until the selected tab carries a form, which
                                 ' shows that the link's click has opened one.
                                 WaitFor(Function() tabs.SelectedTab.Tag IsNot Nothing)
                                 opened = CType(tabs.SelectedTab.Tag, Form)
                                 window.Dispose()
                             End Sub)
        Assert.Empty(messages)
        Assert.Equal({"False,talderexDBUpdate", "True,Nothing", "True,Nothing", "True,Nothing", "True,Nothing"}, shown)
        Assert.IsType(Of valmeLix.talderexDBCompare)(opened)
    End Sub

    ' The user's menu file with a group for the client (shown in every edition) and a group for
    ' another edition (left out under SC): the menus, the menu search and the side panel's slide.
    <Fact>
    Public Sub WindowBuildsTheUsersMenusForItsEditionSearchesThemAndSlidesItsPanel()
        ' Three records per group are added to the user's menu file, and the original bytes are
        ' written back in Finally.
        Dim menuFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "useradministratorT1.xml")
        Dim shipped As Byte() = File.ReadAllBytes(menuFile)
        Dim menus As List(Of talderexRAFiles) = talderexRAFiles.talderexStreamRead(menuFile)
        ' Each entry is {group, edition, key}: "standin" under edition SC with key W801, and
        ' "W8Other" under AV with key W802.
        For Each g In {({"standin", "SC", "W801"}), ({"W8Other", "AV", "W802"})}
            menus.Add(New talderexRAFiles With {.fldGroup = g(0), .fldType = "D", .fldId = g(0), .fldDescription = g(1), .fldValue = "menuBar,Enable"})
            menus.Add(New talderexRAFiles With {.fldGroup = g(0), .fldType = "M", .fldId = "W8 Items", .fldDescription = g(0), .fldValue = "menuItem,Enable"})
            ' The item's key is the third comma field of fldValue, as in
            ' "menuItem,Enable,W801,Tools".
            menus.Add(New talderexRAFiles With {.fldGroup = g(0), .fldType = "W8 Items", .fldId = "W8 Item " & g(2), .fldDescription = "", .fldValue = "menuItem,Enable," & g(2) & ",Tools"})
        Next
        Dim clientMenu, otherMenu As Boolean, found As New List(Of String), widths As New List(Of Integer)
        Dim messages As List(Of String)
        Try
            ' The file is written before the window opens, so the window builds its menus from
            ' these records.
            talderexRAFiles.talderexStreamWrite(menuFile, menus)
            messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 clientMenu = HasMenu(window, "W801")
                                 otherMenu = HasMenu(window, "W802")
                                 Dim search = Find(Of TextBox)(window, "txtSearch")
                                 ' Both added items contain the words "item" and "w8", so the
                                 ' single expected result shows that the other edition's item is
                                 ' left out of the search too, not only out of the menus.
                                 search.Text = "item w8"
                                 PressKey(search, Keys.Enter)
                                 found.AddRange(Find(Of Panel)(window, "pnlSearch").Controls.OfType(Of LinkLabel).Select(Function(l) l.Text))
                                 Dim slide = Find(Of Button)(window, "btnSlide")
                                 ' The two slide clicks must give widths of 25 and then 150.
                                 slide.PerformClick()
                                 widths.Add(Find(Of Panel)(window, "pnlSideBase").Width)
                                 slide.PerformClick()
                                 widths.Add(Find(Of Panel)(window, "pnlSideBase").Width)
                                 window.Dispose()
                             End Sub)
        Finally
            File.WriteAllBytes(menuFile, shipped)
        End Try
        Assert.Empty(messages)
        Assert.True(clientMenu)
        Assert.False(otherMenu)
        Assert.Equal({"W8 Item W801"}, found)
        Assert.Equal({25, 150}, widths)
    End Sub

    <Fact>
    Public Sub ClosingWritesTheFavouritesAndRecentsBackIntoTheMenuFile()
        ' The menu file path comes from talderexFileName once the window is open. Finally restores
        ' the file only if its bytes were read.
        Dim menuFile As String = Nothing, shipped As Byte() = Nothing
        Dim favourite As talderexRAFiles = Nothing, written As List(Of talderexRAFiles)
        Try
            Dim messages = RunUi(Sub()
                                     Dim window As talderexMdiParent = MainWindow.Open()
                                     menuFile = renriZaVariables.talderexFileName("UserAdministrator", 1, 2, "", "")
                                     shipped = File.ReadAllBytes(menuFile)
                                     ' A side-panel link made a favourite by its context menu (right click, then the entry)
                                     Dim link As LinkLabel = AllLinks(window).First(Function(l) TypeOf l.Tag Is talderexRAFiles AndAlso Not CType(l.Tag, talderexRAFiles).fldValue.Contains(",0034,"))
                                     favourite = CType(link.Tag, talderexRAFiles)
                                     ' A right mouse-down is raised on the link, and then OnClick
                                     ' is raised on its context menu strip, as the right click and
                                     ' the entry choice would do.
                                     Raise(link, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0))
                                     Raise(link.ContextMenuStrip, "OnClick", EventArgs.Empty)
                                     ' A recent: the settings editor opened by its menu and left
                                     MenuItem(window, "0034").PerformClick()
                                     ExitEditor(window)
                                     ' Close is used rather than Dispose so the window's closing
                                     ' path runs; that path asks the question, which RunUi answers
                                     ' with the "Yes" passed as its second argument.
                                     window.Close()
                                 End Sub, "Yes")
            written = talderexRAFiles.talderexStreamRead(menuFile)
            ' Each message is split at ':' and its second part trimmed, so the text after the
            ' first colon must be that one question.
            Assert.Equal({"Update User Defaults, on Exit?"}, messages.Select(Function(m) m.Split(":"c)(1).Trim))
        Finally
            If shipped IsNot Nothing Then File.WriteAllBytes(menuFile, shipped)
        End Try
        ' Appending ",," makes sure field 2 exists: "menuItem,Enable" gives "", and
        ' "menuItem,Enable,0034,Tools" gives "0034".
        Dim key = Function(r As talderexRAFiles) (r.fldValue & ",,").Split(","c)(2)
        ' The favourite record is found again by group, id and type, and its description must end
        ' with ":FAV".
        Assert.EndsWith(":FAV", written.Single(Function(r) r.fldGroup = favourite.fldGroup AndAlso r.fldId = favourite.fldId AndAlso r.fldType = favourite.fldType).fldDescription)
        ' The first record keyed 0034 must have a description that starts with fourteen digits.
        Assert.Matches("^\d{14}", written.First(Function(r) key(r) = "0034").fldDescription)
    End Sub

    Private Function AllLinks(host As Control) As IEnumerable(Of LinkLabel)
        ' A LinkLabel is returned without searching inside it, and every other control is searched
        ' recursively; the result is lazy and walks the controls when it is enumerated.
        Return host.Controls.Cast(Of Control).SelectMany(Function(c) If(TypeOf c Is LinkLabel, {CType(c, LinkLabel)}, AllLinks(c)))
    End Function

    ' An event raised on a control as the mouse raises it.
    Private Sub Raise(target As Control, name As String, args As EventArgs)
        ' The OnXxx overload is chosen by the runtime type of args, such as
        ' OnMouseDown(MouseEventArgs), and Invoke dispatches it to the target's override.
        GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {args.GetType}, Nothing).Invoke(target, {args})
    End Sub

    ' The code lookup as a module form reaches it (talderexDatabaseTools.masterDetails with its list,
    ' here talderexSetup's employee ID Enter, menu 60), for an employee of the test's own in the
    ' tables the lookup reads. The work gets the setup form, its employee ID, the lookup, its grid
    ' and openList, which types a part of the code, presses Enter and waits for the background
    ' search. The employee is removed after.
    Private Function WithEmployeeLookup(id As String, name As String, phone As String, work As Action(Of Form, TextBox, lstMasterCodeList, DataGridView, Action)) As List(Of String)
        ' Next(800000) returns 0 to 799999, so autono runs from 100000 to 899999 and serves as
        ' mautono in one table and dautono in the other.
        Dim autono As String = (100000 + New Random().Next(800000)).ToString
        ' The values bind as @p0 = id, @p1 = name, @p2 = autono and @p3 = phone, following the
        ' argument order.
        Scalar("INSERT INTO srv_01_mst.mst_03_employees (mautono, fldemployeeid, fldemployeename, fldemployeetel, mstatus) VALUES (@p2, @p0, @p1, @p3, 'Active'); " &
               "INSERT INTO srv_01_mst.mst_03_employees_feature (dautono, fldftremployeeid, fldftruser) VALUES (@p2, @p0, 'ENABLE')", id, name, autono, phone)
        Try
            ' The Return sits inside Try, so the employee is deleted after RunUi returns, whether
            ' or not the work succeeded.
            Return RunUi(Sub()
                             Dim window As talderexMdiParent = MainWindow.Open()
                             PassedActivation()
                             Dim setup As Form = ClickMenu(window, "60")
                             Dim employeeID = Find(Of TextBox)(setup, "employeeID")
                             Dim lookup As lstMasterCodeList = window.lstMasterCodeList1
                             Dim worker = CType(GetType(lstMasterCodeList).GetField("_bw", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(lookup), ComponentModel.BackgroundWorker)
                             Dim openList = Sub()
                                                ' The first two characters of id are dropped, so
                                                ' only part of the code is typed and the lookup has
                                                ' to search for it.
                                                employeeID.Text = id.Substring(2)
                                                PressKey(employeeID, Keys.Enter)
                                                WaitFor(Function() Not worker.IsBusy)
                                                ' The worker's completion is posted back to the UI
                                                ' thread, so DoEvents runs it before the work reads
                                                ' the list.
                                                Application.DoEvents()
                                            End Sub
                             work(setup, employeeID, lookup, Find(Of DataGridView)(lookup, "codeListGrid"), openList)
                             setup.Close()
                             window.Dispose()
                         End Sub)
        Finally
            ' Both rows are deleted by the employee ID, in one command.
            Scalar("DELETE FROM srv_01_mst.mst_03_employees WHERE fldemployeeid = @p0; DELETE FROM srv_01_mst.mst_03_employees_feature WHERE fldftremployeeid = @p0", id)
        End Try
    End Function

    ' The codes matching the typed text are searched in the background and bound to the list's
    ' columns, Enter on a row puts the chosen code into the employee ID, whose own Enter then finds
    ' the employee's name, and Esc closes the list.
    <Fact>
    Public Sub CodeLookupSearchesInTheBackgroundAndReturnsTheChosenCode()
        ' The id is "W8" followed by eight uppercase hex characters, so it is the only employee
        ' whose code contains the typed part, which is what the single-element listed assertion
        ' relies on.
        Dim id As String = "W8" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
        Dim listed As New List(Of String), search, chosen, name As String, headers As String() = Nothing, shown, closed, closedOnChoice As Boolean
        Dim messages As List(Of String) = WithEmployeeLookup(id, "Lookup " & id, "",
            Sub(setup, employeeID, lookup, grid, openList)
                openList()
                shown = lookup.Visible
                search = Find(Of TextBox)(lookup, "searchText").Text
                For Each row As DataRow In CType(grid.DataSource, DataTable).Rows
                    ' The codes come from the DataTable behind the grid; & "" turns a DBNull into
                    ' "".
                    listed.Add(row("fldid") & "")
                Next
                ' Only visible columns count, so hidden bound columns do not appear in the
                ' expected {"Code", "Name"}.
                headers = grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.HeaderText).ToArray
                ' F2 (the table toggle, off for a master's list) leaves the list as it is
                PressKey(Find(Of TextBox)(lookup, "searchText"), Keys.F2)
                ' The row clicked and chosen with Enter
                grid.CurrentCell = grid.Rows(0).Cells(2)
                PressKey(grid, Keys.Enter)
                chosen = employeeID.Text
                ' The list must already be hidden once Enter has chosen a row.
                closedOnChoice = Not lookup.Visible
                ' Enter in the employee ID then fills employeeName from the code that was chosen.
                PressKey(employeeID, Keys.Enter)
                name = Find(Of TextBox)(setup, "employeeName").Text
                ' Opened again and left with Esc
                openList()
                Dim reopened As Boolean = lookup.Visible
                PressKey(grid, Keys.Escape)
                ' closed is True only if the list was visible again before Escape and hidden after
                ' it.
                closed = reopened AndAlso Not lookup.Visible
            End Sub)
        Assert.Empty(messages)
        Assert.True(shown)
        Assert.Equal(id.Substring(2), search)
        Assert.Equal({id}, listed)
        Assert.Equal(id, chosen)
        Assert.Equal({"Code", "Name"}, headers)
        Assert.True(closedOnChoice)
        Assert.Equal("Lookup " & id, name)
        Assert.True(closed)
    End Sub

    ' F7 in the code lookup rebuilds the list located by telephone: the phone is the first column,
    ' and a double-click returns the code, not the phone. F7 cycles on through Mobile and Alias
    ' back to None, the plain ledger list (the CodeListSearchKey setting "None").
    <Fact>
    Public Sub CodeLookupF7LocatesByTelephoneAndReturnsTheCode()
        Dim id As String = "W8" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
        ' The phone is "04" followed by six digits, for example "04123456", so the row located by
        ' telephone can be recognised.
        Dim phone As String = "04" & (100000 + New Random().Next(800000)).ToString
        Dim located As String = Nothing, chosen As String = Nothing, headers As String() = Nothing, ledgerHeaders As String() = Nothing, ledgerListed As New List(Of String)
        Dim keyLocated As String = Nothing
        Dim messages As List(Of String) = WithEmployeeLookup(id, "Locate " & id, phone,
            Sub(setup, employeeID, lookup, grid, openList)
                Dim searchText = Find(Of TextBox)(lookup, "searchText")
                ' Insert reloads for the text typed (caret at its end)
                Dim reload = Sub()
                                 searchText.Text = id.Substring(2)
                                 ' The caret is moved to the end of the text before Insert reloads
                                 ' the list.
                                 searchText.Select(searchText.TextLength, 0)
                                 PressKey(searchText, Keys.Insert)
                             End Sub
                openList()
                ' F7 is pressed before the reload, so the rebuilt list is located by telephone.
                PressKey(searchText, Keys.F7)
                reload()
                headers = grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.HeaderText).ToArray
                ' Cell 0 is the Locate column, the first visible one, and it must hold the phone.
                located = grid.Rows(0).Cells(0).Value & ""
                grid.CurrentCell = grid.Rows(0).Cells(2)
                ' The protected OnCellMouseDoubleClick is invoked for column 2 of row 0, so the
                ' grid's double-click handling runs without a real mouse.
                GetType(DataGridView).GetMethod("OnCellMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New DataGridViewCellMouseEventArgs(2, 0, 1, 1, New MouseEventArgs(MouseButtons.Left, 2, 1, 1, 0))})
                chosen = employeeID.Text
                ' Reopened, F7 four times: Telephone, Mobile, Alias, None
                openList()
                ' Four F7 presses after reopening are expected to end at None, the plain ledger
                ' list without a Locate column.
                For i As Integer = 1 To 4
                    PressKey(searchText, Keys.F7)
                Next
                reload()
                ledgerHeaders = grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.HeaderText).ToArray
                For Each row As DataRow In CType(grid.DataSource, DataTable).Rows
                    ledgerListed.Add(row("fldid") & "")
                Next
                ' With the search key set to Telephone (the settings' Code List Search Key of the
                ' employees), the ledger list loads located by telephone, and so does the next load,
                ' whose Enter returns the code.
                Dim searchKey = renriZaVariables.mlistCustom.First(Function(r) r.fldGroup = "03" AndAlso r.fldId = "CodeListSearchKey")
                ' The in-memory setting is changed, and Finally sets it back to "None" even if a
                ' reload throws.
                searchKey.fldValue = "Telephone"
                Try
                    reload()
                    reload()
                Finally
                    searchKey.fldValue = "None"
                End Try
                ' The first bound row gives fldlocate and fldid, and Enter then appends the
                ' returned code, for example "04123456|W8A1B2C3D4|W8A1B2C3D4".
                Dim keyed As DataRow = CType(grid.DataSource, DataTable).Rows(0)
                keyLocated = keyed("fldlocate") & "|" & keyed("fldid")
                grid.CurrentCell = grid.Rows(0).Cells(1)
                PressKey(grid, Keys.Enter)
                keyLocated &= "|" & employeeID.Text
            End Sub)
        Assert.Empty(messages)
        Assert.Equal({"Locate", "Code", "Name", "Balance"}, headers)
        Assert.Equal(phone, located)
        Assert.Equal(id, chosen)
        Assert.Equal({"Code", "Name", "Balance"}, ledgerHeaders)
        Assert.Equal({id}, ledgerListed)
        Assert.Equal(phone & "|" & id & "|" & id, keyLocated)
    End Sub

    <Fact>
    Public Sub ReportIsViewedInTheFormOrPrinted()
        ' A file is written at this path so the first two calls find it; the third call appends
        ' ".none" to reach a path that does not exist.
        Dim report As String = Path.Combine(Path.GetTempPath, "mainwindow_report.rpt")
        File.WriteAllText(report, "report")
        Dim data As New DataSet
        Dim viewed, printed, missing As Boolean, viewer As Control = Nothing, closeButton As Boolean
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 Dim moduleForm As Form = ClickMenu(window, "9620")
                                 ' talderexReportDisplay returns a Boolean, and a
                                 ' CrystalReportViewer is placed on the module form passed in.
                                 viewed = window.talderexReportDisplay(report, data, moduleForm)
                                 ' Single requires exactly one viewer on the form after the first
                                 ' call.
                                 viewer = moduleForm.Controls.OfType(Of CrystalDecisions.Windows.Forms.CrystalReportViewer).Single
                                 closeButton = viewer.Controls.OfType(Of ToolStrip).Single.Items.Cast(Of ToolStripItem).Any(Function(i) i.Text = "Close")
                                 printed = window.talderexReportDisplay(report, data, moduleForm, Nothing, False)
                                 ' A missing file must return False and produce the single "Report
                                 ' file not found" message.
                                 missing = window.talderexReportDisplay(report & ".none", data, moduleForm)
                                 moduleForm.Close()
                                 window.Dispose()
                             End Sub)
        Assert.True(viewed)
        Assert.True(closeButton)
        Assert.True(printed)
        Assert.False(missing)
        Assert.Equal(1, messages.Count)
        Assert.Contains("Report file not found", messages(0))
    End Sub

    <Fact>
    Public Sub ExternalCallOpensTheFormOfAKeyAsAMenuClickWould()
        Dim opened As String = Nothing, tabsBefore, tabsAfter As Integer
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 ' An external call with a key and an argument must open the same
                                 ' form the menu key would, as the selected tab.
                                 window.externalCallForm("9621", "record 7")
                                 Dim moduleForm = CType(Find(Of TabControl)(window, "TabForms").SelectedTab.Tag, Form)
                                 opened = moduleForm.GetType.FullName
                                 tabsBefore = Find(Of TabControl)(window, "TabForms").TabPages.Count
                                 ' An unknown key must leave the tab count unchanged.
                                 window.externalCallForm("none")
                                 tabsAfter = Find(Of TabControl)(window, "TabForms").TabPages.Count
                                 moduleForm.Close()
                                 window.Dispose()
                             End Sub)
        Assert.Empty(messages)
        Assert.Equal("valmeLix.dbSyncTool", opened)
        Assert.Equal(tabsBefore, tabsAfter)
    End Sub

End Class
