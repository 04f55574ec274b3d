' Contract for reading the xlat items of one field name, plus a Close call.
Namespace Message
    Public Interface IXlatCatalogDao
        Function GetXlatItems(ByVal fieldName As String) As XlatItem()
        Sub Close()
    End Interface
End Namespace
