
''' <summary>
''' The shared library calls that every part rests on: settings files, list lookups, database
''' names and the database tools against MariaDB.
''' </summary>
Public Class LibraryTests

    ''' <summary>
    ''' Builds one settings record; the type field is empty unless given.
    ''' </summary>
    Private Shared Function Rec(grp As String, id As String, desc As String, value As String, Optional type As String = "") As talderexRAFiles
        Return New talderexRAFiles With {.fldGroup = grp, .fldId = id, .fldDescription = desc, .fldValue = value, .fldType = type}
    End Function

    <Theory>
    <InlineData("talderex")>
    <InlineData("xml")>
    Public Sub SettingsFileWrittenThenReadGivesTheRecordsBack(ext As String)
        ' Each run gets a fresh temporary folder (a GUID in "N" form, with no hyphens), so the two
        ' theory cases and repeated runs never share a file.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "lib" & Guid.NewGuid.ToString("N"))
        Dim fileOf As String = renriZaVariables.talderexFileName("custom", 2, 2, ext, folder)
        ' The value holds "&" and "<", so the XML form must escape them on writing and restore
        ' them on reading for the assert at 24 to pass.
        talderexRAFiles.talderexStreamWrite(fileOf, New List(Of talderexRAFiles) From {Rec("0012", "Name", "Company Name", "Acme & Co <1>", "T")})

        Dim back As List(Of talderexRAFiles) = talderexRAFiles.talderexStreamRead(fileOf)

        Assert.Equal("customT2." & ext, Path.GetFileName(fileOf))
        Assert.Equal("Acme & Co <1>", back.Single.fldValue)
        Assert.Equal("T", back.Single.fldType)
        Dim fileText As String = File.ReadAllText(fileOf, System.Text.Encoding.GetEncoding(28591))
        ' The binary form holds each field encrypted, the XML form plain.
        Assert.Equal(ext = "xml", fileText.Contains("Company Name"))
    End Sub

    <Fact>
    Public Sub CryptIsDeterministicAndReversible()
        ' The same key gives the same ciphertext, and a different key gives a different one. A
        ' non-ASCII character must survive the round trip.
        Dim crypt As New talderexCrypt("key one")
        Assert.Equal(crypt.EncryptData("User"), New talderexCrypt("key one").EncryptData("User"))
        Assert.NotEqual(crypt.EncryptData("User"), New talderexCrypt("key two").EncryptData("User"))
        Assert.Equal("pässword", crypt.DecryptData(crypt.EncryptData("pässword")))
    End Sub

    <Fact>
    Public Sub ListObjectSelectsRemovesAndUpdates()
        Dim list As New List(Of talderexRAFiles) From {Rec("URL", "ControlPanel", "ControlFolder", "http://a"),
                                                      Rec("URL", "FixTool", "FixFolder", "http://b"),
                                                      Rec("0000", "Internal", "CKValue", "k", "X")}
        ' An empty argument matches anything; the first match answers.
        Assert.Equal("http://b", renriZaVariables.talderexListObject(list, "=", "Value", "URL", "FixTool", "", "", ""))
        ' Trailing criteria left out default to empty, so here the group is empty and only the id
        ' "FixTool" has to match.
        Assert.Equal("FixFolder", renriZaVariables.talderexListObject(list, "=", "Description", "", "FixTool"))
        ' The "List" field returns every matching record as a list rather than one field's text.
        ' Here the two URL records match.
        Assert.Equal(2, CType(renriZaVariables.talderexListObject(list, "=", "List", "URL"), List(Of talderexRAFiles)).Count)
        Assert.Equal("X", renriZaVariables.talderexListObject(list, "=", "Type", "0000"))
        ' No match under "List" gives an empty list, not Nothing.
        Assert.Empty(CType(renriZaVariables.talderexListObject(list, "=", "List", "none"), List(Of talderexRAFiles)))
        ' Group matching is case-sensitive: "url" finds nothing, and a field request with no match
        ' answers "".
        Assert.Equal("", renriZaVariables.talderexListObject(list, "=", "Value", "url", "FixTool"))

        ' With "+", the text after ";" is written into the named field of the first match, and the
        ' new value comes back.
        Assert.Equal("http://c", renriZaVariables.talderexListObject(list, "+", "Value;http://c", "URL", "ControlPanel", "", "", ""))
        ' The record inside the caller's list is changed in place.
        Assert.Equal("http://c", list(0).fldValue)
        Assert.Equal("", renriZaVariables.talderexListObject(list, "+", "Description;x", "none"))

        ' With "-", every match is removed and the count of removed records comes back. Only the
        ' "0000" record stays.
        Assert.Equal(2, renriZaVariables.talderexListObject(list, "-", "List", "URL", "", "", "", ""))
        Assert.Equal("0000", list.Single.fldGroup)
    End Sub

    <Fact>
    Public Sub DatabaseNamesFollowTheModulePrefix()
        ' The names below depend on the test database settings, so these must be loaded first.
        TestSettings.UseTestDatabase()
        Assert.Equal("srv_01_def", renriZaVariables.talderexDatabaseName("def"))
        Assert.Equal("srv_talderex_6500", renriZaVariables.talderexDatabaseName("talderex", False, ""))
        Assert.Equal("srv_lsync_tables", renriZaVariables.talderexDatabaseName("lsync", False, ""))
        Assert.Equal("web_01_def", renriZaVariables.talderexDatabaseName("def", True, ""))
        ' Only the part before the first underscore, "prd", is passed, giving the plain "srv_01_"
        ' form.
        Assert.Equal("srv_01_prd", renriZaVariables.talderexDatabaseName("prd_05_product".Split("_")(0)))
    End Sub

    <Fact>
    Public Sub DatabaseToolsExecuteQueryAndList()
        TestSettings.UseTestDatabase()
        Dim tools As New talderexDatabaseTools
        Dim table As String = renriZaVariables.talderexDatabaseName("tmp") & ".lib_test"
        ' The return value is the count of affected rows, as 80 shows; these setup results are not
        ' checked.
        Dim done As Integer = tools.talderexExecuteSQL("CREATE DATABASE IF NOT EXISTS " & renriZaVariables.talderexDatabaseName("tmp"))
        done = tools.talderexExecuteSQL("DROP TABLE IF EXISTS " & table)
        done = tools.talderexExecuteSQL("CREATE TABLE " & table & " (fldid VARCHAR(10), fldvalue INT)")

        Try
            Assert.Equal(2, tools.talderexExecuteSQL("INSERT INTO " & table & " VALUES ('a', 1), ('b', 2)"))
            ' The scalar comes back as an object, so CInt converts the sum 1 + 2.
            Assert.Equal(3, CInt(tools.talderexScalarQueryValue("SELECT SUM(fldvalue) FROM " & table)))
            Dim rows As DataTable = tools.GetListTable("SELECT fldid FROM " & table & " ORDER BY fldid")
            Assert.Equal({"a", "b"}, rows.AsEnumerable.Select(Function(r) r("fldid").ToString).ToArray)
        Finally
            ' Runs even when an assert fails, so the next run starts without the table.
            done = tools.talderexExecuteSQL("DROP TABLE " & table)
        End Try
    End Sub

End Class
