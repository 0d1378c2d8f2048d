''' <summary>
''' The main window's jobs, through the window as the program builds it after the login.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub EachModuleMenuKeyOpensItsFormInATab()
        Dim opened As New List(Of String)
        Dim messages = RunUi(Sub()
                                 Dim window As talderexMdiParent = MainWindow.Open()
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

End Class
