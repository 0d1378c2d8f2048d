''' <summary>
''' The tab strip of the main window (talderexMdiParent.TabForms). A small close button sits on the
''' selected tab; clicking it raises CloseButtonClick with the button as sender. The handler closes
''' the tab's form (whose FormClosed disposes the tab) or sets Cancel to keep it.
''' </summary>
Public Class TabControlEx
    Inherits TabControl

    Public Event CloseButtonClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

    ' A TabControl holds only TabPages, so the button lives on the tab control's parent, over the tab.
    Friend WithEvents btnClose As New Button

    Public Sub New()
        With btnClose
            .Name = "btnClose"
            .Text = "x"
            .Size = New Size(16, 16)
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .BackColor = Color.DeepSkyBlue
            .ForeColor = Color.White
            .Font = New Font("Segoe UI", 6.75!, FontStyle.Bold)
            .Padding = New Padding(0)
            .TabStop = False
            .Visible = False
        End With
        ' Room at the right of each caption for the button.
        Me.Padding = New Point(14, 3)
    End Sub

    Private Sub placeCloseButton()
        If Parent Is Nothing OrElse Not IsHandleCreated OrElse SelectedIndex < 0 OrElse SelectedIndex >= TabCount Then
            btnClose.Visible = False
            Exit Sub
        End If
        Dim tabRect As Rectangle = GetTabRect(SelectedIndex)
        btnClose.Location = New Point(Left + tabRect.Right - btnClose.Width - 2, Top + tabRect.Top + (tabRect.Height - btnClose.Height) \ 2)
        btnClose.Visible = Visible
        btnClose.BringToFront()
    End Sub

    Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
        MyBase.OnParentChanged(e)
        btnClose.Parent = Parent
        placeCloseButton()
    End Sub

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        placeCloseButton()
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        placeCloseButton()
    End Sub

    Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
        MyBase.OnLayout(levent)
        placeCloseButton()
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        placeCloseButton()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Try
            RaiseEvent CloseButtonClick(sender, New System.ComponentModel.CancelEventArgs)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

End Class
