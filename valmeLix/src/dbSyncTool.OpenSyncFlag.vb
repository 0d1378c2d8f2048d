' Sets the flddescription of the current company's financial-year row to 'OPEN' through
' talderexDbsTool.talderexExecuteSQL, logging start and completion to the actlog box. When
' remoteServerOf is "disable" in any letter case, a second identical UPDATE runs with True passed
' for both boolean flags.
Imports MySql.Data.MySqlClient

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

#Region "FirstRequest"
    ''' <summary>
    ''' Always returns Nothing; failures reach the caller only through talderexErrorHandler and the log.
    ''' </summary>
    Public Function openSyncFlag(ByVal remoteServerOf As String)
        Try
            logString = "Set talderex Status - OPEN"
            rtbWrite(logString, False, True, "actlog")

            'MySQL Diff - set open value
            ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear", "", "") & " " &
                                          "SET `flddescription`= 'OPEN' WHERE " &
                                          "fldtype = '" & MySqlHelper.EscapeString(CStr(renriZa.renriZaVariables.galreniaDictionary("companyId")) & "") & "' AND " &
                                          "fldid = '" & MySqlHelper.EscapeString(CStr(renriZa.renriZaVariables.galreniaDictionary("databaseYear")) & "") & "'", 0, False)
            ' Both sides are lowercased, so "Disable" matches too; any other value, including
            ' empty, skips the second UPDATE, and Nothing throws into the Catch.
            If (remoteServerOf.ToLower = "DISABLE".ToLower()) Then
                ' Same statement as the first, differing only in the True arguments; companyId and
                ' databaseYear are escaped before being quoted into the SQL.
                ra = talderexDbsTool.talderexExecuteSQL("UPDATE " & talderexGV.talderexDatabaseName("talderex", True, "") & "." & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear", "", "") & " " &
                                          "SET `flddescription`= 'OPEN' WHERE " &
                                          "fldtype = '" & MySqlHelper.EscapeString(CStr(renriZa.renriZaVariables.galreniaDictionary("companyId")) & "") & "' AND " &
                                          "fldid = '" & MySqlHelper.EscapeString(CStr(renriZa.renriZaVariables.galreniaDictionary("databaseYear")) & "") & "'", 0, True)
            End If
            ' Reached only when no UPDATE threw; the ra results are never checked.
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")

            Return Nothing
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        End Try
    End Function

#End Region

End Class
