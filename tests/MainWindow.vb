''' <summary>
''' The main window as the program opens it after the login, behind the start's licence checks,
''' and its menu clicks by key: the way into every job of the main window and the module forms.
''' Call these inside RunUi.
''' </summary>
Public Module MainWindow

    Public Function Find(Of T As Control)(host As Control, name As String) As T
        Return CType(host.Controls.Find(name, True).Single, T)
    End Function

    ' The state that a passed support-status check leaves: the support rights and the key panel.
    Public Sub PassedStatusCheck(splash As Form, right As String)
        renriZaVariables.fixdetTable.Clear()
        renriZaVariables.fixdetTable.Rows.Add("user", right, "ENABLE", "ENABLE", "ipnsupport")
        Find(Of Panel)(splash, "pnlPathSetup").Visible = False
        Find(Of Panel)(splash, "pnlKeyUpdate").Visible = True
    End Sub

    ' The state that a passed activation leaves: this machine's line (client;...;edition) in the
    ' activation file of the settings folder.
    Public Sub PassedActivation()
        Dim line As New vallaDex.galreniaActivateItem With {.systemName = My.Computer.Name, .clientId = "standin;01;1;SC", .systemType = "SERVER"}
        Call New vallaDex.activateMethods().listTOfile(renriZaVariables.talderexFileName("activate", 2, 2, "talderex", ""), New List(Of vallaDex.galreniaActivateItem) From {line})
    End Sub

    ' SplashSupport's Submit with ADMIN rights (no update key asked) opens the main window.
    Public Function Open() As talderexMdiParent
        Dim splash As New IPSupport.SplashSupport()
        PassedStatusCheck(splash, "ADMIN")
        Find(Of Button)(splash, "btnSubmit").PerformClick()
        Return renriZaVariables.mdiParentForm
    End Function

    Public Function MenuItem(window As talderexMdiParent, key As String) As ToolStripMenuItem
        Dim items As New List(Of ToolStripMenuItem)
        Dim walk As Action(Of ToolStripItemCollection) = Sub(list)
                                                             For Each item As ToolStripMenuItem In list.OfType(Of ToolStripMenuItem)
                                                                 items.Add(item)
                                                                 walk(item.DropDownItems)
                                                             Next
                                                         End Sub
        walk(Find(Of MenuStrip)(window, "MenuStrip1").Items)
        Return items.First(Function(i) TypeOf i.Tag Is talderexRAFiles AndAlso (CType(i.Tag, talderexRAFiles).fldValue & ",,").Split(","c)(2) = key)
    End Function

    ' Clicks the menu item of a key; returns the module form of the selected tab (the tab's Tag).
    Public Function ClickMenu(window As talderexMdiParent, key As String) As Form
        MenuItem(window, key).PerformClick()
        Return CType(Find(Of TabControl)(window, "TabForms").SelectedTab?.Tag, Form)
    End Function

    ' A link label clicked as by the mouse, which raises both Click and LinkClicked (LinkLabel has
    ' no PerformClick).
    Public Sub ClickLink(link As LinkLabel)
        Dim raise = Sub(name As String, args As EventArgs) GetType(LinkLabel).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(link, {args})
        raise("OnClick", EventArgs.Empty)
        raise("OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
    End Sub

    ' A left click by the mouse on a control's middle: Mono's XplatUI posts the press and the release
    ' to the control's window, and the message loop handles them as the X server's.
    Public Sub MouseClick(target As Control)
        Dim xplat As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
        Dim msg As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.Msg")
        Dim post = xplat.GetMethod("PostMessage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static, Nothing, {GetType(IntPtr), msg, GetType(IntPtr), GetType(IntPtr)}, Nothing)
        Dim point As New IntPtr((target.Height \ 2) << 16 Or (target.Width \ 2))
        post.Invoke(Nothing, {target.Handle, [Enum].ToObject(msg, &H201), New IntPtr(1), point})
        post.Invoke(Nothing, {target.Handle, [Enum].ToObject(msg, &H202), IntPtr.Zero, point})
    End Sub

    ' Waits (up to 30 seconds) while the message loop runs, through which a form's background
    ' worker reports back.
    Public Sub WaitFor(done As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(30)
        Do Until done() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ' A left click on a grid cell's content as Mono's grid takes it: the press picks the cell and
    ' raises CellClick, the click raises CellContentClick (the cell's own part: a check box
    ' toggles), then the release.
    Public Sub ClickCell(cell As DataGridViewCell)
        Dim grid As DataGridView = cell.DataGridView
        grid.FirstDisplayedScrollingRowIndex = cell.RowIndex
        Dim box As Rectangle = grid.GetCellDisplayRectangle(cell.ColumnIndex, cell.RowIndex, False)
        Dim args As New MouseEventArgs(MouseButtons.Left, 1, box.X + box.Width \ 2, box.Y + box.Height \ 2, 0)
        Dim raise = Sub(name As String, e As EventArgs) GetType(DataGridView).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {e})
        raise("OnMouseDown", args)
        raise("OnCellContentClick", New DataGridViewCellEventArgs(cell.ColumnIndex, cell.RowIndex))
        raise("OnMouseUp", args)
    End Sub

End Module
