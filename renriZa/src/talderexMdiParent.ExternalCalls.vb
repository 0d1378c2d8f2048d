' Opens a menu-linked form by transaction type number, as if its menu link had been clicked. Each
' routine scans menulist for the first entry whose third comma-separated fldValue field equals
' trntypeNo. It wraps that entry in a new LinkLabel tagged with it, fills the shared mdiFrmCall
' array and calls ClickHandler. The two routines differ only in how mdiFrmCall is filled. Any
' exception goes to talderexErrorHandler.
Imports System.Windows.Forms.ErrorProvider
Imports MySql.Data.MySqlClient.MySqlException
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports System.Data.Common
Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    Public Sub externalCallForm(ByVal trntypeNo As String, Optional ByVal optionStrOf As String = Nothing)
        Try
            For Each o In menulist
                ' Entries with fewer than three parts are skipped, so index 2 is always in range;
                ' "a,b,7" matches trntypeNo "7".
                If o.fldValue.Split(",").Length > 2 Then
                    If trntypeNo = o.fldValue.Split(",")(2) Then
                        ' Rebuilt on each call, leaving index 0 empty and putting the option
                        ' string at index 1 before ClickHandler runs.
                        mdiFrmCall = New String() {"", ""}
                        Dim lbl As New LinkLabel
                        With lbl
                            .Text = o.fldId
                            .Name = "lbl" & o.fldId
                            .Tag = o
                        End With
                        mdiFrmCall(1) = optionStrOf
                        ' No event args are passed, and Exit For means only the first match opens.
                        ClickHandler(lbl, Nothing)
                        Exit For
                    End If
                End If
            Next
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
            Exit Sub
        End Try
    End Sub
    Public Sub externalCallLookUpNew(ByVal trntypeNo As String, Optional ByVal optionStrOf As String() = Nothing)
        Try
            For Each o In menulist
                If o.fldValue.Split(",").Length > 2 Then
                    If trntypeNo = o.fldValue.Split(",")(2) Then
                        Dim lbl As New LinkLabel
                        With lbl
                            .Text = o.fldId
                            .Name = "lbl" & o.fldId
                            .Tag = o
                        End With
                        ' The caller's whole array becomes mdiFrmCall, and it stays Nothing when
                        ' omitted.
                        mdiFrmCall = optionStrOf
                        ClickHandler(lbl, Nothing)
                        Exit For
                    End If
                End If
            Next
            Exit Sub
        Catch ex As Exception
            talderexErrorHandler(ex)
            Exit Sub
        End Try
    End Sub
End Class
