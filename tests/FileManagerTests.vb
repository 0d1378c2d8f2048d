Imports MySql.Data.MySqlClient

''' <summary>
''' vallaDex.galreniaFileManager (menu key 9623): the control-panel back office, run from the open
''' form against the control-panel stand-in, its store (cpanel_standin) and MariaDB.
''' </summary>
Public Class FileManagerTests
    Implements IDisposable

    Private Const StandinData As String = "/var/lib/standin-cpanel"

    ' The ids the running test made (Id); Dispose, which xunit calls after each test, removes the
    ' store records that carry them.
    Private Shared ReadOnly made As New List(Of String)

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each madeId In made
            For Each key In {"activate prodNo", "system prodNo", "activatecount prodNo", "activatereg prodNo", "validate prodNo", "log prodNo", "users AUserName", "flag talderexClass"}
                Sql("DELETE FROM `" & key.Split(" "c)(0) & "` WHERE " & key.Split(" "c)(1) & " LIKE CONCAT(@p0, '%')", madeId)
            Next
        Next
        made.Clear()
    End Sub

    ''' <summary>
    ''' WithManager opens the main window and clicks menu key 9623 to reach the file manager form,
    ''' then runs the test's action on that form. The Finally closes the form and disposes the
    ''' window even when the action throws. The list RunUi returns is what every test asserts on as
    ''' the messages the form showed.
    ''' </summary>
    Private Shared Function WithManager(action As Action(Of Form), ParamArray answers() As String) As List(Of String)
        Return RunUi(Sub()
                         Dim window As talderexMdiParent = MainWindow.Open()
                         Dim manager As Form = ClickMenu(window, "9623")
                         Try
                             action(manager)
                         Finally
                             manager.Close()
                             window.Dispose()
                         End Try
                     End Sub, answers)
    End Function

    Private Shared Function Sql(statement As String, ParamArray values() As String) As DataTable
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex;Database=cpanel_standin;SslMode=None;ConvertZeroDateTime=True")
            cn.Open()
            Using cmd As New MySqlCommand(statement, cn)
                ' The parameter names follow array order. A statement that uses @p1 must get at
                ' least two values. The same @p0 may appear more than once, as the final UNION
                ' query in the update test does.
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Dim t As New DataTable
                Using a As New MySqlDataAdapter(cmd)
                    a.Fill(t)
                End Using
                Return t
            End Using
        End Using
    End Function

    ' A store record: the columns named, each given the value of the same index.
    Private Shared Sub Put(table As String, cols As String, ParamArray values() As String)
        ' Put builds one placeholder per value from its index. For example, Put("t", "a,b", "x",
        ' "y") runs INSERT INTO `t` (a,b) VALUES (@p0,@p1). The column list and the value count
        ' must therefore match.
        Sql("INSERT INTO `" & table & "` (" & cols & ") VALUES (" & String.Join(",", values.Select(Function(v, i) "@p" & i)) & ")", values)
    End Sub

    Private Shared Sub Click(form As Form, button As String)
        ' Button.PerformClick raises Click only when the button can be selected, so it does
        ' nothing for a hidden or disabled button. That is why tests bring a button's tab page
        ' forward with ShowTab before clicking it.
        Find(Of Button)(form, button).PerformClick()
    End Sub

    Private Shared Sub ShowTab(form As Form, page As String)
        ' Setting SelectedTab on TabCPFile raises the tab control's selection-change events, so
        ' the form reacts as it would to a user picking that page.
        Find(Of TabControl)(form, "TabCPFile").SelectedTab = Find(Of TabPage)(form, page)
    End Sub

    ' The Description/Value rows of the detail grid.
    Private Shared Function Pairs(form As Form) As Dictionary(Of String, String)
        ' Pairs reads dgvDetail into a dictionary and skips the grid's new row. A Value cell
        ' holding Nothing comes back as an empty string. Two rows with the same Description make
        ' ToDictionary throw.
        Return Find(Of DataGridView)(form, "dgvDetail").Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow) _
            .ToDictionary(Function(r) r.Cells("Description").Value.ToString, Function(r) CStr(r.Cells("Value").Value & ""))
    End Function

    ''' <summary>
    ''' SetPair uses a late-bound comparison of the cell's object value with the text. It writes the
    ''' value into every row whose Description matches. If no row matches, it changes nothing and
    ''' reports nothing.
    ''' </summary>
    Private Shared Sub SetPair(form As Form, description As String, value As String)
        For Each r As DataGridViewRow In Find(Of DataGridView)(form, "dgvDetail").Rows
            If Not r.IsNewRow AndAlso r.Cells("Description").Value = description Then r.Cells("Value").Value = value
        Next
    End Sub

    Private Shared Sub Raise(target As Control, handler As String, args As EventArgs)
        ' Raise looks up a protected method such as OnClick or OnCellDoubleClick by name and
        ' invokes it with args. This fires the grid event that a real mouse action would, since a
        ' grid has no PerformClick. A misspelled name makes GetMethod return Nothing, and the
        ' Invoke then throws.
        target.GetType.GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {args})
    End Sub

    Private Shared Function Id() As String
        ' Each id is "FM" plus the first eight hex digits of a new GUID, upper-cased, giving ten
        ' characters such as FM3FA85F64. Adding it to made lets Dispose remove every store row
        ' whose key starts with it.
        made.Add("FM" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper)
        Return made.Last
    End Function

    ''' <summary>
    ''' PutActivation inserts one activate row keyed by prodNo. Its five ids are prodNo with the
    ''' prefixes P, S, B, T and R. Its clientId is the name followed by ";01;01;TR", and it fills
    ''' exactly 18 columns.
    ''' </summary>
    Private Shared Sub PutActivation(prodNo As String, name As String)
        Put("activate", "procId,sigId,basId,tempId,regId,sysCNo,sysLNo,sysTNo,sysFlag,prodNo,clientName,clientId,updateDate,systemPath,systemName,systemType,warranty,endDate",
            "P" & prodNo, "S" & prodNo, "B" & prodNo, "T" & prodNo, "R" & prodNo, "-450|Y|60|50|0000|N|N", "2", "3", "Activate", prodNo, name, name & ";01;01;TR",
            "2026-01-01 10:00:00", "PATH", "NAME", "ST", "2027-01-01", "2027-06-30")
    End Sub

    ''' <summary>
    ''' Activation tab: lists a record, clicks its row, then opens the activation detail and the
    ''' system detail for the same product.
    ''' </summary>
    <Fact>
    Public Sub ActivateTabListsARecordAndShowsItsDetails()
        Dim prodNo As String = Id()
        PutActivation(prodNo, "Acme One")
        ' A system row with the same prodNo gives btnSystemDetail something to show for the
        ' selected product.
        Put("system", "prodNo,ammyyId,anydeskId,systemIP,contrAmt,contrDate,receipt,remark", prodNo, "am1", "ad1", "10.0.0.9", "500", "2026-02-01", "RC1", "first")
        Dim listed As String() = Nothing, ids As String() = Nothing, activation As Dictionary(Of String, String) = Nothing
        Dim system As Dictionary(Of String, String) = Nothing, updatable As Boolean
        Dim messages = WithManager(Sub(m)
                                       Click(m, "btnRefresh")
                                       Dim list = Find(Of DataGridView)(m, "dgvList")
                                       ' Single throws if the product is missing from the list or
                                       ' appears twice. Because every prodNo comes from Id, it
                                       ' appears exactly once.
                                       Dim row = list.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("colPId").Value = prodNo)
                                       listed = row.Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)).ToArray
                                       ' CurrentCell is set before the click is raised, so the
                                       ' click handler finds this row as the current one.
                                       list.CurrentCell = row.Cells("colCName")
                                       Raise(list, "OnClick", EventArgs.Empty)
                                       ' After the click, all five product-id boxes, one per tab,
                                       ' are expected to hold the clicked row's prodNo.
                                       ids = {"txtPid", "txtCPid", "txtRegPId", "txtValPId", "txtLogPId"}.Select(Function(n) Find(Of TextBox)(m, n).Text).ToArray
                                       Click(m, "btnActivateDetail")
                                       activation = Pairs(m)
                                       updatable = Find(Of Button)(m, "btnActivateUpdate").Enabled AndAlso Find(Of Button)(m, "btnDeleteActivate").Enabled
                                       Click(m, "btnSystemDetail")
                                       system = Pairs(m)
                                   End Sub)
        Assert.Empty(messages)
        ' The list columns are expected in this order: prodNo, clientName, sysTNo ("3"), sysCNo
        ' ("2"), warranty and endDate. Each value is taken from the row PutActivation wrote.
        Assert.Equal({prodNo, "Acme One", "3", "2", "2027-01-01", "2027-06-30"}, listed)
        Assert.All(ids, Sub(t) Assert.Equal(prodNo, t))
        ' The count of 18 equals the number of columns PutActivation writes, one Description/Value
        ' pair each.
        Assert.Equal(18, activation.Count)
        Assert.Equal("Acme One", activation("clientName"))
        Assert.True(updatable)
        Assert.Equal("10.0.0.9", system("systemIP"))
        Assert.Equal("first", system("remark"))
    End Sub

    <Fact>
    Public Sub SearchBoxMovesToTheFirstRowOfTheSortedColumnThatStartsWithTheText()
        Dim prodNo As String = Id()
        PutActivation(prodNo, "Zulu " & prodNo)
        Dim current As String = Nothing
        Dim messages = WithManager(Sub(m)
                                       Click(m, "btnRefresh")
                                       Dim list = Find(Of DataGridView)(m, "dgvList")
                                       ' The list is sorted by client name first, because the
                                       ' search moves to the first match in the sorted column.
                                       list.Sort(list.Columns("colCName"), System.ComponentModel.ListSortDirection.Ascending)
                                       ' The text is typed in lower case while the stored name
                                       ' starts with "Zulu FM…". The match found must therefore
                                       ' ignore case. Setting Text raises TextChanged just as
                                       ' typing would.
                                       Find(Of TextBox)(m, "txtSearch").Text = "zulu " & prodNo.ToLower
                                       current = list.CurrentRow.Cells("colPId").Value
                                   End Sub)
        Assert.Empty(messages)
        Assert.Equal(prodNo, current)
    End Sub

    <Fact>
    Public Sub OtherTabsListTheirRecordsAndDetails()
        ' Two ids are drawn, one used as the product and one as the user name. Both are registered
        ' for Dispose.
        Dim prodNo As String = Id(), user As String = Id()
        Put("users", "AUserName,AUserPassword,AUserPermission,AUserNote", user, "pw", "ADMIN", "note")
        ' Each updateDate ends with the prodNo. This makes the last cell of the PSB search row
        ' traceable to this test's record.
        Put("activatecount", "userName,userDate,updateDate,sysTNo,sysCNo,sysLNo,sysFlag,clientId,clientName,systemPath,systemName,systemType,prodNo,procId,sigId,basId,tempId,regId",
            "u1", "2026-03-01", "2026-03-02 " & prodNo, "3", "C", "2", "Count", "CL", "Count Co", "PATH", "NAME", "ST", prodNo, "PC" & prodNo, "SC", "BC", "TC", "RC")
        Put("activatereg", "userName,userDate,updateDate,sysFlag,clientName,prodNo,procId,sigId,basId,tempId,regId,companyName",
            "u2", "2026-04-01", "2026-04-02 " & prodNo, "Reg", "Reg Co", prodNo, "PR", "SR", "BR", "TR", "RR", "Reg Company")
        Put("validate", "prodNo,procId,sigId,basId,updateDate,clientName,clientId,sysCNo,sysLNo,sysTNo,sysFlag,systemPath,systemName,systemType,entryId",
            prodNo, "PV", "SV", "BV", "2026-05-02 " & prodNo, "Val Co", "CV", "C", "L", "T", "Validated", "PATH", "NAME", "ST", "E1")
        Dim users As String() = Nothing, counts As String() = Nothing, regs As String() = Nothing, valid As String() = Nothing, psb As String() = Nothing
        Dim countDetail, regDetail, validDetail As Dictionary(Of String, String)
        Dim messages = WithManager(Sub(m)
                                       ' The product is set in every tab's id box before any list
                                       ' is clicked, since each list searches by its own box.
                                       Find(Of TextBox)(m, "txtPid").Text = prodNo
                                       For Each box In {"txtCPid", "txtRegPId", "txtValPId"}
                                           Find(Of TextBox)(m, box).Text = prodNo
                                       Next
                                       Dim grid = Function(name As String) Find(Of DataGridView)(m, name)
                                       ' The first row, selected as by a click on it.
                                       Dim firstRow = Function(name As String)
                                                          grid(name).CurrentCell = grid(name).Rows(0).Cells(0)
                                                          Return grid(name).Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)).ToArray
                                                      End Function
                                       ShowTab(m, "TabPClient")
                                       Click(m, "btnUserList")
                                       ' The user row is found by its first cell. Other users in
                                       ' the store may be listed alongside it.
                                       users = grid("dgvDetail").Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Cells(0).Value = user).Single.Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)).ToArray
                                       ShowTab(m, "tabPActivateCount")
                                       Click(m, "btnACRefresh")
                                       counts = firstRow("dgvACList")
                                       Click(m, "btnACDetail")
                                       countDetail = Pairs(m)
                                       ShowTab(m, "tabPRegisterList")
                                       Click(m, "btnRegList")
                                       regs = firstRow("dgvRegList")
                                       Click(m, "btnRegDetail")
                                       regDetail = Pairs(m)
                                       ShowTab(m, "tabPValidate")
                                       Click(m, "btnValidateList")
                                       valid = firstRow("dgvValidate")
                                       Click(m, "btnValidateDetail")
                                       validDetail = Pairs(m)
                                       ShowTab(m, "tabPPSBSearch")
                                       ' rbACount makes the PSB search look in the activate-count
                                       ' records. The procId "PC" plus prodNo is the value that
                                       ' Put stored there.
                                       Find(Of RadioButton)(m, "rbACount").Checked = True
                                       Find(Of TextBox)(m, "txtProcId").Text = "PC" & prodNo
                                       Click(m, "btnPSBSearch")
                                       psb = firstRow("dgvPSBList")
                                   End Sub)
        Assert.Empty(messages)
        Assert.Equal({user, "pw", "ADMIN", "note"}, users)
        ' Index 8 is clientName in the activatecount column order written above. The order runs
        ' userName 0, userDate 1, updateDate 2 and so on.
        Assert.Equal("Count Co", counts(8))
        Assert.Equal(prodNo, countDetail("prodNo"))
        ' Index 4 is clientName in activatereg's order: userName, userDate, updateDate, sysFlag,
        ' clientName.
        Assert.Equal("Reg Co", regs(4))
        Assert.Equal("Reg Company", regDetail("companyName"))
        ' Index 14 is entryId, the fifteenth column written to validate.
        Assert.Equal("E1", valid(14))
        Assert.Equal("Val Co", validDetail("clientName"))
        ' The PSB row is expected to hold procId, sigId, basId, tempId, regId, prodNo, clientName
        ' and updateDate, in that order.
        Assert.Equal({"PC" & prodNo, "SC", "BC", "TC", "RC", prodNo, "Count Co", "2026-03-02 " & prodNo}, psb)
    End Sub

    ' Each list clicked twice in a row with the same product: the second click binds a new table
    ' to the grid that the first click bound and styled.
    <Fact>
    Public Sub EachListShowsItsRecordsAgainOnASecondClick()
        Dim prodNo As String = Id()
        ' Only a few columns are written. The rest take the table's defaults, which shows the
        ' lists cope with sparse rows.
        Put("activatecount", "userName,updateDate,clientName,prodNo,procId,sigId,basId", "u1", "2026-03-02", "Count Co", prodNo, "PC" & prodNo, "SC", "BC")
        Put("activatereg", "userName,updateDate,clientName,prodNo", "u2", "2026-04-02", "Reg Co", prodNo)
        Put("validate", "prodNo,updateDate,clientName,entryId", prodNo, "2026-05-02", "Val Co", "E1")
        Put("log", "autono,prodNo,clientName", "1", prodNo, "Log Co")
        Dim shown As New List(Of String)
        Try
            Dim messages = WithManager(Sub(m)
                                           For Each box In {"txtCPid", "txtRegPId", "txtValPId", "txtLogPId"}
                                               Find(Of TextBox)(m, box).Text = prodNo
                                           Next
                                           Find(Of RadioButton)(m, "rbACount").Checked = True
                                           Find(Of TextBox)(m, "txtProcId").Text = "PC" & prodNo
                                           ' Each entry is "tab button grid column", split on
                                           ' spaces. The column is the one holding the client name
                                           ' in that grid.
                                           For Each list In {"tabPActivateCount btnACRefresh dgvACList colCName", "tabPRegisterList btnRegList dgvRegList colCName",
                                                             "tabPValidate btnValidateList dgvValidate colClientName", "tabLog btnLogShow dgvLog clientName",
                                                             "tabPPSBSearch btnPSBSearch dgvPSBList colClientName"}
                                               Dim part As String() = list.Split(" "c)
                                               ShowTab(m, part(0))
                                               ' The second click rebinds the grid. Row 0 must
                                               ' still show the same client name after the grid was
                                               ' restyled by the first click.
                                               For i = 1 To 2
                                                   Click(m, part(1))
                                                   shown.Add(Convert.ToString(Find(Of DataGridView)(m, part(2)).Rows(0).Cells(part(3)).Value))
                                               Next
                                           Next
                                       End Sub)
            Assert.Empty(messages)
            Assert.Equal({"Count Co", "Count Co", "Reg Co", "Reg Co", "Val Co", "Val Co", "Log Co", "Log Co", "Count Co", "Count Co"}, shown)
        Finally
            ' The rows are removed by exact prodNo whether or not the assertions passed. Dispose's
            ' prefix delete then finds nothing left.
            For Each table In {"activatecount", "activatereg", "validate", "log"}
                Sql("DELETE FROM `" & table & "` WHERE prodNo = @p0", prodNo)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ValidateFlagAndPSBSearchReportTheStandinsRefusalAndEmptyResult()
        ' psbRows starts at -1, so the final assertion fails if the count line is never reached.
        Dim psbRows As Integer = -1
        Dim messages = WithManager(Sub(m)
                                       ShowTab(m, "tabPValidate")
                                       ' A fresh id has no validate record. The flag request is
                                       ' refused and yields exactly one message.
                                       Find(Of TextBox)(m, "txtValPId").Text = Id()
                                       Click(m, "btnValidateFlag")
                                       ShowTab(m, "tabPPSBSearch")
                                       ' rbRegister searches the register records. A procId that
                                       ' nothing carries gives an empty grid and no message.
                                       Find(Of RadioButton)(m, "rbRegister").Checked = True
                                       Find(Of TextBox)(m, "txtProcId").Text = Id()
                                       Click(m, "btnPSBSearch")
                                       psbRows = Find(Of DataGridView)(m, "dgvPSBList").Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
                                   End Sub)
        ' Generating a validate flag confirms a licence: the stand-in refuses it.
        Assert.Single(messages)
        Assert.Contains("Validate Flag Not Updated", messages(0))
        Assert.Equal(0, psbRows)
    End Sub

    ''' <summary>
    ''' Runs in two passes: updates first, then deletes. A wrong confirm word costs one "Invalid
    ''' Confirmation" message and stores nothing.
    ''' </summary>
    <Fact>
    Public Sub UpdatesAndDeletesNeedTheirConfirmWord()
        Dim prodNo As String = Id(), user As String = Id()
        PutActivation(prodNo, "Before Name")
        Put("users", "AUserName,AUserPassword,AUserPermission,AUserNote", user, "pw", "USER", "old")
        Dim messages = WithManager(Sub(m)
                                       Dim confirm = Find(Of TextBox)(m, "txtConfirm")
                                       Find(Of TextBox)(m, "txtPid").Text = prodNo
                                       Click(m, "btnActivateDetail")
                                       SetPair(m, "clientName", "After Name")
                                       ' The lower-case "update" is refused while "UPDATE" is
                                       ' accepted, so the confirm check is case-sensitive.
                                       confirm.Text = "update"
                                       Click(m, "btnActivateUpdate")
                                       confirm.Text = "UPDATE"
                                       Click(m, "btnActivateUpdate")
                                       ' Generate System fills the detail grid with a system sheet
                                       ' for the product in txtPid. Only its remark is changed
                                       ' before saving.
                                       Click(m, "btnGenerateSystem")
                                       SetPair(m, "remark", "new system")
                                       confirm.Text = "UPDATE"
                                       Click(m, "btnSystemUpdate")
                                       ShowTab(m, "TabPClient")
                                       Click(m, "btnUserList")
                                       Dim users = Find(Of DataGridView)(m, "dgvDetail")
                                       Dim row = users.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells(0).Value = user)
                                       ' The edited user row is made current first, so
                                       ' btnUserUpdate saves that row.
                                       users.CurrentCell = row.Cells(3)
                                       row.Cells(3).Value = "new note"
                                       Find(Of TextBox)(m, "txtUserConfirm").Text = "UPDATE"
                                       Click(m, "btnUserUpdate")
                                   End Sub)
        ' Four messages are expected: one refusal, then the activate, system and user successes.
        ' The three Sql reads confirm each change reached the store.
        Assert.Equal(4, messages.Count)
        Assert.Contains("Invalid Confirmation", messages(0))
        Assert.Contains("Activate Updated", messages(1))
        Assert.Contains("System Updated", messages(2))
        Assert.Contains("User Updated", messages(3))
        Assert.Equal("After Name", Sql("SELECT clientName FROM activate WHERE prodNo = @p0", prodNo).Rows(0)(0))
        Assert.Equal("new system", Sql("SELECT remark FROM `system` WHERE prodNo = @p0", prodNo).Rows(0)(0))
        Assert.Equal("new note", Sql("SELECT AUserNote FROM users WHERE AUserName = @p0", user).Rows(0)(0))

        messages = WithManager(Sub(m)
                                   Dim confirm = Find(Of TextBox)(m, "txtConfirm")
                                   Find(Of TextBox)(m, "txtPid").Text = prodNo
                                   Click(m, "btnActivateDetail")
                                   ' For a delete, "UPDATE" is the wrong word and is refused. Only
                                   ' "DELETE" removes the activate record.
                                   confirm.Text = "UPDATE"
                                   Click(m, "btnDeleteActivate")
                                   confirm.Text = "DELETE"
                                   Click(m, "btnDeleteActivate")
                                   ' The confirm box is filled again before each further action,
                                   ' rather than relying on its earlier text.
                                   confirm.Text = "DELETE"
                                   Click(m, "btnDeleteSystem")
                                   ShowTab(m, "TabPClient")
                                   Click(m, "btnUserList")
                                   Dim users = Find(Of DataGridView)(m, "dgvDetail")
                                   users.CurrentCell = users.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells(0).Value = user).Cells(0)
                                   Find(Of TextBox)(m, "txtUserConfirm").Text = "DELETE"
                                   Click(m, "btnUserDelete")
                               End Sub)
        Assert.Equal(4, messages.Count)
        Assert.Contains("Invalid Confirmation", messages(0))
        Assert.Contains("Activate Deleted", messages(1))
        Assert.Contains("System Deleted", messages(2))
        Assert.Contains("User Deleted", messages(3))
        ' Three lookups are joined with UNION ALL. The activate and system lookups both use @p0,
        ' the users lookup uses @p1, and zero rows means all three records are gone.
        Assert.Equal(0, Sql("SELECT prodNo FROM activate WHERE prodNo = @p0 UNION ALL SELECT prodNo FROM `system` WHERE prodNo = @p0 " &
                            "UNION ALL SELECT AUserName FROM users WHERE AUserName = @p1", prodNo, user).Rows.Count)
    End Sub

    ' A text typed into a cell of the grid, as the keyboard edits it.
    Private Shared Sub TypeInto(cell As DataGridViewCell, text As String)
        ' TypeInto goes through the grid's editing control, as the keyboard does. BeginEdit(False)
        ' opens the editor without selecting its text. EndEdit commits the text to the cell. A
        ' read-only cell gets no editing control, and the assignment then fails.
        Dim grid As DataGridView = cell.DataGridView
        grid.CurrentCell = cell
        grid.BeginEdit(False)
        grid.EditingControl.Text = text
        grid.EndEdit()
    End Sub

    ' Two users typed into the new row of the empty user list, each saved with Update; the list
    ' shown again holds them, and their notes are stored whole ("&" included).
    <Fact>
    Public Sub UsersAreAddedToTheEmptyListAndSaved()
        ' The two ids are sorted so the grid's listing and the SQL ORDER BY can both be compared
        ' against this order.
        Dim users As String() = {Id(), Id()}.OrderBy(Function(u) u).ToArray
        Dim listed As String = Nothing
        Dim messages = WithManager(Sub(m)
                                       ShowTab(m, "TabPClient")
                                       Click(m, "btnUserList")
                                       Dim grid = Find(Of DataGridView)(m, "dgvDetail")
                                       For Each user In users
                                           ' Typing into the new row's first cell turns it into a
                                           ' real row that stays current. CurrentRow then gives
                                           ' the row to fill in.
                                           TypeInto(grid.Rows(grid.NewRowIndex).Cells(0), user)
                                           Dim row = grid.CurrentRow
                                           TypeInto(row.Cells(1), "pw")
                                           TypeInto(row.Cells(2), "USER")
                                           ' The note contains "&". The SQL check at the end shows
                                           ' it is stored unchanged.
                                           TypeInto(row.Cells(3), "note of R&D " & user)
                                           Find(Of TextBox)(m, "txtUserConfirm").Text = "UPDATE"
                                           Click(m, "btnUserUpdate")
                                       Next
                                       Click(m, "btnUserList")
                                       ' The names are sorted before joining, so the grid's own
                                       ' row order does not affect the comparison.
                                       listed = String.Join(",", grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(0).Value & "").OrderBy(Function(u) u))
                                   End Sub)
        Assert.Equal(String.Join(",", users), listed)
        Assert.Equal(2, messages.Count)
        Assert.All(messages, Sub(message) Assert.Contains("User Updated", message))
        ' Passing the users array fills @p0 and @p1 through the ParamArray. Each result row is
        ' "name,note", in the same order as users.
        Assert.Equal(users.Select(Function(u) u & ",note of R&D " & u), Sql("SELECT CONCAT(AUserName, ',', AUserNote) FROM users WHERE AUserName IN (@p0, @p1) ORDER BY AUserName", users).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString))
    End Sub

    <Fact>
    Public Sub GenerateFillsANewClientSheetThatActivateUpdateStores()
        Dim name As String = Id()
        Dim sysCno As Integer, sheet As Dictionary(Of String, String) = Nothing
        Dim messages = WithManager(Sub(m)
                                       ' dgvSysCno is filled when the form opens. Its seven rows
                                       ' are counted before anything is clicked.
                                       sysCno = Find(Of DataGridView)(m, "dgvSysCno").Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
                                       Find(Of TextBox)(m, "txtClientName").Text = name
                                       Click(m, "btnGenerate")
                                       ' The generated sheet has 16 pairs, against the 18 a stored
                                       ' activate record shows in its detail.
                                       sheet = Pairs(m)
                                       Find(Of TextBox)(m, "txtConfirm").Text = "UPDATE"
                                       Click(m, "btnActivateUpdate")
                                   End Sub)
        Assert.Equal(7, sysCno)
        Assert.Equal(16, sheet.Count)
        ' The generated prodNo starts with the client name, which is an Id. Dispose's prefix
        ' delete on activate.prodNo therefore removes the stored record.
        Assert.StartsWith(name, sheet("prodNo"))
        Assert.Equal(name & ";01;01;TR", sheet("clientId"))
        Assert.Contains("Activate Updated", messages.Single)
        Assert.Equal(name & ";01;01;TR", Sql("SELECT clientId FROM activate WHERE prodNo = @p0", sheet("prodNo")).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub FlagsAreShownCreatedFromARowAndUpdated()
        Dim flagClass As String = Id()
        ' The flag row is keyed by its talderexClass, which Dispose removes by prefix.
        Put("flag", "talderexClass,talderexType,talderexValue,talderexStatus,talderexUClient,talderexUSupport,talderexUAdmin,talderexSupSys",
            flagClass, "TypeA", "ValueA", "ENABLE", "Y", "Y", "N", "S")
        Dim sheet As String() = Nothing, listed As Integer
        Dim messages = WithManager(Sub(m)
                                       ShowTab(m, "tabFlags")
                                       Click(m, "btnFlagShow")
                                       Dim flags = Find(Of DataGridView)(m, "dgvFlag")
                                       Dim row = flags.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("talderexClass").Value = flagClass)
                                       flags.CurrentCell = row.Cells("talderexValue")
                                       ' Double-clicking a flag row turns dgvFlag into a sheet
                                       ' with a Value column. The sheet copies the row's type,
                                       ' value and status and leaves the class and the four
                                       ' remaining fields empty, as the assertion below records.
                                       Raise(flags, "OnCellDoubleClick", New DataGridViewCellEventArgs(row.Cells("talderexValue").ColumnIndex, row.Index))
                                       sheet = flags.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) Convert.ToString(r.Cells("Value").Value)).ToArray
                                       ' Row 0 of the sheet is the class and row 1 the type. The
                                       ' new flag therefore shares the class but has type TypeB.
                                       flags.Rows(0).Cells("Value").Value = flagClass
                                       flags.Rows(1).Cells("Value").Value = "TypeB"
                                       ' The first update has no confirm word and is refused. Only
                                       ' the second one, with "UPDATE", stores the flag.
                                       Click(m, "btnFlagUpdate")
                                       Find(Of TextBox)(m, "txtFlagConfirm").Text = "UPDATE"
                                       Click(m, "btnFlagUpdate")
                                       ' After the update, the grid lists flags again. Two rows
                                       ' carry the class: the original TypeA and the new TypeB,
                                       ' which kept ValueA.
                                       listed = flags.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow AndAlso r.Cells("talderexClass").Value = flagClass)
                                   End Sub)
        Assert.Equal({"", "TypeA", "ValueA", "ENABLE", "", "", "", ""}, sheet)
        Assert.Equal(2, messages.Count)
        Assert.Contains("Invalid Confirmation", messages(0))
        Assert.Contains("Flag Updated", messages(1))
        Assert.Equal(2, listed)
        Assert.Equal("ValueA", Sql("SELECT talderexValue FROM flag WHERE talderexClass = @p0 AND talderexType = 'TypeB'", flagClass).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub LogShowsTheProductsRuns()
        Dim prodNo As String = Id()
        ' The eleven log columns are written in the order the grid is expected to show them.
        Put("log", "autono,prodNo,versionNo,systemPath,systemName,systemType,startDate,endDate,statusFlag,clientId,clientName",
            "1", prodNo, "6.2", "PATH", "NAME", "ST", "2026-01-01", "2026-01-02", "Done", "CL9", "Log Client")
        Dim logged As String() = Nothing
        Dim messages = WithManager(Sub(m)
                                       ShowTab(m, "tabLog")
                                       Find(Of TextBox)(m, "txtLogPId").Text = prodNo
                                       Click(m, "btnLogShow")
                                       logged = Find(Of DataGridView)(m, "dgvLog").Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)).ToArray
                                   End Sub)
        Assert.Empty(messages)
        Assert.Equal({"1", prodNo, "6.2", "PATH", "NAME", "ST", "2026-01-01", "2026-01-02", "Done", "CL9", "Log Client"}, logged)
    End Sub

    ''' <summary>
    ''' Db connects without a default database, so every statement names its schema. It takes no
    ''' parameters. A single call may carry several statements, as the contract cleanup does.
    ''' </summary>
    Private Shared Sub Db(statement As String)
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex;SslMode=None")
            cn.Open()
            Call New MySqlCommand(statement, cn).ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Seventeen table-name suffixes are listed. Download creates each one with the shop's table
    ''' prefix, and "products" must be among them for the row insert.
    ''' </summary>
    Private Shared ReadOnly ShopTables As String() = {"categories", "categories_en_gb", "category_categories", "category_medias", "manufacturer_medias", "manufacturercategories",
                                                      "manufacturercategories_en_gb", "manufacturers", "manufacturers_en_gb", "product_categories", "product_customfields",
                                                      "product_manufacturers", "product_medias", "product_prices", "product_shoppergroups", "products", "products_en_gb"}

    ' A download button clicked with the web shop's tables that it fetches, one with a row (name);
    ' the shop is dropped again when this test made it.
    Private Shared Function Download(button As String, tables As IEnumerable(Of String), name As String) As List(Of String)
        ' The check runs before CREATE, so madeShop is True only when this call creates the shop.
        ' An existing shop is kept.
        Dim madeShop As Boolean = Sql("SHOW DATABASES LIKE 'ipweb_shop'").Rows.Count = 0
        Db("CREATE DATABASE IF NOT EXISTS ipweb_shop")
        Try
            For Each table In tables
                ' Each table gets only an id and a name column. IF NOT EXISTS leaves tables that
                ' already exist as they are.
                Db("CREATE TABLE IF NOT EXISTS ipweb_shop.jml01_virtuemart_" & table & " (id INT PRIMARY KEY, name VARCHAR(50))")
            Next
            ' REPLACE on id 1 overwrites any earlier row 1. The dump then holds this test's name.
            ' An Id has only letters and digits, so the quoted literal needs no escaping.
            Db("REPLACE INTO ipweb_shop.jml01_virtuemart_products VALUES (1, '" & name & "')")
            ' The button is clicked while the tables exist. The Finally runs only after the form
            ' has closed.
            Return WithManager(Sub(m) Click(m, button))
        Finally
            If madeShop Then Db("DROP DATABASE ipweb_shop")
        End Try
    End Function

    <Fact>
    Public Sub DownloadLocalhostRunsTheShopDumpIntoMySQL()
        Dim name As String = Id()
        Dim messages = Download("Button1", ShopTables, name)
        ' A single message containing "Over!" is expected. The local download folder's products
        ' dump must contain the name written by Download.
        Assert.Contains("Over!", messages.Single)
        Assert.Contains(name, File.ReadAllText("/var/lib/ipsupport/localhost/ipdatasync/downloadClient/jml01_virtuemart_products.sql"))
        ' After the run, the program's dictionary holds "0 / 1" under statusString.
        Assert.Equal("0 / 1", renriZaVariables.galreniaDictionary("statusString"))
    End Sub

    ' Download Web fetches the shop's dump, orders too, with the web server's credentials into the
    ' folder of the settings' IPWEB SystemPath.
    <Fact>
    Public Sub DownloadWebFetchesTheShopDumpIntoTheWebFolder()
        Dim name As String = Id()
        ' Six order tables are added to the 17 shop tables, for 23 in all.
        Dim messages = Download("Button2", ShopTables.Concat({"order_calc_rules", "order_histories", "order_items", "order_userinfos", "orders", "orderstates"}), name)
        Assert.Contains("Over!", messages.Single)
        Assert.Contains(name, File.ReadAllText("/var/lib/ipsupport/ipweb/ipdatasync/downloadClient/jml01_virtuemart_products.sql"))
    End Sub

    <Fact>
    Public Sub UploadWebPostsTheUploadFolderToTheWebServer()
        Dim folder As String = "/var/lib/ipsupport/ipweb/ipdatasync/uploadClient"
        Dim fileName As String = Id() & ".sql"
        ' The file is written into the folder the program uploads from. It is expected to arrive
        ' byte for byte in the uploadServer folder under StandinData.
        File.WriteAllText(Path.Combine(folder, fileName), "SELECT 1;" & vbLf)
        Try
            Dim messages = WithManager(Sub(m) Click(m, "Button5"))
            Assert.Contains("Over!", messages.Single)
            Assert.Equal("SELECT 1;" & vbLf, File.ReadAllText(Path.Combine(StandinData, "ipdatasync", "uploadServer", fileName)))
        Finally
            ' Only the local copy is deleted. The uploaded file under StandinData stays.
            File.Delete(Path.Combine(folder, fileName))
        End Try
    End Sub

    <Fact>
    Public Sub ContractPushRefusesDuplicatesThenRestoresTheContractsOnTheServer()
        Dim grano As String = Id()
        ' madeTables is True only when the srv_01_ctv table did not exist yet. Only then does the
        ' Finally drop the tables.
        Dim madeTables As Boolean = Sql("SHOW TABLES FROM srv_01_ctv LIKE 'ctv_j7_contract_mst'").Rows.Count = 0
        ' The defaults fill every column the inserts leave out. Both rows get mautono 1, since no
        ' value is given.
        Db("CREATE TABLE IF NOT EXISTS srv_01_ctv.ctv_j7_contract_mst (mautono INT NOT NULL DEFAULT 1, mtno VARCHAR(15) NOT NULL, mdate DATE NOT NULL, " &
           "mgrano VARCHAR(20) NOT NULL DEFAULT '', mcode VARCHAR(12) NOT NULL DEFAULT '', mname VARCHAR(100) NOT NULL DEFAULT '', mcompany VARCHAR(100) NOT NULL DEFAULT '', " &
           "mstdate DATE NOT NULL DEFAULT '2000-01-01', meddate DATE NOT NULL DEFAULT '2000-01-01', mpost VARCHAR(6) NOT NULL DEFAULT 'Post', mstat VARCHAR(6) NOT NULL DEFAULT 'Active')")
        ' The web_01_ctv table copies the srv_01_ctv table's definition, so the push has a target
        ' with the same columns.
        Db("CREATE TABLE IF NOT EXISTS web_01_ctv.ctv_j7_contract_mst LIKE srv_01_ctv.ctv_j7_contract_mst")
        ' The two contracts share mgrano and differ only in mtno: 'J750-A' or 'J750-B' plus the
        ' six hex digits after "FM". That is 12 characters, within VARCHAR(15). The doubled quote
        ' stores the name O'Brien.
        Db("INSERT INTO srv_01_ctv.ctv_j7_contract_mst (mtno, mdate, mgrano, mcode, mname, mcompany) VALUES " &
           "('J750-A" & grano.Substring(2, 6) & "', '2026-01-05', '" & grano & "', 'C1', 'Client O''Brien', 'Company A'), ('J750-B" & grano.Substring(2, 6) & "', '2026-02-05', '" & grano & "', 'C1', 'Client O''Brien', 'Company A')")
        Dim listed As Integer
        Try
            Dim messages = WithManager(Sub(m)
                                           ShowTab(m, "tabContract")
                                           ' Fetch lists both contracts. The first push is refused
                                           ' with the duplicates message.
                                           Click(m, "btnContractFetch")
                                           listed = Find(Of DataGridView)(m, "dgvContract").Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow AndAlso Convert.ToString(r.Cells("mgrano").Value) = grano)
                                           Click(m, "btnContractPush")
                                           ' Deleting the B contract leaves one. The second fetch
                                           ' and push then complete.
                                           Db("DELETE FROM srv_01_ctv.ctv_j7_contract_mst WHERE mtno = 'J750-B" & grano.Substring(2, 6) & "'")
                                           Click(m, "btnContractFetch")
                                           Click(m, "btnContractPush")
                                       End Sub)
            Assert.Equal(2, listed)
            Assert.Equal(2, messages.Count)
            Assert.Contains("Duplicates Probably Exist. Please Verify!", messages(0))
            Assert.Contains("Completed", messages(1))
            Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex;SslMode=None")
                cn.Open()
                ' The name read back from web_01_ctv shows the apostrophe survived the push.
                Assert.Equal("Client O'Brien", New MySqlCommand("SELECT mname FROM web_01_ctv.ctv_j7_contract_mst WHERE mgrano = '" & grano & "'", cn).ExecuteScalar)
            End Using
            ' The pushed script is kept in the program's own server folder.
            Assert.Contains(grano, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "server", "ipdatasync", "uploadClient", "ctv_j7_contract_mst.sql")))
        Finally
            ' Both deletes go in one Db call and remove this test's rows from both schemas,
            ' whatever the assertions did.
            Db("DELETE FROM srv_01_ctv.ctv_j7_contract_mst WHERE mgrano = '" & grano & "'; DELETE FROM web_01_ctv.ctv_j7_contract_mst WHERE mgrano = '" & grano & "'")
            If madeTables Then Db("DROP TABLE srv_01_ctv.ctv_j7_contract_mst, web_01_ctv.ctv_j7_contract_mst")
        End Try
    End Sub

End Class
