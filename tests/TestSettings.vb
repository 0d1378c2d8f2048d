
''' <summary>
''' The shared settings that the tests give the library: the database host of the shipped
''' settings (MariaDB on this machine, user talderex).
''' </summary>
Public Module TestSettings

    Public Function InitializeList() As List(Of talderexRAFiles)
        Dim list As New List(Of talderexRAFiles)
        For Each hostGroup As String In {"talderexDbsHost", "databaseHost"}
            For Each pair As String() In {({"talderexServerHost", "127.0.0.1"}), ({"talderexServerPort", "3306"}), ({"talderexDbsUser", "talderex"}),
                                         ({"talderexDbsPassword", "talderex"}), ({"talderexDbsPrefix", If(hostGroup = "talderexDbsHost", "srv", "web")})}
                list.Add(New talderexRAFiles With {.fldGroup = hostGroup, .fldType = "", .fldId = pair(0), .fldDescription = "", .fldValue = pair(1)})
            Next
        Next
        Return list
    End Function

    Public Sub UseTestDatabase()
        Call New renriZaVariables().galreniaDictionaryAdd()
        renriZaVariables.galreniaDictionary("companyId") = "01"
        renriZaVariables.mlistInitialize = InitializeList()
    End Sub

End Module
