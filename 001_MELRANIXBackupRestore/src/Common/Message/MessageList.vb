Namespace Common.Message
    ''' <summary>
    ''' Provide routine to maintain a collection of error messages.
    ''' </summary>
    Public Class MessageList
        ''' <summary>
        ''' Messages are kept as strings in the order they were added. Duplicates are kept.
        ''' </summary>
        Private m_MessageList As ArrayList
        ''' <summary>
        ''' Holds the field object of the first message only.
        ''' </summary>
        Private m_FocusObj As Object

        ''' <summary>
        ''' Initializes a new instance of the <see cref="MessageList" /> class.
        ''' </summary>
        Public Sub New()
            m_MessageList = New ArrayList
        End Sub : 'New

        ''' <summary>
        ''' Indicates whether the message collection is empty
        ''' </summary>
        ''' <returns>True if the collection contains no message.</returns>
        Public Function IsEmpty() As Boolean
            ' IIf returns Object, which is converted to Boolean. The result equals Count = 0.
            Return IIf(m_MessageList.Count > 0, False, True)
        End Function : 'IsEmpty

        ''' <summary>
        ''' Add the specified message and associated field object into the collection.
        ''' </summary>
        ''' <param name="msgText">The message to be added.</param>
        ''' <param name="fieldObject">The field object associated with the message. It will be
        ''' focused after the message is confirmed.</param>
        Public Sub AddMessage(ByVal msgText As String, ByVal fieldObject As Object)
            m_MessageList.Add(msgText)
            ' Only the first message can set the focus object, so focus goes to the earliest
            ' error. If the first message came from the one-argument overload, later field objects
            ' are ignored.
            If m_MessageList.Count = 1 Then
                m_FocusObj = fieldObject
            End If
        End Sub : 'AddMessage

        ''' <summary>
        ''' Add the specified message into the collection.
        ''' </summary>
        ''' <param name="msgText">The message to be added.</param>
        Public Sub AddMessage(ByVal msgText As String)
            m_MessageList.Add(msgText)
        End Sub : 'AddMessage

        ''' <summary>
        ''' Gets the message at the specified position in the collection.
        ''' </summary>
        ''' <param name="i">The zero-based position of the message to be returned.</param>
        ''' <returns>The specified message in the collection.</returns>
        Public Function GetMessage(ByVal i As Integer) As String
            ' Valid positions are 0 to Count - 1. Any other value throws from the ArrayList.
            Return CType(m_MessageList.Item(i), String)
        End Function : 'GetMessage

        ''' <summary>
        ''' Gets the number of messages contained in the collection.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return m_MessageList.Count
            End Get
        End Property : 'Count

    End Class : 'MessageList
End Namespace
