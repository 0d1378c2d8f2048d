Imports System.Reflection

''' <summary>
''' Runs a test's window work on a thread of its own, as the program's UI thread. Dialogs that
''' open meanwhile are answered as a user would: message boxes are closed and their title and
''' text returned; an input box, folder or file dialog takes the next of the answers (a typed
''' text, or a path) and is confirmed, or is cancelled when no answer is left.
''' </summary>
Public Module UiRunner

    Public Function RunUi(action As Action, ParamArray answers() As String) As List(Of String)
        Dim messages As New List(Of String)
        Dim pending As New Queue(Of String)(answers)
        Dim failure As Exception = Nothing
        Dim ui As New Threading.Thread(
            Sub()
                ' Under Mono every WindowsFormsSynchronizationContext posts through one control made
                ' on the first UI thread; it is made anew on this one, so that the reports of a
                ' BackgroundWorker reach this test's window.
                Dim poster = GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", BindingFlags.NonPublic Or BindingFlags.Static)
                If poster IsNot Nothing Then
                    Call New WindowsFormsSynchronizationContext().Dispose()
                    Dim control As New Control
                    control.CreateControl()
                    poster.SetValue(Nothing, control)
                End If
                Dim closer As New Timer With {.Interval = 200}
                AddHandler closer.Tick, Sub() AnswerDialogs(messages, pending)
                closer.Start()
                Try
                    action()
                Catch ex As Exception
                    failure = ex
                End Try
                closer.Stop()
            End Sub)
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Throw New Exception("The window work failed: " & failure.Message, failure)
        Return messages
    End Function

    Private Sub AnswerDialogs(messages As List(Of String), pending As Queue(Of String))
        For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList
            If box.GetType.Name.Contains("MessageBox") Then
                Dim texts = box.GetType.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) fi.GetValue(box))
                messages.Add(box.Text & ": " & String.Join(" ", texts))
                ' A question is answered Yes (or OK) when that is the next answer, else closed.
                If pending.Count > 0 AndAlso (pending.Peek = "Yes" OrElse pending.Peek = "OK") Then
                    box.DialogResult = If(pending.Dequeue() = "OK", DialogResult.OK, DialogResult.Yes)
                Else
                    box.Close()
                End If
                Continue For
            End If
            ' The main window's own dialog (Index, BackUp, Login), once shown: the next answer's
            ' "|"-separated parts go into its visible boxes in tab order, then OK is clicked.
            If TypeOf box Is talderexMessage Then
                If Not box.Visible Then Continue For
                If pending.Count = 0 Then
                    box.DialogResult = DialogResult.Cancel
                    Continue For
                End If
                Dim parts As String() = pending.Dequeue.Split("|"c)
                Dim boxes = box.Controls.Cast(Of Control).Where(Function(c) c.Visible AndAlso (TypeOf c Is TextBox OrElse TypeOf c Is ComboBox)).OrderBy(Function(c) c.TabIndex).ToList
                For i As Integer = 0 To Math.Min(parts.Length, boxes.Count) - 1
                    boxes(i).Text = parts(i)
                Next
                CType(box.AcceptButton, Button).PerformClick()
                Continue For
            End If
            Dim owner As Object = box.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(box)
            Dim input As TextBox = box.Controls.OfType(Of TextBox).FirstOrDefault
            If Not TypeOf owner Is CommonDialog AndAlso input Is Nothing Then Continue For
            If pending.Count = 0 Then
                box.DialogResult = DialogResult.Cancel
                Continue For
            End If
            Dim answer As String = pending.Dequeue
            If TypeOf owner Is FolderBrowserDialog Then
                CType(owner, FolderBrowserDialog).SelectedPath = answer
            ElseIf TypeOf owner Is FileDialog Then
                ' Typed into the file name box and confirmed with the Open/Save button, so that the
                ' dialog checks the name and raises FileOk as it does for a user.
                Dim field = Function(name As String) GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
                CType(field("fileNameComboBox"), ComboBox).Text = answer
                CType(field("openSaveButton"), Button).PerformClick()
                Continue For
            Else
                input.Text = answer
            End If
            box.DialogResult = DialogResult.OK
        Next
    End Sub

End Module
