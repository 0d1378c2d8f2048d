Namespace My

    ''' <summary>
    ''' The start: SplashSupport is the first window; the program ends when the last window closes,
    ''' since the main window closes SplashSupport when it opens.
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterAllFormsClose
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New Global.IPSupport.SplashSupport()
        End Sub

    End Class

End Namespace
