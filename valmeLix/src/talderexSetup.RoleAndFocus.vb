' Event handlers for the user setup form: when linkAction is "create", checking rbAdmin passes the
' checked privilege's text to setMenuList and markCheckedMenu, and other handlers handle
' key-driven focus, closing and textbox colours on focus changes. Every handler passes exceptions
' to renriZaVariables.talderexErrorHandler.
Imports vallaDex
Imports renriZa
Imports MySql.Data.MySqlClient

Partial Public Class talderexSetup
    Inherits System.Windows.Forms.Form


    Private Sub rbAdmin_CheckedChanged(sender As Object, e As EventArgs) Handles rbAdmin.CheckedChanged
        Try
            ' ToLower makes the mode check case-insensitive, so "Create" also matches.
            If linkAction.ToLower = "create" Then
                ' CheckedChanged fires on unchecking as well, so the panel is searched for the
                ' checked button; FirstOrDefault gives Nothing when none is checked.
                Dim rbChecked As RadioButton = pnlUserprivilege.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(r) r.Checked)
                If Not rbChecked Is Nothing Then
                    ' Acts only when rbAdmin itself is checked, not when it was just cleared.
                    If rbChecked.Text = rbAdmin.Text Then rbCheckedStatus()
                End If
            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    Private Sub rbAdmin_KeyDown(sender As Object, e As KeyEventArgs) Handles rbAdmin.KeyDown
        Try

            talderexGV.moveFocus(e, rbSuper, linklblAdvanced)

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Needs a checked button in the panel: a button with Text "X" yields the key "CategoryX".
    ''' </summary>
    Private Sub rbCheckedStatus()
        Try
            Dim rbChecked As RadioButton = pnlUserprivilege.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(r) r.Checked)

            setMenuList("Category" & rbChecked.Text)
            markCheckedMenu("Category" & rbChecked.Text)

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    Private Sub linklblExit_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linklblExit.LinkClicked
        Try
            Me.Close()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' One handler serves five textboxes, so casting sender to TextBox always succeeds.
    ''' </summary>
    Private Sub txtBox_GotFocus(sender As Object, e As EventArgs) Handles userOPW.GotFocus, employeeID.GotFocus, userRPW.GotFocus, userPW.GotFocus, userID.GotFocus
        Try
            talderexGV.gfTextBoxColor(CType(sender, TextBox))
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Private Sub txtBox_LostFocus(sender As Object, e As EventArgs) Handles userOPW.LostFocus, employeeID.LostFocus, userRPW.LostFocus, userPW.LostFocus, userID.LostFocus
        Try
            talderexGV.lfTextBoxColor(CType(sender, TextBox))
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
End Class
