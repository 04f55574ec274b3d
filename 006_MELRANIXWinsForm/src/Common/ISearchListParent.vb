' Declares one callback that a parent implements, receiving the sender and a caller ID string.
Option Explicit On
Option Strict On

Namespace Common
    Public Interface ISearchListParent
        Sub SearchResultReturnAction(ByVal sender As Object, ByVal callerID As String)
    End Interface
End Namespace
