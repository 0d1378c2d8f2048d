''' <summary>
''' Turns a two-argument test into a Predicate(Of T) by holding one fixed argument and passing it
''' with each item tested.
''' </summary>
Public Class PredicateWrapper(Of T, A)
    Private _argument As A
    Private _wrapperDelegate As PredicateWrapperDelegate(Of T, A)
    Public Sub New(ByVal argument As A, ByVal wrapperDelegate As PredicateWrapperDelegate(Of T, A))
        _argument = argument
        _wrapperDelegate = wrapperDelegate
    End Sub
    Private Function InnerPredicate(ByVal item As T) As Boolean
        Return _wrapperDelegate(item, _argument)
    End Function
    ''' <summary>
    ''' Implicit conversion, so a wrapper can be passed wherever a Predicate(Of T) is expected; the
    ''' returned delegate stays bound to this instance and its argument.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal wrapper As PredicateWrapper(Of T, A)) As Predicate(Of T)
        Return AddressOf wrapper.InnerPredicate
    End Operator
End Class
