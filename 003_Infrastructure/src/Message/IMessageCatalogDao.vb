' Contract for reading the message items of a numbered set, plus a Close call.
Namespace Message
    Public Interface IMessageCatalogDao
        Function GetMessageItems(ByVal msgSet As Int32) As MessageItem()
        Sub Close()
    End Interface

End Namespace
