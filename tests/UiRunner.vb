Imports System.Reflection

''' <summary>
''' Runs a test's window work on a thread of its own, as the program's UI thread; message boxes
''' that open meanwhile are closed, and their title and text are returned.
''' </summary>
Public Module UiRunner

    Public Function RunUi(action As Action) As List(Of String)
        Dim messages As New List(Of String)
        Dim failure As Exception = Nothing
        Dim ui As New Threading.Thread(
            Sub()
                Dim closer As New Timer With {.Interval = 200}
                AddHandler closer.Tick,
                    Sub()
                        For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Name.Contains("MessageBox")).ToList
                            Dim texts = box.GetType.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) fi.GetValue(box))
                            messages.Add(box.Text & ": " & String.Join(" ", texts))
                            box.Close()
                        Next
                    End Sub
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

End Module
