''' <summary>
''' Paints a control's background as a top-to-bottom gradient from gradientColor1 to
''' gradientColor2. Joined to a control with AddHandler x.Paint, AddressOf style.control_paint.
''' </summary>
Public Class galreniaInterfaceStyle

    Public Property gradientColor1 As Color
    Public Property gradientColor2 As Color

    Public Sub control_paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Try
            Dim paintArea As Rectangle = CType(sender, Control).ClientRectangle
            ' A gradient brush cannot be made on an empty area (a collapsed panel).
            If paintArea.Width = 0 OrElse paintArea.Height = 0 Then Exit Sub
            Using gradientBrush As New System.Drawing.Drawing2D.LinearGradientBrush(paintArea, gradientColor1, gradientColor2, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(gradientBrush, paintArea)
            End Using
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

End Class
