' Partial Windows Forms class whose only declaration here is the Form base.
Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

End Class

''' <summary>
''' Generic predicate testing an item against one extra caller-supplied argument.
''' </summary>
Public Delegate Function PredicateWrapperDelegate(Of T, A)(item As T, argument As A) As Boolean
