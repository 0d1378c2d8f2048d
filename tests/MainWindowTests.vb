''' <summary>
''' The main window's jobs, through the window as the program builds it after the login.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub EachModuleMenuKeyOpensItsFormInATab()
        Dim opened As New List(Of String)
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 PassedActivation()
                                 For Each key As String In {"9620", "9621", "9622", "9623", "9624", "9625", "9626", "60"}
                                     Dim moduleForm As Form = ClickMenu(window, key)
                                     opened.Add(moduleForm.GetType.FullName)
                                     moduleForm.Close()
                                 Next
                                 window.Dispose()
                             End Sub)
        Assert.Empty(messages)
        Assert.Equal({"valmeLix.talderexDBUpdate", "valmeLix.dbSyncTool", "valmeLix.talderexDBCompare", "vallaDex.galreniaFileManager",
                      "vallaDex.settingsPanel", "vallaDex.galreniaActivate", "vallaDex.galreniaServiceCentre", "valmeLix.talderexSetup"}, opened)
    End Sub

    ' A key pressed on a control, as the keyboard raises KeyDown.
    Private Sub PressKey(target As Control, key As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {New KeyEventArgs(key)})
    End Sub

    Private Function Scalar(sql As String, ParamArray values() As String) As String
        Using cnn As New MySql.Data.MySqlClient.MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex")
            cnn.Open()
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, cnn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return If(cmd.ExecuteScalar, "").ToString
        End Using
    End Function

    Private Function HasMenu(window As talderexMdiParent, key As String) As Boolean
        Try
            Return MenuItem(window, key) IsNot Nothing
        Catch ex As InvalidOperationException
            Return False
        End Try
    End Function

    Private Sub ExitEditor(window As talderexMdiParent)
        CType(Find(Of ToolStrip)(window.optionlist1, "toolStrip1").Items("tsbExit"), ToolStripButton).PerformClick()
    End Sub

    <Fact>
    Public Sub SettingsEditorTogglesASettingAndSavesItToTheDatabase()
        Dim description As String = Nothing, before As String = Nothing, shown As String = Nothing
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 MenuItem(window, "0034").PerformClick()
                                 Dim grid = Find(Of DataGridView)(window.optionlist1, "dgvCurrent")
                                 description = grid.Rows(0).Cells("flddescription").Value
                                 before = grid.Rows(0).Cells("fldvalue").Value
                                 PressKey(grid, Keys.Enter)
                                 shown = grid.Rows(0).Cells("fldvalue").Value
                                 ExitEditor(window)
                                 window.Dispose()
                             End Sub)
        Dim saved As String = Scalar("SELECT fldvalue FROM srv_01_def.def_0000_defaults WHERE fldgroup = '0034' AND flddescription = @p0", description)
        Scalar("UPDATE srv_01_def.def_0000_defaults SET fldvalue = @p1 WHERE fldgroup = '0034' AND flddescription = @p0", description, before)
        Assert.Empty(messages)
        Assert.Equal(If(before = "ENABLE", "DISABLE", "ENABLE"), shown)
        Assert.Equal(shown, saved)
    End Sub

    <Fact>
    Public Sub LoginRefusesAPasswordOfAnotherUser()
        Dim shown As String = Nothing
        Dim messages = RunUi(Sub()
                                 Dim login As New talderexMessage(New Object() {"Login", ""})
                                 login.Show()
                                 Find(Of TextBox)(login, "txtUserId").Text = "Supervisor"
                                 Find(Of TextBox)(login, "txtPassword").Text = "admin"
                                 Find(Of Button)(login, "btnOk").PerformClick()
                                 shown = Find(Of Label)(login, "lblMessage").Text
                                 Assert.NotEqual(DialogResult.Yes, login.DialogResult)
                                 login.Dispose()
                             End Sub)
        Assert.Equal("UserId and Password do not match", shown)
    End Sub

    <Fact>
    Public Sub ReportIsViewedInTheFormOrPrinted()
        Dim report As String = Path.Combine(Path.GetTempPath, "mainwindow_report.rpt")
        File.WriteAllText(report, "report")
        Dim data As New DataSet
        Dim viewed, printed, missing As Boolean, viewer As Control = Nothing, closeButton As Boolean
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
                                 Dim moduleForm As Form = ClickMenu(window, "9620")
                                 viewed = window.talderexReportDisplay(report, data, moduleForm)
                                 viewer = moduleForm.Controls.OfType(Of CrystalDecisions.Windows.Forms.CrystalReportViewer).Single
                                 closeButton = viewer.Controls.OfType(Of ToolStrip).Single.Items.Cast(Of ToolStripItem).Any(Function(i) i.Text = "Close")
                                 printed = window.talderexReportDisplay(report, data, moduleForm, Nothing, False)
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
                                 window.externalCallForm("9621", "record 7")
                                 Dim moduleForm = CType(Find(Of TabControl)(window, "TabForms").SelectedTab.Tag, Form)
                                 opened = moduleForm.GetType.FullName
                                 tabsBefore = Find(Of TabControl)(window, "TabForms").TabPages.Count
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
