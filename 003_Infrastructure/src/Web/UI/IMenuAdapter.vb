Namespace Web.UI
    ''' <summary>
    ''' Specifies a generic interface for (html) tag generation to
    ''' form a menu tab.
    ''' </summary>
    ''' <remarks>
    ''' Any client code can use this generic interface for 
    ''' their own Menu tab implementation
    ''' </remarks>
    Public Interface IMenuAdapter
        ''' <summary>
        ''' The markup comes back through ByRef sReturn, separate from the Boolean result.
        ''' </summary>
        Function PrintMenu(ByRef oItem As MenuItem, _
             ByRef sReturn As String) As Boolean
    End Interface
End Namespace
