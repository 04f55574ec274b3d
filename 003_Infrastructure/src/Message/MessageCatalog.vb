' Caches message texts by message set on first use and formats them for display. Init must run
' first, because it creates the empty catalog and records the DAO type. On the first request for a
' set, LoadMsgSet creates that DAO by reflection, fetches all of the set's items, closes the DAO
' and stores them as a nested table keyed by message ID. Every public getter goes through
' GetMessageItem, so each set is queried once and then served from the shared cache. The text
' getters add the set and ID in parentheses unless told not to, and use a localized not-found
' label when the item is absent.
Imports System.Web.HttpContext
Imports Infrastructure.Resource

Namespace Message

    Public Class MessageCatalog


        ''' <summary>
        ''' Composite format of text followed by set and ID, e.g. text "Saved", set 3, ID 12 gives
        ''' "Saved (3,12)".
        ''' </summary>
        Protected Const STR_MSG_WITH_ID As String = "{0} ({1},{2})"

        Private Shared m_Catalog As Hashtable               ' index: Message Set (int), value : Hashtable of messages (index: Message ID, value: MessageItem)
        ''' <summary>
        ''' Type recorded by Init; it needs a public parameterless constructor and must implement
        ''' IMessageCatalogDao, since LoadMsgSet creates it by reflection and DirectCast throws
        ''' otherwise.
        ''' </summary>
        Private Shared m_DaoType As Type
        ''' <summary>
        ''' Serialises the check-and-load in GetMessageItem, so two threads asking for the same
        ''' unloaded set do not both load it, where the second m_Catalog.Add would throw on the
        ''' duplicate key.
        ''' </summary>
        Private Shared ReadOnly m_LoadLock As New Object


        Public Shared Sub Init(ByVal daoType As Type)

            m_Catalog = New Hashtable
            m_DaoType = daoType
        End Sub

        Private Shared Sub LoadMsgSet(ByVal msgSet As Integer)

            Dim msgs() As MessageItem
            Dim Tree As Hashtable
            Dim Msg As MessageItem
            Dim I As Integer
            Dim dao As IMessageCatalogDao

            ' CreateInstance with no arguments calls the parameterless constructor, giving a fresh
            ' DAO for each load.
            dao = DirectCast(m_DaoType.InvokeMember(String.Empty, Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing), IMessageCatalogDao)
            ' Close sits in Finally so the DAO is released even when the fetch throws; the
            ' exception still reaches the caller of GetMessageItem.
            Try
                msgs = dao.GetMessageItems(msgSet)
            Finally
                dao.Close()
            End Try

            ' A Nothing result leaves the set uncached, so the next request for that set queries
            ' the DAO again.
            If msgs Is Nothing Then Exit Sub

            Tree = New Hashtable
            For I = 0 To msgs.Length - 1
                Msg = msgs(I)
                ' Add throws on a duplicate message ID, which aborts the load before the set is
                ' stored.
                Tree.Add(Msg.MessageID, Msg)
            Next
            m_Catalog.Add(msgSet, Tree)
        End Sub

#Region "Public Static Methods"

        Public Shared Function GetMessageItem(ByVal msgSet As Integer, _
                                              ByVal msgId As Integer) As MessageItem

            Dim Tree As Hashtable
            Dim Msg As MessageItem


            SyncLock m_LoadLock
                If Not m_Catalog.Contains(msgSet) Then LoadMsgSet(msgSet)
            End SyncLock
            ' A set whose load returned Nothing is still absent here, so the caller gets Nothing.
            If m_Catalog.Contains(msgSet) Then
                Tree = m_Catalog.Item(msgSet)

                If Tree.Contains(msgId) Then
                    Msg = Tree.Item(msgId)
                    Return Msg
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Function

        Public Shared Function GetMessageText(ByVal msgSet As Integer, _
                                              ByVal msgId As Integer) As String

            Return GetMessageText(msgSet, msgId, True)
        End Function

        ''' <summary>
        ''' Never returns Nothing: a missing item yields the not-found label with the requested set
        ''' and ID, whatever idShown is.
        ''' </summary>
        Public Shared Function GetMessageText(ByVal msgSet As Integer, _
                                              ByVal msgId As Integer, _
                                              ByVal idShown As Boolean) As String

            Dim Msg As MessageItem


            Msg = GetMessageItem(msgSet, msgId)
            If Msg Is Nothing Then
                Return String.Format(STR_MSG_WITH_ID, ConfigManager.GetInfLabel("LBL_MESSAGE_NOT_FOUND"), msgSet, msgId)
            Else
                If idShown Then
                    Return String.Format(STR_MSG_WITH_ID, Msg.Text, msgSet, msgId)
                Else
                    Return Msg.Text
                End If
            End If
        End Function

        Public Shared Function GetExplainText(ByVal msgSet As Integer, _
                                              ByVal msgId As Integer) As String

            Return GetExplainText(msgSet, msgId, True)
        End Function

        ''' <summary>
        ''' Same lookup and not-found fallback as GetMessageText, but returns the explanation
        ''' instead of the short text.
        ''' </summary>
        Public Shared Function GetExplainText(ByVal msgSet As Integer, _
                                              ByVal msgId As Integer, _
                                              ByVal idShown As Boolean) As String

            Dim Msg As MessageItem


            Msg = GetMessageItem(msgSet, msgId)
            If Msg Is Nothing Then
                Return String.Format(STR_MSG_WITH_ID, configmanager.GetInfLabel("LBL_MESSAGE_NOT_FOUND"), msgSet, msgId)
            Else
                If idShown Then
                    Return String.Format(STR_MSG_WITH_ID, Msg.ExplainText, msgSet, msgId)
                Else
                    Return Msg.ExplainText
                End If
            End If
        End Function

        Public Shared Function GetFullMessage(ByVal msgSet As Integer, _
                                              ByVal msgId As Integer) As String

            Return GetFullMessage(msgSet, msgId, True)
        End Function

        Public Shared Function GetFullMessage(ByVal msgSet As Integer, _
                                              ByVal msgId As Integer, _
                                              ByVal idShown As Boolean) As String

            Dim Msg As MessageItem
            Dim Str As String


            Msg = GetMessageItem(msgSet, msgId)
            If Msg Is Nothing Then
                Return String.Format(STR_MSG_WITH_ID, ConfigManager.GetInfLabel("LBL_MESSAGE_NOT_FOUND"), msgSet, msgId)
            Else
                ' Text and explanation are separated by a blank line (two CR LF pairs); with
                ' idShown the suffix follows the explanation, e.g. "A", "B", set 1, ID 2 gives
                ' "A", a blank line, then "B (1,2)".
                Str = Msg.Text & vbCrLf & vbCrLf & Msg.ExplainText
                If idShown Then
                    Return String.Format(STR_MSG_WITH_ID, Str, msgSet, msgId)
                Else
                    Return Str
                End If
            End If
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Data carrier filled by the DAO; MessageID is the key LoadMsgSet indexes by within its set.
    ''' </summary>
    <Serializable()> _
    Public Class MessageItem

        Public MessageSet As Integer = 0
        Public MessageID As Integer = 0
        Public LanguageCode As String
        Public [Type] As MessageType
        Public Text As String
        Public ExplainText As String

    End Class

    Public Class MessageUtility


    End Class

End Namespace
