Imports MySql.Data.MySqlClient

''' <summary>
''' valmeLix.talderexDBUpdate (menu key 9620), part 2: the script generators, the script folder
''' run, the encrypted backup and restore, and the Data Operations workbench, run from the open
''' form against MariaDB. The generators script the schemas of the company, so each test names a
''' company of its own (galreniaDictionary companyId) whose schema and tables it makes and drops.
''' </summary>
Public Class DbUpdateScriptTests

    Private Shared Function Sql(text As String) As Object
        Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex")
            cn.Open()
            Return New MySqlCommand(text, cn).ExecuteScalar()
        End Using
    End Function

    Private Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath, "dbscript-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' The console open on a company of the test's own: its def schema (srv_<company>_def) made
    ' from the given statements, dropped at the end.
    Private Shared Function WithCompany(tables As String, action As Action(Of Form, String), ParamArray answers() As String) As List(Of String)
        Dim company As String = "z" & Guid.NewGuid.ToString("N").Substring(0, 7)
        Dim schema As String = "srv_" & company & "_def"
        Sql("CREATE SCHEMA `" & schema & "`")
        Try
            Using cn As New MySqlConnection("Server=127.0.0.1;Uid=talderex;Pwd=talderex;Database=" & schema)
                cn.Open()
                Call New MySqlCommand(tables, cn).ExecuteNonQuery()
            End Using
            Return RunUi(Sub()
                             Dim window As talderexMdiParent = MainWindow.Open()
                             Dim console As Form = ClickMenu(window, "9620")
                             Dim ownCompany As String = renriZaVariables.galreniaDictionary("companyId")
                             renriZaVariables.galreniaDictionary("companyId") = company
                             Try
                                 action(console, schema)
                             Finally
                                 renriZaVariables.galreniaDictionary("companyId") = ownCompany
                                 console.Close()
                                 window.Dispose()
                             End Try
                         End Sub, answers)
        Finally
            Sql("DROP SCHEMA IF EXISTS `" & schema & "`")
        End Try
    End Function

    Private Shared Sub Click(console As Form, link As String)
        ClickLink(Find(Of LinkLabel)(console, link))
    End Sub

    ' Select Script Folder to Execute: ticks the files whose names end so, then CONFIRM.
    Private Shared Sub RunScripts(console As Form, fileEnd As String)
        Click(console, "lnklblExecuteScript_Font_7")
        For Each row As DataGridViewRow In Find(Of DataGridView)(console, "dgvTable").Rows
            row.Cells("chkBoxT").Value = CStr(row.Cells("fileName").Value).EndsWith(fileEnd)
        Next
        Find(Of TextBox)(console, "txtConfirm").Text = "CONFIRM"
        Click(console, "lnklblProceed")
    End Sub

    <Fact>
    Public Sub AutonoScriptRunsFromTheScriptFolder()
        Dim folder As String = NewFolder()
        Dim numbers As Object = Nothing, left As String() = Nothing
        Dim messages = WithCompany("CREATE TABLE t3_01_auto (fldid VARCHAR(10) PRIMARY KEY, mautono INT UNSIGNED NOT NULL DEFAULT 0)",
                                   Sub(console, schema)
                                       Click(console, "lnklblAutono_Font_7")
                                       Assert.True(File.Exists(Path.Combine(folder, schema & "_trigger_autono.sql")))
                                       RunScripts(console, schema & "_trigger_autono.sql")
                                       left = Directory.GetFiles(folder)
                                       Sql("INSERT INTO `" & schema & "`.t3_01_auto (fldid) VALUES ('a'), ('b')")
                                       numbers = Sql("SELECT GROUP_CONCAT(mautono ORDER BY fldid) FROM `" & schema & "`.t3_01_auto")
                                   End Sub, folder, folder)
        Assert.Empty(messages)
        Assert.Equal("1,2", numbers)
        ' The ticked file ran and was deleted; the talderex schema's script was not ticked and stays.
        Assert.Equal({"srv_talderex_6500_trigger_autono.sql"}, left.Select(Function(f) Path.GetFileName(f)).ToArray)
    End Sub

End Class
