''' <summary>
''' The defaults jobs that galreniaToolsMethods wraps for the main window's menus (9605 terminal,
''' 9606 client, 0038 set defaults, and the settings step of Update Database I). Each writes the
''' rows that are missing and keeps the ones already stored, as talderexDBUpdate's seeds do. A
''' failed step throws, so the wrapper returns False.
''' </summary>
Public Class applicationUtilities

    Dim talderexGV As New renriZa.renriZaVariables

    ''' <summary>
    ''' This terminal's row of the terminal table, as the settings editor reads (optionlist group
    ''' 0010: fldgroup = counterNo, fldid = productId) and writes it (fldtype = edition,
    ''' flddescription = company id).
    ''' </summary>
    Public Sub _talderexTerminalDefaults()
        Dim dict As Dictionary(Of String, String) = renriZa.renriZaVariables.galreniaDictionary
        insertMissing(tableOf("0010", "Company", "TableTerminal"), "fldgroup = @fldgroup AND fldid = @fldid",
                      dict("counterNo"), dict("versionName"), dict("productId"), dict("companyId"), dict("companyName"))
    End Sub

    ''' <summary>
    ''' The client's company row of the company table, as talderexDBUpdate.talderex_structure seeds
    ''' it: fldgroup = edition, fldtype Options, fldid = company id, flddescription = product id.
    ''' </summary>
    Public Sub _talderexClientDefaults()
        Dim dict As Dictionary(Of String, String) = renriZa.renriZaVariables.galreniaDictionary
        insertMissing(tableOf("0010", "Company", "TableCompany"), "fldid = @fldid",
                      dict("versionName"), "Options", dict("companyId"), dict("productId"), dict("companyName"))
    End Sub

    ''' <summary>
    ''' Every settings group's default rows of the custom settings list (what the settings editor's
    ''' Load Defaults shows) into that group's TableDefaults table, then defaultTbl reloaded as the
    ''' main window loads it.
    ''' </summary>
    Public Sub _talderexDefaultSet()
        For Each rec As renriZa.talderexRAFiles In renriZa.renriZaVariables.mlistCustom
            Dim tableName As String = tableOf(rec.fldGroup, "", "TableDefaults")
            If tableName.Length = 0 Then Continue For
            insertMissing(tableName, "fldgroup = @fldgroup AND fldid = @fldid AND flddescription = @flddescription",
                          rec.fldGroup, rec.fldType, rec.fldId, rec.fldDescription, rec.fldValue)
        Next
        renriZa.renriZaVariables.defaultTbl = New renriZa.talderexDatabaseTools().GetListTable("SELECT * FROM " & tableOf("0014", "", "TableDefaults") & " ORDER BY NULL", 1, False)
    End Sub

    'A registry table of dlistInfoplus with its database, or "" when the group has none
    Private Function tableOf(ByVal groupOf As String, ByVal idOf As String, ByVal keyOf As String) As String
        Dim tableName As String = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", groupOf, idOf, keyOf, "", "")) & ""
        If tableName.Length = 0 Then Return String.Empty
        Return "`" & renriZa.renriZaVariables.talderexDatabaseName(tableName.Split("_"c)(0), False, "") & "`.`" & tableName & "`"
    End Function

    'Inserts the row unless one matching whereOf is already there
    Private Sub insertMissing(ByVal tableName As String, ByVal whereOf As String, ByVal fldgroup As String, ByVal fldtype As String,
                              ByVal fldid As String, ByVal flddescription As String, ByVal fldvalue As String)
        Using dbc As MySql.Data.MySqlClient.MySqlConnection = renriZa.renriZaVariables.talderexDbsConnection(False)
            dbc.Open()
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand("SELECT COUNT(*) FROM " & tableName & " WHERE " & whereOf, dbc)
            cmd.Parameters.AddWithValue("@fldgroup", fldgroup)
            cmd.Parameters.AddWithValue("@fldtype", fldtype)
            cmd.Parameters.AddWithValue("@fldid", fldid)
            cmd.Parameters.AddWithValue("@flddescription", flddescription)
            cmd.Parameters.AddWithValue("@fldvalue", fldvalue)
            If CInt(cmd.ExecuteScalar()) > 0 Then Exit Sub
            cmd.CommandText = "INSERT INTO " & tableName & " (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) " &
                              "VALUES (@fldgroup, @fldtype, @fldid, @flddescription, @fldvalue)"
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Class
