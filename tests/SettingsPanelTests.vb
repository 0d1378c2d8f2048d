''' <summary>
''' vallaDex.settingsPanel (menu key 9624): settings file pairs, menu rights, images, encryption and
''' defaults, from the form as the main window opens it. The file, menu, image and encrypt tabs
''' belong to the editions other than SC, so those tests open the panel as such an edition does.
''' </summary>
Public Class SettingsPanelTests

    ''' <summary>
    ''' Sets all five fields of one row, and every fixture file in these tests is written from a
    ''' list of such rows.
    ''' </summary>
    Private Shared Function Row(group As String, type As String, id As String, description As String, value As String) As talderexRAFiles
        Return New talderexRAFiles With {.fldGroup = group, .fldType = type, .fldId = id, .fldDescription = description, .fldValue = value}
    End Function

    ''' <summary>
    ''' A fresh GUID names each folder, so no test sees another's files; the folder is left in place
    ''' afterwards.
    ''' </summary>
    Private Shared Function TempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "settingspanel-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' Opens the panel from its menu key as an edition (versionName) opens it, with the client's
    ' config folder (galreniaConfig) when one is given; both are restored after.
    Private Shared Function RunPanel(edition As String, work As Action(Of Form), Optional config As String = Nothing, Optional answers() As String = Nothing) As List(Of String)
        ' All the work runs inside the RunUi callback, and the list RunUi returns is what the
        ' tests check; the answers array goes to RunUi, and an empty array is passed when none is
        ' given.
        Return RunUi(Sub()
                         Dim window As talderexMdiParent = MainWindow.Open()
                         ' The config value is saved before anything changes so the Finally block
                         ' can put it back; versionName, by contrast, is reset to the fixed "SC"
                         ' rather than to its earlier value.
                         Dim shippedConfig As String = renriZaVariables.galreniaDictionary("galreniaConfig")
                         renriZaVariables.galreniaDictionary("versionName") = edition
                         If config IsNot Nothing Then renriZaVariables.galreniaDictionary("galreniaConfig") = config
                         ' The Try begins after both dictionary changes, so a throwing ClickMenu
                         ' or work still restores both keys and disposes the window.
                         Try
                             Dim panel As Form = ClickMenu(window, "9624")
                             work(panel)
                             panel.Close()
                         Finally
                             renriZaVariables.galreniaDictionary("versionName") = "SC"
                             renriZaVariables.galreniaDictionary("galreniaConfig") = shippedConfig
                             window.Dispose()
                         End Try
                     End Sub, If(answers, {}))
    End Function

    ''' <summary>
    ''' Finds the item by its Name in the tsEdit strip's Items; an unknown name gives Nothing, and
    ''' the PerformClick that follows then throws.
    ''' </summary>
    Private Shared Function Tool(panel As Form, name As String) As ToolStripItem
        Return Find(Of ToolStrip)(panel, "tsEdit").Items(name)
    End Function

    ''' <summary>
    ''' Selecting the page by its key makes it the TabControl's current page before that page's
    ''' controls are used.
    ''' </summary>
    Private Shared Sub ShowTab(panel As Form, page As String)
        Dim tabs = Find(Of TabControl)(panel, "TabControl1")
        tabs.SelectedTab = tabs.TabPages(page)
    End Sub

    ' Chooses a settings file in the dialog of btnSelect (its pair is named by FileOk) and loads it.
    Private Shared Sub LoadPair(panel As Form)
        ' The order matters: btnSelect must have set the file pair, through the dialog answer
        ' passed to RunPanel, before btnLoad reads it.
        Find(Of Button)(panel, "btnSelect").PerformClick()
        Find(Of Button)(panel, "btnLoad").PerformClick()
    End Sub

    <Fact>
    Public Sub FileEditAddsAMasterRowAndSavesItWithItsMirrorInBothFormats()
        ' The dialog answer names customO1, whose rows reach dgvMaster; both files hold the id
        ' First.
        Dim folder As String = TempFolder()
        talderexRAFiles.talderexStreamWrite(Path.Combine(folder, "customO1.talderex"), New List(Of talderexRAFiles) From {Row("0100", "T", "First", "first row", "1")})
        talderexRAFiles.talderexStreamWrite(Path.Combine(folder, "customO2.talderex"), New List(Of talderexRAFiles) From {Row("0100", "T", "First", "detail", "d1")})
        Dim loaded As String = Nothing
        Dim messages = RunPanel("AV", Sub(panel)
                                          LoadPair(panel)
                                          Dim grid = Find(Of DataGridView)(panel, "dgvMaster")
                                          ' Taken before any edit, so the check sees only what the
                                          ' load put in the grid, the single row "First".
                                          loaded = String.Join(",", grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("fldId").Value))
                                          Tool(panel, "tsbAdd").PerformClick()
                                          ' tsbAdd must leave its new row at index 1, right after
                                          ' the one loaded row; the loop then fills its five named
                                          ' cells.
                                          Dim added As DataGridViewRow = grid.Rows(1)
                                          For Each pair In {({"fldGroup", "0100"}), ({"fldType", "T"}), ({"fldId", "Second"}), ({"fldDescription", "added row"}), ({"fldValue", "2"})}
                                              added.Cells(pair(0)).Value = pair(1)
                                          Next
                                          ' Saving twice, first as TALDEREX and then as XML, is
                                          ' expected to write each format's T1 file next to its O1
                                          ' file, four files in all.
                                          Find(Of ComboBox)(panel, "cmbSaveType").SelectedIndex = 0
                                          Find(Of ComboBox)(panel, "cmbSaveXorB").SelectedItem = "TALDEREX"
                                          Tool(panel, "tsbSave").PerformClick()
                                          Find(Of ComboBox)(panel, "cmbSaveXorB").SelectedItem = "XML"
                                          Tool(panel, "tsbSave").PerformClick()
                                      End Sub, answers:={Path.Combine(folder, "customO1.talderex")})
        Assert.Empty(messages)
        Assert.Equal("First", loaded)
        ' Each file, whatever its extension, is read back with talderexStreamRead and must hold
        ' both rows in grid order, with the edited description on the second.
        For Each saved As String In {"customO1.talderex", "customT1.talderex", "customO1.xml", "customT1.xml"}
            Dim list = talderexRAFiles.talderexStreamRead(Path.Combine(folder, saved))
            Assert.Equal({"First", "Second"}, list.Select(Function(r) r.fldId))
            Assert.Equal("added row", list(1).fldDescription)
        Next
    End Sub

    <Fact>
    Public Sub FileEditCopiesTheMasterRowIntoItsDetailAndSavesTheDetail()
        Dim folder As String = TempFolder()
        talderexRAFiles.talderexStreamWrite(Path.Combine(folder, "customO1.talderex"), New List(Of talderexRAFiles) From {Row("0100", "T", "First", "first row", "1")})
        ' The detail file has two rows, and only one of them shares the master's id First.
        talderexRAFiles.talderexStreamWrite(Path.Combine(folder, "customO2.talderex"), New List(Of talderexRAFiles) From {Row("0100", "T", "First", "detail", "d1"), Row("0200", "T", "Other", "other", "d2")})
        Dim shown As Integer
        Dim messages = RunPanel("AV", Sub(panel)
                                          LoadPair(panel)
                                          Dim grid = Find(Of DataGridView)(panel, "dgvMaster")
                                          grid.Rows(0).Selected = True
                                          ' DataGridView has no PerformClick, so the protected
                                          ' Control.OnClick, found by reflection, raises the
                                          ' grid's Click event with row 0 already selected.
                                          GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {EventArgs.Empty})
                                          ' The detail grid is expected to hold one row here,
                                          ' though the file has two.
                                          shown = Find(Of DataGridView)(panel, "dgvSubitem").Rows.Count
                                          ' After tsbCoopy and tsbsaved, the saved detail must
                                          ' hold the master's value 1 next to d1 and d2.
                                          Tool(panel, "tsbCoopy").PerformClick()
                                          Find(Of ComboBox)(panel, "cmbSaveType").SelectedIndex = 0
                                          Find(Of ComboBox)(panel, "cmbSaveXorB").SelectedItem = "TALDEREX"
                                          Tool(panel, "tsbsaved").PerformClick()
                                      End Sub, answers:={Path.Combine(folder, "customO1.talderex")})
        Assert.Empty(messages)
        Assert.Equal(1, shown)
        For Each saved As String In {"customO2.talderex", "customT2.talderex"}
            Dim list = talderexRAFiles.talderexStreamRead(Path.Combine(folder, saved))
            ' The values are sorted because where the copied row lands among the details is not
            ' checked; "1" sorts before "d1" and "d2".
            Assert.Equal({"1", "d1", "d2"}, list.Select(Function(r) r.fldValue).OrderBy(Function(v) v))
        Next
    End Sub

    <Fact>
    Public Sub FileEditListsAllDetailsAddsOneAndSavesThemAll()
        Dim folder As String = TempFolder()
        talderexRAFiles.talderexStreamWrite(Path.Combine(folder, "customO1.talderex"), New List(Of talderexRAFiles) From {Row("0100", "T", "First", "first row", "1")})
        talderexRAFiles.talderexStreamWrite(Path.Combine(folder, "customO2.talderex"), New List(Of talderexRAFiles) From {Row("0100", "T", "First", "detail", "d1"), Row("0200", "T", "Other", "other", "d2")})
        Dim listed As Integer
        Dim messages = RunPanel("AV", Sub(panel)
                                          LoadPair(panel)
                                          ' tsbListAll is expected to fill dgvSubitem with both
                                          ' rows of the detail file without any master being
                                          ' selected, so listed is 2.
                                          Tool(panel, "tsbListAll").PerformClick()
                                          Dim grid = Find(Of DataGridView)(panel, "dgvSubitem")
                                          listed = grid.Rows.Count
                                          ' The new detail is expected at index 2, after the two
                                          ' listed rows.
                                          Tool(panel, "tsbAddd").PerformClick()
                                          For Each pair In {({"fldGroup", "0300"}), ({"fldType", "T"}), ({"fldId", "Third"}), ({"fldDescription", "added detail"}), ({"fldValue", "d3"})}
                                              grid.Rows(2).Cells(pair(0)).Value = pair(1)
                                          Next
                                          Find(Of ComboBox)(panel, "cmbSaveType").SelectedIndex = 0
                                          Find(Of ComboBox)(panel, "cmbSaveXorB").SelectedItem = "TALDEREX"
                                          ' The answers are used in order: the file path for the
                                          ' select dialog, then "Yes" for the question this save
                                          ' asks, whose text is the single message checked below.
                                          Tool(panel, "tsbSaveAllDetail").PerformClick()
                                      End Sub, answers:={Path.Combine(folder, "customO1.talderex"), "Yes"})
        Assert.Contains("Clear all  Existing?", Assert.Single(messages))
        Assert.Equal(2, listed)
        For Each saved As String In {"customO2.talderex", "customT2.talderex"}
            ' The saved order d1, d2, d3 follows the grid, so unlike the copy test no sorting is
            ' done.
            Assert.Equal({"d1", "d2", "d3"}, talderexRAFiles.talderexStreamRead(Path.Combine(folder, saved)).Select(Function(r) r.fldValue))
        Next
    End Sub

    <Fact>
    Public Sub FileUpdateMergesTheClientFileValuesIntoTheOtherFile()
        Dim folder As String = TempFolder()
        ' Both paths are typed straight into the text boxes, so no file dialog is needed; the
        ' client file is talderex and the target is XML.
        Dim client As String = Path.Combine(folder, "clientO2.talderex"), target As String = Path.Combine(folder, "clientT2.xml")
        talderexRAFiles.talderexStreamWrite(client, New List(Of talderexRAFiles) From {Row("Inventory", "Barcode", "Inventory", "Barcode", "DISABLE")})
        ' Of the target's two rows, only Barcode also exists in the client file, with a different
        ' value.
        talderexRAFiles.talderexStreamWrite(target, New List(Of talderexRAFiles) From {Row("Inventory", "Barcode", "Inventory", "Barcode", "ENABLE"), Row("Inventory", "Serial", "Inventory", "Serial", "ENABLE")})
        Dim messages = RunPanel("AV", Sub(panel)
                                          Find(Of TextBox)(panel, "txtFileName_1").Text = client
                                          Find(Of TextBox)(panel, "txtFileName_2").Text = target
                                          Find(Of Button)(panel, "btnFileUpdate").PerformClick()
                                      End Sub, answers:={"OK"})
        ' One "OK" answer is given and two messages are expected; only the second is checked for
        ' the update text.
        Assert.Equal(2, messages.Count)
        Assert.Contains("File Updated!", messages(1))
        ' Barcode takes the client's DISABLE, while Serial, which the client lacks, keeps ENABLE,
        ' and the row order stays as it was.
        Assert.Equal({"DISABLE", "ENABLE"}, talderexRAFiles.talderexStreamRead(target).Select(Function(r) r.fldValue))
    End Sub

    <Fact>
    Public Sub MenuRightsAreSavedAndMarkedAgainFromTheSavedFiles()
        Dim folder As String = TempFolder()
        ' The menuBar row's fldId "1" is the fldGroup of both menuItem rows, and that link nests
        ' them in the tree: node 1 with children Invoice and Receipt.
        talderexRAFiles.talderexStreamWrite(Path.Combine(folder, "menulistT1.xml"), New List(Of talderexRAFiles) From {
            Row("Features", "0", "1", "Sales", "menuBar,Enable"),
            Row("1", "Sales", "Invoice", "Sales Invoice", "menuItem,Enable"),
            Row("1", "Sales", "Receipt", "Sales Receipt", "menuItem,Disable")})
        Dim tree As TreeView = Nothing
        Dim built As String = Nothing, marked As String = Nothing
        Dim messages = RunPanel("AV", Sub(panel)
                                          tree = Find(Of TreeView)(panel, "menuTree")
                                          ' The menu list is read from the settings folder: here the test's own.
                                          Dim settingsRow As talderexRAFiles = renriZaVariables.talderexListObject(renriZaVariables.mlistInitialize, "=", "Item", "talderexPath", "settingspath")
                                          ' The settings row is changed in place and restored in
                                          ' Finally, so later code reads the shipped settings
                                          ' folder again even if the combo change throws.
                                          Dim settingsPath As String = settingsRow.fldValue
                                          settingsRow.fldValue = folder
                                          Try
                                              ' Index 1 builds the tree from menulistT1.xml in the
                                              ' test folder, which is why the settings path is
                                              ' swapped only around this line.
                                              Find(Of ComboBox)(panel, "cmbEditType").SelectedIndex = 1
                                          Finally
                                              settingsRow.fldValue = settingsPath
                                          End Try
                                          built = tree.Nodes(0).Text & "/" & String.Join(",", tree.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                                          ' Only Receipt is checked before saving, and the saved
                                          ' values show menuBar and Invoice as Disable and Receipt
                                          ' as Enable: a checked node is saved as Enable and an
                                          ' unchecked one as Disable.
                                          tree.Nodes(0).Nodes(1).Checked = True
                                          Find(Of TextBox)(panel, "txtFileName_1").Text = Path.Combine(folder, "useruserO1.xml")
                                          Find(Of TextBox)(panel, "txtFileName_2").Text = Path.Combine(folder, "useruserO2.xml")
                                          Find(Of ComboBox)(panel, "cmbSaveXorB").SelectedItem = "XML"
                                          Find(Of ComboBox)(panel, "cmbSaveType").SelectedIndex = 0
                                          ' As the loop below checks, btnSaveFiles writes
                                          ' useruserO1.xml and the T1 file beside it.
                                          Find(Of Button)(panel, "btnSaveFiles").PerformClick()
                                          ' The root is checked after the save so the reload has a
                                          ' mark to clear; after btnLoad only Receipt is checked
                                          ' again, matching the file and not the tree's state just
                                          ' before.
                                          tree.Nodes(0).Checked = True
                                          Find(Of Button)(panel, "btnLoad").PerformClick()
                                          marked = String.Join(",", {tree.Nodes(0), tree.Nodes(0).Nodes(0), tree.Nodes(0).Nodes(1)}.Where(Function(n) n.Checked).Select(Function(n) n.Text))
                                      End Sub)
        Assert.Empty(messages)
        Assert.Equal("1/Invoice,Receipt", built)
        Assert.Equal("Receipt", marked)
        For Each saved As String In {"useruserO1.xml", "useruserT1.xml"}
            Dim list = talderexRAFiles.talderexStreamRead(Path.Combine(folder, saved))
            Assert.Equal({"menuBar,Disable", "menuItem,Disable", "menuItem,Enable"}, list.Select(Function(r) r.fldValue))
        Next
    End Sub

    ' Mono's own unlink, which takes the name as it is (the managed File calls read "\" as "/"
    ' under MONO_IOMAP).
    Private Shared Sub Unlink(name As String)
        ' The type is loaded by its assembly-qualified name and unlink is called statically; if
        ' Mono.Posix cannot be loaded, Type.GetType returns Nothing and GetMethod throws.
        Type.GetType("Mono.Unix.Native.Syscall, Mono.Posix, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756").GetMethod("unlink").Invoke(Nothing, {name})
    End Sub

    <Fact>
    Public Sub ThumbnailOfALoadedImageIsShownAndSavedUnderTheFixedPathAsAFileNameInTheWorkingFolder()
        ' Under Mono the fixed path on drive I: is one file name, backslashes and all, in the
        ' working folder (the test's: the exe folder).
        Dim written As String = Path.Combine(Environment.CurrentDirectory, "I:\WORKING\INFOPLUS_6500\6500B_INF_TLS\05\thumb.jpg")
        ' Removes a file left from an earlier run, so the Contains check below proves this run
        ' wrote it.
        Unlink(written)
        Dim thumbSize As Size
        Dim messages = RunPanel("AV", Sub(panel)
                                          Find(Of ComboBox)(panel, "cmbEditType").SelectedIndex = 2
                                          ' The picture as btnImage leaves it: Mono's file dialog deadlocks on
                                          ' its thumbnails when the folder it opens in holds images.
                                          Find(Of PictureBox)(panel, "pbImage").Image = New Bitmap(240, 120)
                                          ' With a 240 by 120 picture and size 60, the thumbnail
                                          ' must be 60 by 30: the width becomes 60 and the height
                                          ' keeps the 2:1 ratio, 120 × 60 / 240 = 30.
                                          Find(Of TextBox)(panel, "txtSize").Text = "60"
                                          Find(Of Button)(panel, "btnThumb").PerformClick()
                                          thumbSize = Find(Of PictureBox)(panel, "pbThumb").Image.Size
                                      End Sub)
        Assert.Empty(messages)
        Assert.Equal(New Size(60, 30), thumbSize)
        ' Directory.GetFiles returns full paths, so the whole name with its backslashes must
        ' appear as one entry in the working folder.
        Assert.Contains(written, Directory.GetFiles(Environment.CurrentDirectory))
        ' Deleted again, so the working folder holds no file from this run.
        Unlink(written)
    End Sub

    <Fact>
    Public Sub EncryptThenDecryptGivesTheTextBack()
        Dim encrypted As String = Nothing, decrypted As String = Nothing
        Dim messages = RunPanel("AV", Sub(panel)
                                          ShowTab(panel, "TabPageEncrypt")
                                          ' Both buttons use the same two boxes, and copying the
                                          ' encrypted result back into txtText makes btnDecrypt
                                          ' work on exactly that string.
                                          Dim text = Find(Of TextBox)(panel, "txtText"), result = Find(Of TextBox)(panel, "txtResult")
                                          text.Text = "settings panel text"
                                          Find(Of Button)(panel, "btnEncrypt").PerformClick()
                                          encrypted = result.Text
                                          text.Text = encrypted
                                          Find(Of Button)(panel, "btnDecrypt").PerformClick()
                                          decrypted = result.Text
                                      End Sub)
        Assert.Empty(messages)
        ' The cipher text itself is not fixed; the checks are only that it is not empty, that it
        ' differs from the input and that decrypting it restores the input.
        Assert.NotEqual("", encrypted)
        Assert.NotEqual("settings panel text", encrypted)
        Assert.Equal("settings panel text", decrypted)
    End Sub

    ' SC reads the shipped client pair of the settings folder (clientO1/clientO2.talderex) and this
    ' machine's line of the activate file (client name and edition code).
    <Fact>
    Public Sub SetDefaultsListsTheShippedDefaultsAndSavesTheChosenOneWithItsMirror()
        ' The shipped files in the base directory are used; only the detail file's bytes are kept,
        ' because Finally writes them back and deletes the mirror the update creates.
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim detail As String = Path.Combine(folder, "clientO2.talderex"), mirror As String = Path.Combine(folder, "clientT2.talderex")
        Dim shipped As Byte() = File.ReadAllBytes(detail)
        Dim groups As String() = Nothing, inventory As String() = Nothing, reports As String() = Nothing
        Try
            ' RunUi is called directly instead of RunPanel, so versionName is not changed, and
            ' PassedActivation runs before the panel opens.
            Dim messages = RunUi(Sub()
                                     Dim window As talderexMdiParent = MainWindow.Open()
                                     PassedActivation()
                                     Dim panel As Form = ClickMenu(window, "9624")
                                     Dim groupBox = Find(Of ComboBox)(panel, "cmbDefGroup")
                                     Dim grid = Find(Of DataGridView)(panel, "dgvDefDetail")
                                     ' Reads the fldvalue cell of every row the grid holds when
                                     ' called, so each call reflects the group chosen just before.
                                     Dim listed = Function() grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("fldvalue").Value)).ToArray
                                     groups = groupBox.Items.Cast(Of String).ToArray
                                     ' The items are "id - name" strings, and choosing one refills
                                     ' dgvDefDetail with that group's rows: five for Inventory and
                                     ' two for 2001.
                                     groupBox.SelectedItem = "Inventory - Inventory"
                                     inventory = listed()
                                     groupBox.SelectedItem = "2001 - SalesInvoiceReports"
                                     reports = listed()
                                     ' Row 1, the second 2001 row, is set with btnDefSet and then
                                     ' written with btnDefUpdate, which gives the single "File
                                     ' Updated!" message.
                                     grid.Rows(1).Selected = True
                                     Find(Of Button)(panel, "btnDefSet").PerformClick()
                                     Find(Of Button)(panel, "btnDefUpdate").PerformClick()
                                     panel.Close()
                                     window.Dispose()
                                 End Sub)
            Assert.Contains("File Updated!", Assert.Single(messages))
            Assert.Contains("2001 - SalesInvoiceReports", groups)
            Assert.Equal({"DISABLE", "DISABLE", "DISABLE", "ENABLE", "ENABLE"}, inventory)
            Assert.Equal(2, reports.Length)
            For Each saved As String In {detail, mirror}
                Dim list = talderexRAFiles.talderexStreamRead(saved)
                ' Both 2001 rows must have "1" as the third comma-separated part of fldValue in
                ' the detail file and its mirror, while Inventory keeps its five rows.
                Assert.Equal({"1", "1"}, list.Where(Function(r) r.fldGroup = "2001").Select(Function(r) r.fldValue.Split(","c)(2)))
                Assert.Equal(5, list.Where(Function(r) r.fldGroup = "Inventory").Count)
            Next
        Finally
            ' Runs even when an assertion fails, restoring the shipped detail file byte for byte
            ' so other tests read the same defaults.
            File.WriteAllBytes(detail, shipped)
            File.Delete(mirror)
        End Try
    End Sub

End Class
