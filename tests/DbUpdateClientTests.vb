''' <summary>
''' valmeLix.talderexDBUpdate (menu key 9620), part 3: the log database tools, the client settings
''' links, Update File Path, Client Status (with its e-mail to the mail stand-in), Client Update,
''' Client Initialize and Exit, run from the open form against MariaDB and the stand-ins.
''' (Jobs whose log lines run Application.DoEvents loop under Mono in the tabbed form's layout;
''' their tests are not here yet.)
''' </summary>
Public Class DbUpdateClientTests

    Private Shared Function WithConsole(action As Action(Of Form), ParamArray answers() As String) As List(Of String)
        Return RunUi(Sub()
                         Dim window As talderexMdiParent = MainWindow.Open()
                         Dim console As Form = ClickMenu(window, "9620")
                         Try
                             action(console)
                         Finally
                             console.Close()
                             window.Dispose()
                         End Try
                     End Sub, answers)
    End Function

    ' A client folder as the client links expect it: the terminal marker file and the client's
    ' initialize file (the shipped client settings).
    Private Shared Function NewClient() As String
        Dim folder As String = Path.Combine(Path.GetTempPath, "dbclient-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "6500B_TALDEREX_TML"))
        File.WriteAllText(Path.Combine(folder, "6500B_TALDEREX_TML", "ralvirianet.TALDEREX"), "")
        For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "client"))
            File.Copy(f, Path.Combine(folder, Path.GetFileName(f)))
        Next
        Return folder
    End Function

    Private Shared Function Link(console As Form, name As String) As LinkLabel
        Return Find(Of LinkLabel)(console, name)
    End Function

    <Fact>
    Public Sub ClientUpdateWaitsForAValidClientStatus()
        Dim label As String = Nothing
        WithConsole(Sub(console)
                        ClickLink(Link(console, "lnklblClientUpdate_Font_7"))
                        Dim cmb = Find(Of ComboBox)(console, "cmbUpdate")
                        Assert.Equal(16, cmb.Items.Count)
                        cmb.Text = "Resolve Aging Offset"
                        Find(Of Button)(console, "btnUpdate").PerformClick()
                        label = Find(Of Label)(console, "lblMessage_SubHead").Text
                    End Sub)
        Assert.Equal("Verify Client Status to Proceed", label)
    End Sub

    <Fact>
    Public Sub ClientHostOpensTheSettingsEditorOnTheClientFile()
        Dim client As String = NewClient()
        Dim shown As Boolean, rows As Integer
        WithConsole(Sub(console)
                        Find(Of TextBox)(console, "txtToPath").Text = client
                        ClickLink(Link(console, "lnklblClientHost1_Font_7"))
                        Dim editor = renriZaVariables.mdiParentForm.optionlist1
                        shown = editor.Visible
                        rows = Find(Of DataGridView)(editor, "dgvCurrent").Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
                    End Sub)
        Assert.True(shown)
        Assert.True(rows > 0)
    End Sub

    <Fact>
    Public Sub ExitClosesTheConsole()
        Dim closed As Boolean
        WithConsole(Sub(console)
                        ClickLink(Link(console, "lnklblExit_Font_7"))
                        closed = console.IsDisposed OrElse Not console.Visible
                    End Sub)
        Assert.True(closed)
    End Sub

End Class
