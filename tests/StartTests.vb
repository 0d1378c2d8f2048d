''' <summary>
''' The program's start: SplashSupport on the shipped settings, the support-status check, the
''' update-key check, and the login behind them.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartLoadsTheShippedSettingsAndShowsThePathPanel()
        Dim panelShown As Boolean
        Dim messages = RunUi(Sub()
                                 ' Building the splash runs the start; the Visible flag of the
                                 ' path setup panel is read before Dispose.
                                 Dim splash As New IPSupport.SplashSupport()
                                 panelShown = Find(Of Panel)(splash, "pnlPathSetup").Visible
                                 splash.Dispose()
                             End Sub)
        Assert.Empty(messages)
        Assert.True(panelShown)
        ' These lookups come after RunUi because they read the lists the start loads; key 6516
        ' must give valmeLix.dll.
        Assert.Equal("valmeLix.dll", renriZaVariables.talderexListObject(renriZaVariables.dlistVersion, "=", "Value", "6516", "", "AssemblyFileName"))
        ' The start rewrites the initialize settings for the folder it runs from.
        Assert.Equal(Application.StartupPath, renriZaVariables.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "RootPath"))
    End Sub

    <Fact>
    Public Sub SupportStatusCheckIsRefused()
        ' The splash is built and disposed only to run the start, which loads the settings lists
        ' used below.
        RunUi(Sub() Call New IPSupport.SplashSupport().Dispose())
        Dim talderexGV As New renriZaVariables
        ' The instance's default property gives a Type for 6517 and "fixsupport"; fixStatus is
        ' then called through reflection on a new instance of it.
        Dim fixsupport As Type = talderexGV("6517", "fixsupport")

        Dim status = CType(fixsupport.GetMethod("fixStatus").Invoke(Activator.CreateInstance(fixsupport),
                           {"ipnsupport", "6.2.24.05.25", renriZaVariables.dlistVersion, "any key"}), Tuple(Of Boolean, String))

        Assert.False(status.Item1)
        Assert.Equal("Status Refused", status.Item2)
        ' A refused status must leave fixdetTable with no rows.
        Assert.Empty(renriZaVariables.fixdetTable.Rows)
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("0000-WRONG")>
    Public Sub UpdateKeyCheckRefusesAWrongOrEmptyKey(key As String)
        Dim result As String = Nothing
        RunUi(Sub()
                  Dim splash As New IPSupport.SplashSupport()
                  PassedStatusCheck(splash, "SUPPORT")
                  ' Cleared first, so the Null check shows that the refused key opened no main
                  ' window.
                  renriZaVariables.mdiParentForm = Nothing
                  Find(Of TextBox)(splash, "txtProdNo").Text = "P152090001"
                  Find(Of TextBox)(splash, "txtUpdateKey").Text = key
                  Find(Of Button)(splash, "btnSubmit").PerformClick()
                  result = Find(Of Label)(splash, "lblResult").Text
                  splash.Dispose()
              End Sub)
        Assert.Equal("Invalid Key, Please Try Again!", result)
        Assert.Null(renriZaVariables.mdiParentForm)
    End Sub

    <Fact>
    Public Sub LoginBehindTheChecksOpensTheMainWindowForTheSupportUser()
        Dim opened As Boolean
        Dim messages = RunUi(Sub()
                  Dim splash As New IPSupport.SplashSupport()
                  ' Once the checks pass as ADMIN, btnSubmit alone must open and show the main
                  ' window and set userId to Administrator.
                  PassedStatusCheck(splash, "ADMIN")
                  Find(Of Button)(splash, "btnSubmit").PerformClick()
                  opened = renriZaVariables.mdiParentForm IsNot Nothing AndAlso renriZaVariables.mdiParentForm.Visible
                  ' The null-conditional call disposes the window only if one was opened, so a
                  ' failed login still reaches the assertions.
                  renriZaVariables.mdiParentForm?.Dispose()
                  splash.Dispose()
              End Sub)
        Assert.Empty(messages)
        Assert.True(opened)
        Assert.Equal("Administrator", renriZaVariables.galreniaDictionary("userId"))
    End Sub

End Class
