Imports MySql.Data.MySqlClient

''' <summary>
''' The user setup tool (valmeLix.talderexSetup) from the main window: users (menu key 60),
''' categories (61) and password reset (62), against MariaDB and the client folder's files.
''' </summary>
Public Class UserSetupTests
    Implements IDisposable

    ''' <summary>
    ''' Rows in this table are keyed by fldgroup holding the encrypted user ID, and the fields read
    ''' here (fldvalue, fldid) are stored encrypted too, so every lookup and read goes through
    ''' crypt.
    ''' </summary>
    Private Const UserTable As String = "srv_talderex_6500.talderex_0043_defaults"
    ' The program's own cipher with the key of the shipped settings (CKValue), to find the rows.
    Private ReadOnly crypt As New talderexCrypt("talderex-standin-ck-6500")

    ''' <summary>
    ''' Each call opens and disposes its own connection. The text may hold several statements joined
    ''' by semicolons, as MakeEmployees and Dispose send. The result is the first column of the
    ''' first row, or Nothing when nothing is selected, and UserRow passes that Nothing on.
    ''' </summary>
    Private Shared Function Scalar(text As String) As Object
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex;AllowUserVariables=True"), cmd As New MySqlCommand(text, cn)
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ' Employees to give user IDs to:
    ' E9141 and E9143 may be users, E9142 may not (fldftruser DISABLE).
    Private Shared Sub MakeEmployees()
        ' REPLACE overwrites rows with the same keys, so a later test, or a run after one that
        ' left the rows behind, sets them back instead of failing on a duplicate key.
        Scalar("REPLACE INTO srv_01_mst.mst_03_employees (mautono, fldemployeeid, fldemployeename, mstatus) VALUES (9141, 'E9141', 'Tess Tester', 'Active'), (9142, 'E9142', 'Nora Nouser', 'Active'), (9143, 'E9143', 'Lou Login', 'Active');" &
               "REPLACE INTO srv_01_mst.mst_03_employees_feature (dautono, fldftremployeeid, fldftruser) VALUES (9141, 'E9141', 'ENABLE'), (9142, 'E9142', 'DISABLE'), (9143, 'E9143', 'ENABLE');")
    End Sub

    ' xunit disposes the class after each test: the employees go again.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after every test, including those that never called MakeEmployees; there the
        ' deletes simply match no rows.
        Scalar("DELETE FROM srv_01_mst.mst_03_employees WHERE fldemployeeid IN ('E9141', 'E9142'); DELETE FROM srv_01_mst.mst_03_employees_feature WHERE fldftremployeeid IN ('E9141', 'E9142')")
    End Sub

    Private Function UserRow(id As String, field As String) As String
        ' The match only works because EncryptData gives the same text for the same ID on each
        ' call.
        Dim value = Scalar("SELECT " & field & " FROM " & UserTable & " WHERE fldgroup = '" & crypt.EncryptData(id) & "'")
        ' No row gives Nothing, which the tests turn into "deleted" or "not saved" with If. A
        ' found value is decrypted, so for fldid the test sees the plain password, e.g. "pw3".
        Return If(value Is Nothing, Nothing, crypt.DecryptData(value.ToString))
    End Function

    Private Shared Function ClientFolder() As String
        ' The clientpath entry of the talderexPath group. The tests add 01660 to it for a user's
        ' files and 02660 for a category's files.
        Return renriZaVariables.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "clientpath", "", "", "")
    End Function

    Private Shared Sub PressKey(box As Control, key As Keys)
        ' OnKeyDown is protected, so it is called by reflection. It raises the box's KeyDown
        ' handlers directly, without the form having to be active or the key passing through the
        ' message queue. Only KeyDown is raised, not KeyPress or KeyUp.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {New KeyEventArgs(key)})
    End Sub

    Private Shared Function ErrorOf(form As Form, name As String) As String
        ' The form's ErrorProvider is read from its non-public ep1 property. The control is found
        ' by name anywhere in the form, and Single throws unless exactly one control has that
        ' name. GetError returns an empty string when no error is set, which Submit tests for.
        Return CType(form.GetType.GetProperty("ep1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), ErrorProvider).GetError(form.Controls.Find(name, True).Single)
    End Function

    ' A link clicked, then the ID typed and confirmed with Enter.
    Private Shared Sub StartWith(form As Form, link As String, id As String)
        ' The link chooses the action (create, edit, cancel) before the ID is given.
        ClickLink(Find(Of LinkLabel)(form, link))
        Find(Of TextBox)(form, "userID").Text = id
        ' Enter on the ID box makes the form act on the typed ID. An unknown ID on Edit gets an
        ' error, and an empty one leaves pnlSave hidden, as WrongOrEmptyUserIdIsRefused shows.
        PressKey(Find(Of TextBox)(form, "userID"), Keys.Enter)
    End Sub

    Private Shared Function Submit(form As Form) As String
        Find(Of Button)(form, "btnSubmit").PerformClick()
        ' A refusal is reported as an error on the button itself, not on the label.
        Dim refused As String = ErrorOf(form, "btnSubmit")
        ' The result is either the refusal text, such as "Passwords do not match", or the label
        ' after a save, such as " New User Created!" with its leading space, which the assertions
        ' keep.
        Return If(refused <> "", refused, Find(Of Label)(form, "lblSaveMessage").Text)
    End Function

    Private Shared Sub Fill(form As Form, ParamArray pairs() As String)
        ' Arguments come as name, value pairs: Fill(form, "userPW", "pw1", "userRPW", "pw1") runs
        ' i = 0 and 2 and sets two boxes. An odd count would read past the array's end on the last
        ' pair.
        For i As Integer = 0 To pairs.Length - 1 Step 2
            Find(Of TextBox)(form, pairs(i)).Text = pairs(i + 1)
        Next
    End Sub

    ''' <summary>
    ''' Takes one user through the whole tool: create in 60, find in the list, edit, reset the
    ''' password in 62 and cancel in 60. It checks the database row and the client files along the
    ''' way.
    ''' </summary>
    <Fact>
    Public Sub UserIsCreatedListedEditedPasswordResetAndCancelled()
        MakeEmployees()
        ' Removes a tstuser1 left by an earlier run, so Create meets a free ID.
        Scalar("DELETE FROM " & UserTable & " WHERE fldgroup = '" & crypt.EncryptData("tstuser1") & "'")
        ' Declared outside the lambda so the assertions after RunUi can read what the UI steps
        ' found.
        Dim code As String = Nothing, folder As String = Nothing
        Dim listed As New List(Of String), shown As String = "", results As New List(Of String)
        Dim menus As String = Nothing, rights As String = Nothing
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 ' The user's files here are named by the user code read from
                                 ' fldvalue after the save.
                                 folder = Path.Combine(ClientFolder(), "01660")
                                 Dim setup As Form = ClickMenu(window, "60")
                                 StartWith(setup, "linklblCreate", "tstuser1")
                                 ' Index 2 is the third entry. With the shipped order
                                 ' Administrator, Supervisor, User seen in
                                 ' CategoriesMadeHereAreOfferedForAUser, that is User, which the
                                 ' read-back later shows as "pw1,User,E9141".
                                 Find(Of ComboBox)(setup, "cmbCategory").SelectedIndex = 2
                                 ' The category's menu items (shipped categoryuserT1) in the rights tree.
                                 menus = String.Join(",", Find(Of TreeView)(setup, "menuTree").Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).Select(Function(n) n.Text))
                                 Fill(setup, "userPW", "pw1", "userRPW", "pw1", "employeeID", "E9141")
                                 ' Enter on the employee ID fills employeeName, so E9141 from
                                 ' MakeEmployees shows "Tess Tester".
                                 PressKey(Find(Of TextBox)(setup, "employeeID"), Keys.Enter)
                                 shown = Find(Of TextBox)(setup, "employeeName").Text
                                 results.Add(Submit(setup))
                                 ' fldvalue holds the user code, which names the user's files
                                 ' under 01660.
                                 code = UserRow("tstuser1", "fldvalue")
                                 ' Keeps rows of the user's _1.XML whose fldValue has at least
                                 ' three comma fields, so index 2 cannot go out of range. Each
                                 ' third field is listed once; a value "x,y,0036" gives 0036.
                                 rights = String.Join(",", talderexRAFiles.talderexStreamRead(Path.Combine(folder, code & "_1.XML")).Where(Function(r) r.fldValue.Split(","c).Length > 2).Select(Function(r) r.fldValue.Split(","c)(2)).Distinct)
                                 ClickLink(Find(Of LinkLabel)(setup, "linklblUserlist"))
                                 Dim list = Find(Of ListBox)(setup, "lstUsers")
                                 listed.AddRange(list.Items.Cast(Of String))
                                 list.SelectedItem = "tstuser1"
                                 ' OnDoubleClick is protected, so it is raised by reflection with
                                 ' tstuser1 already selected. This loads the user back into the
                                 ' fields as a double-click in the list would.
                                 GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
                                 ' The password box is filled on load, so "pw1,User,E9141" shows
                                 ' password, category and employee all read back.
                                 results.Add(Find(Of TextBox)(setup, "userPW").Text & "," & Find(Of ComboBox)(setup, "cmbCategory").Text & "," & Find(Of TextBox)(setup, "employeeID").Text)
                                 ' Only the password changes; the other fields keep what the load
                                 ' put in them.
                                 Fill(setup, "userPW", "pw2", "userRPW", "pw2")
                                 results.Add(Submit(setup))
                                 setup.Close()

                                 Dim reset As Form = ClickMenu(window, "62")
                                 StartWith(reset, "linklblEdit", "tstuser1")
                                 Fill(reset, "userOPW", "wrong", "userPW", "pw3", "userRPW", "pw3")
                                 ' The old password is wrong, so the change is refused with
                                 ' "UserId and Password do not match".
                                 results.Add(Submit(reset))
                                 ' Only the old password is corrected. userPW and userRPW still
                                 ' hold pw3 from the refused try, so pw3 becomes the password.
                                 Fill(reset, "userOPW", "pw2")
                                 results.Add(Submit(reset))
                                 reset.Close()
                                 ' fldid holds the password, so after the reset the decrypted
                                 ' value is "pw3".
                                 results.Add(UserRow("tstuser1", "fldid"))
                                 ' Each File.Exists joins the string as "True" or "False"; all
                                 ' three files must exist while the user does.
                                 results.Add(File.Exists(Path.Combine(folder, code & "_1.TALDEREX")) & "," & File.Exists(Path.Combine(folder, code & "_B1.TALDEREX")) & "," &
                                             File.Exists(Path.Combine(folder, code & "_A2.XML")))

                                 setup = ClickMenu(window, "60")
                                 ' Cancel with the ID removes the user. The Submit text is not
                                 ' kept; only the row's absence is checked.
                                 StartWith(setup, "linklblCancel", "tstuser1")
                                 Submit(setup)
                                 results.Add(If(UserRow("tstuser1", "fldid"), "deleted"))
                                 ClickLink(Find(Of LinkLabel)(setup, "linklblExit"))
                                 ' Exit must dispose the form, not just hide it.
                                 results.Add(setup.IsDisposed.ToString)
                                 window.Dispose()
                             End Sub)
        Assert.Empty(messages)
        Assert.Equal("Tess Tester", shown)
        Assert.Equal("Sync Database,Connect to Host,Reset User Password,Login,Exit,Activate,Financial Year", menus)
        Assert.Equal("9621,0023,62,0036,0037,9625,0011", rights)
        Assert.Contains("tstuser1", listed)
        Assert.Equal({" New User Created!", "pw1,User,E9141", "User Details Updated!", "UserId and Password do not match",
                      "User Password Changed!", "pw3", "True,True,True", "deleted", "True"}, results)
        ' After the cancel, no file in 01660 may start with the user's code, so cancelling removes
        ' the files as well as the row.
        Assert.Empty(Directory.GetFiles(folder, code & "*"))
    End Sub

    ' The main window's menus: each top menu with its headings and their items.
    Private Shared Function MenusOf(window As talderexMdiParent) As String
        ' OfType keeps ToolStripMenuItem only, so separators and other strip items drop out of the
        ' text.
        Dim texts = Function(items As ToolStripItemCollection) items.OfType(Of ToolStripMenuItem)
        ' Each top menu becomes Text[heading:item,item;heading:item], with top menus joined by
        ' spaces, e.g. "Support[Database:Sync Database;Users:Reset User Password,Login,Exit;...]".
        Return String.Join(" ", texts(Find(Of MenuStrip)(window, "MenuStrip1").Items).Select(
            Function(bar) bar.Text & "[" & String.Join(";", texts(bar.DropDownItems).Select(Function(h) h.Text & ":" & String.Join(",", texts(h.DropDownItems).Select(Function(i) i.Text)))) & "]"))
    End Function

    ' Two users made here log in at the main window's Login (0036), the first after a wrong
    ' password, the second with the new password given in 62. The first is in a category made in
    ' 61 from the user's rights with Connect to Host unticked, the second in the shipped User
    ' category: each gets one Support menu with its ticked items under their headings, and an
    ' item there opens its form.
    <Fact>
    Public Sub UsersMadeHereLogInAtTheMainWindow()
        MakeEmployees()
        ' Creating a category rewrites this list file in the output folder, so its bytes are kept
        ' here and written back in Finally.
        Dim listFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "categorylistT1.xml")
        Dim original As Byte() = File.ReadAllBytes(listFile)
        ' A random six-character suffix keeps the name clear of categories left by other runs.
        Dim category As String = "tstcat" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim users = {"tstlogin1", "tstlogin2"}
        ' Set inside the lambda and read in Finally to find what to clean up; they stay Nothing if
        ' the UI stops early.
        Dim results As New List(Of String), codes As New List(Of String), folder As String = Nothing, categoryCode As String = Nothing
        Try
            Dim messages = RunUi(Sub()
                                     Dim window As talderexMdiParent = MainWindow.Open()
                                     folder = ClientFolder()
                                     Dim setup As Form = ClickMenu(window, "61")
                                     StartWith(setup, "linklblCreate", category)
                                     Find(Of RadioButton)(setup, "rbUser").Checked = True
                                     ClickLink(Find(Of LinkLabel)(setup, "linklblAdvanced"))
                                     ' Only the children of the first top node are searched.
                                     ' Single requires exactly one named Connect to Host, and
                                     ' ClickCheck unticks it as the mouse would.
                                     ClickCheck(Find(Of TreeView)(setup, "menuTree").Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Connect to Host"), False)
                                     Submit(setup)
                                     ' The new category's code is read from the list file by its
                                     ' name; Single fails if the save wrote no entry or more than
                                     ' one.
                                     categoryCode = talderexRAFiles.talderexStreamRead(listFile).Single(Function(r) r.fldGroup = category).fldValue
                                     setup.Close()
                                     setup = ClickMenu(window, "60")
                                     ' Each entry is user, employee, category. The first user gets
                                     ' the new category, the second the shipped User.
                                     For Each u In {({users(0), "E9141", category}), ({users(1), "E9143", "User"})}
                                         StartWith(setup, "linklblCreate", u(0))
                                         ' Choosing by text needs the new category to be in the
                                         ' box already, which CategoriesMadeHereAreOfferedForAUser
                                         ' checks.
                                         Find(Of ComboBox)(setup, "cmbCategory").SelectedItem = u(2)
                                         Fill(setup, "userPW", "old", "userRPW", "old", "employeeID", u(1))
                                         PressKey(Find(Of TextBox)(setup, "employeeID"), Keys.Enter)
                                         Submit(setup)
                                         ' Kept so Finally can remove the user's files.
                                         codes.Add(UserRow(u(0), "fldvalue"))
                                         ' A user's menu file is named by the second it was made in.
                                         Threading.Thread.Sleep(1100)
                                     Next
                                     setup.Close()
                                     Dim reset As Form = ClickMenu(window, "62")
                                     StartWith(reset, "linklblEdit", users(1))
                                     ' Only the second user's password changes; the first keeps
                                     ' "old".
                                     Fill(reset, "userOPW", "old", "userPW", "new2", "userRPW", "new2")
                                     Submit(reset)
                                     reset.Close()
                                     For Each u In users
                                         MenuItem(window, "0036").PerformClick()
                                         ' userCode holds the employee ID of the user who logged
                                         ' in, E9141 or E9143, and the window title must contain
                                         ' the user ID.
                                         results.Add(renriZaVariables.galreniaDictionary("userCode") & "," & window.Text.Contains(u))
                                         results.Add(MenusOf(window))
                                         ' Opening 9621 from the user's menus must give a
                                         ' dbSyncTool form, so a ticked item is shown and also
                                         ' works.
                                         results.Add(ClickMenu(window, "9621").GetType.Name)
                                         window.Dispose()
                                         ' Each user logs in on a fresh window, so the second
                                         ' user's menus are not built on top of the first's.
                                         window = MainWindow.Open()
                                     Next
                                     window.Dispose()
                                 End Sub, "tstlogin1|wrong", "tstlogin1|old", "tstlogin2|new2")
            Assert.Empty(messages)
            ' The two menu lines differ only by Connect to Host, the one right unticked in the new
            ' category.
            Assert.Equal({"E9141,True", "Support[Database:Sync Database;Users:Reset User Password,Login,Exit;Control Panel:Activate;Settings:Financial Year]", "dbSyncTool",
                          "E9143,True", "Support[Database:Sync Database,Connect to Host;Users:Reset User Password,Login,Exit;Control Panel:Activate;Settings:Financial Year]", "dbSyncTool"}, results)
        Finally
            ' Written back first, so the list is restored even if a delete below throws.
            File.WriteAllBytes(listFile, original)
            For Each u In users
                Scalar("DELETE FROM " & UserTable & " WHERE fldgroup = '" & crypt.EncryptData(u) & "'")
            Next
            ' Nothing entries are skipped, covering a run that stopped before a code was read.
            ' Each code's files are removed from both 01660 and 02660.
            For Each code In codes.Concat({categoryCode}).Where(Function(c) c IsNot Nothing)
                For Each sub_ In {"01660", "02660"}
                    For Each f In Directory.GetFiles(Path.Combine(folder, sub_), code & "*") : File.Delete(f) : Next
                Next
            Next
        End Try
    End Sub

    ' The users of the shipped user list log in at the main window's Login (0036).
    <Fact>
    Public Sub ShippedUsersLogInAtTheMainWindow()
        Dim results As New List(Of String)
        Dim messages = RunUi(Sub()
                                 For Each u In {"Administrator", "Supervisor"}
                                     ' Each shipped user gets a fresh window, so the second login
                                     ' does not follow the first on the same window.
                                     Dim window As talderexMdiParent = MainWindow.Open()
                                     MenuItem(window, "0036").PerformClick()
                                     results.Add(renriZaVariables.galreniaDictionary("userCode") & "," & window.Text.Contains(u))
                                     window.Dispose()
                                 Next
                             End Sub, "Administrator|admin", "Supervisor|support")
        Assert.Empty(messages)
        ' The shipped users' codes are ADMIN and SUPPORT.
        Assert.Equal({"ADMIN,True", "SUPPORT,True"}, results)
    End Sub

    ' Two categories made in 61 are offered in the category box of a user (60).
    <Fact>
    Public Sub CategoriesMadeHereAreOfferedForAUser()
        Dim listFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "categorylistT1.xml")
        Dim original As Byte() = File.ReadAllBytes(listFile)
        Dim offered As New List(Of String), folder As String = Nothing
        Try
            Dim messages = RunUi(Sub()
                                     Dim window As talderexMdiParent = MainWindow.Open()
                                     ' The new categories' files go to 02660; the path is kept so
                                     ' Finally can remove them.
                                     folder = Path.Combine(ClientFolder(), "02660")
                                     Dim setup As Form = ClickMenu(window, "61")
                                     For Each name In {"tstcatA", "tstcatB"}
                                         StartWith(setup, "linklblCreate", name)
                                         ' Both categories get the User rights and nothing else is
                                         ' changed.
                                         Find(Of RadioButton)(setup, "rbUser").Checked = True
                                         Submit(setup)
                                     Next
                                     setup.Close()
                                     setup = ClickMenu(window, "60")
                                     offered.AddRange(Find(Of ComboBox)(setup, "cmbCategory").Items.Cast(Of String))
                                     setup.Close()
                                     window.Dispose()
                                 End Sub)
            Assert.Empty(messages)
            ' The three shipped categories come first, then the new ones in the order they were
            ' made.
            Assert.Equal({"Administrator", "Supervisor", "User", "tstcatA", "tstcatB"}, offered)
        Finally
            ' The list file is read before it is written back, because only the edited list still
            ' holds the tstcat entries and their codes.
            For Each made In talderexRAFiles.talderexStreamRead(listFile).Where(Function(r) r.fldGroup.StartsWith("tstcat"))
                ' folder stays Nothing if the UI never reached the point where it is set.
                If folder IsNot Nothing Then
                    For Each f In Directory.GetFiles(folder, made.fldValue & "*") : File.Delete(f) : Next
                End If
            Next
            File.WriteAllBytes(listFile, original)
        End Try
    End Sub

    ' A check box in the menu tree clicked as by the mouse: the check, then AfterCheck ByMouse.
    Private Shared Sub ClickCheck(node As TreeNode, value As Boolean)
        ' Setting Checked alone raises AfterCheck with TreeViewAction.Unknown. The call below
        ' raises it a second time with ByMouse, as a real click reports.
        node.Checked = value
        ' OnAfterCheck is protected, so it is invoked by reflection on the node's own TreeView.
        GetType(TreeView).GetMethod("OnAfterCheck", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(node.TreeView, {New TreeViewEventArgs(node, TreeViewAction.ByMouse)})
    End Sub

    ' A category (menu key 61) created with the supervisor's menu rights, one right taken away in
    ' the menu tree (Advanced); saved to the category list and its 02660 files, and read back
    ' marked so on Edit.
    <Fact>
    Public Sub CategoryIsSavedWithItsMenuRights()
        Dim listFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "categorylistT1.xml")
        Dim original As Byte() = File.ReadAllBytes(listFile)
        Dim name As String = "tstcat" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim results As New List(Of String), code As String = Nothing, folder As String = Nothing
        Try
            Dim messages = RunUi(Sub()
                                     Dim window As talderexMdiParent = MainWindow.Open()
                                     folder = Path.Combine(ClientFolder(), "02660")
                                     Dim setup As Form = ClickMenu(window, "61")
                                     StartWith(setup, "linklblCreate", name)
                                     Find(Of RadioButton)(setup, "rbSuper").Checked = True
                                     ClickLink(Find(Of LinkLabel)(setup, "linklblAdvanced"))
                                     Dim tree = Find(Of TreeView)(setup, "menuTree")
                                     ' A lambda rather than a list, because Edit rebuilds the tree
                                     ' and each call must read the tree as it is then. It takes
                                     ' the second-level nodes that have no children.
                                     Dim leaves = Function() tree.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).Where(Function(n) n.Nodes.Count = 0).ToList
                                     Dim leaf As TreeNode = leaves().First(Function(n) n.Checked)
                                     ' The third ';' field of the Tag is kept as the item's key.
                                     ' After the reload on Edit the node objects differ, and only
                                     ' this key finds the same item.
                                     Dim key As String = leaf.Tag.ToString.Split(";"c)(2)
                                     ' The count of ticked leaves before anything is unticked.
                                     results.Add(leaves().Where(Function(n) n.Checked).Count.ToString)
                                     ClickCheck(leaf, False)
                                     results.Add(Submit(setup))
                                     code = talderexRAFiles.talderexStreamRead(listFile).Single(Function(r) r.fldGroup = name).fldValue
                                     StartWith(setup, "linklblEdit", name)
                                     ClickLink(Find(Of LinkLabel)(setup, "linklblAdvanced"))
                                     results.Add(leaves().Where(Function(n) n.Checked).Count.ToString)
                                     ' The leaf unticked before the save must come back unticked.
                                     results.Add(leaves().Single(Function(n) n.Tag.ToString.Split(";"c)(2) = key).Checked.ToString)
                                     setup.Close()
                                     window.Dispose()
                                 End Sub)
            Assert.Empty(messages)
            ' The expected list is built from results(0) itself, so its first item always matches.
            ' With 7 ticked at first it expects "7", " New Category Created!", "6" and "False".
            Assert.Equal({CStr(CInt(results(0))), " New Category Created!", CStr(CInt(results(0)) - 1), "False"}, results)
            Assert.True(File.Exists(Path.Combine(folder, code & "_1.XML")))
        Finally
            File.WriteAllBytes(listFile, original)
            ' Both are needed to find the files; either stays Nothing if the UI stopped before
            ' setting it.
            If folder IsNot Nothing AndAlso code IsNot Nothing Then
                For Each f In Directory.GetFiles(folder, code & "*") : File.Delete(f) : Next
            End If
        End Try
    End Sub

    ' Enter and Down move on through the fields, Up goes back; the field with the focus is
    ' coloured and loses the colour when left.
    <Fact>
    Public Sub KeysMoveTheFocusThroughTheFields()
        Dim results As New List(Of String)
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 Dim setup As Form = ClickMenu(window, "60")
                                 ' Activated first so that Focus calls land on the form's boxes
                                 ' and Focused can turn true.
                                 setup.Activate()
                                 StartWith(setup, "linklblCreate", "tstuser3")
                                 ' Gives the focused box names, a slash, then the boxes coloured
                                 ' LightYellow. "userPW/userPW" means userPW has the focus and is
                                 ' the only coloured box.
                                 Dim focused = Function() String.Join(",", {"userID", "userPW", "userRPW", "employeeID"}.Where(Function(n) Find(Of TextBox)(setup, n).Focused)) & "/" &
                                                          String.Join(",", {"userID", "userPW", "userRPW", "employeeID"}.Where(Function(n) Find(Of TextBox)(setup, n).BackColor = Color.LightYellow))
                                 Find(Of TextBox)(setup, "userPW").Focus()
                                 results.Add(focused())
                                 ' Enter on userPW moves on to userRPW.
                                 PressKey(Find(Of TextBox)(setup, "userPW"), Keys.Enter)
                                 results.Add(focused())
                                 PressKey(Find(Of TextBox)(setup, "userRPW"), Keys.Down)
                                 results.Add(focused())
                                 ' Up from employeeID goes back to userRPW, and employeeID must
                                 ' lose its colour.
                                 PressKey(Find(Of TextBox)(setup, "employeeID"), Keys.Up)
                                 results.Add(focused())
                                 setup.Close()
                                 window.Dispose()
                             End Sub)
        Assert.Empty(messages)
        Assert.Equal({"userPW/userPW", "userRPW/userRPW", "employeeID/employeeID", "userRPW/userRPW"}, results)
    End Sub

    <Fact>
    Public Sub WrongOrEmptyUserIdIsRefused()
        MakeEmployees()
        ' Removes a tstuser2 left behind, so "not saved" can only come from this run's refusal.
        Scalar("DELETE FROM " & UserTable & " WHERE fldgroup = '" & crypt.EncryptData("tstuser2") & "'")
        Dim results As New List(Of String)
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 Dim setup As Form = ClickMenu(window, "60")
                                 ' An unknown ID on Edit is refused with an error on the ID box
                                 ' itself.
                                 StartWith(setup, "linklblEdit", "nosuchuser")
                                 results.Add(ErrorOf(setup, "userID"))
                                 ' An empty ID on Create leaves pnlSave hidden, so nothing can be
                                 ' entered or saved.
                                 StartWith(setup, "linklblCreate", "")
                                 results.Add(Find(Of Panel)(setup, "pnlSave").Visible.ToString)
                                 StartWith(setup, "linklblCreate", "tstuser2")
                                 ' Different passwords are refused at submit, before any row is
                                 ' written.
                                 Fill(setup, "userPW", "pw1", "userRPW", "pw9", "employeeID", "E9141")
                                 results.Add(Submit(setup))
                                 ' The passwords now match, but E9142 has fldftruser DISABLE, so
                                 ' this save must not write a row. The row is checked instead of
                                 ' the Submit text.
                                 Fill(setup, "userRPW", "pw1", "employeeID", "E9142")
                                 Submit(setup)
                                 results.Add(If(UserRow("tstuser2", "fldid"), "not saved"))
                                 setup.Close()
                                 Dim reset As Form = ClickMenu(window, "62")
                                 ' The reset form also keeps pnlSave hidden for an empty ID.
                                 StartWith(reset, "linklblEdit", "")
                                 results.Add(Find(Of Panel)(reset, "pnlSave").Visible.ToString)
                                 reset.Close()
                                 window.Dispose()
                             End Sub)
        Assert.Empty(messages)
        Assert.Equal({"User does not exist!", "False", "Passwords do not match", "not saved", "False"}, results)
    End Sub

End Class
