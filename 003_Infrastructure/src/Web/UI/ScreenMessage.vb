' Holds one message for the screen with its kind and text, plus Prompted and Shown flags that
' record how far it has been handled.
Imports System.Web.UI.WebControls

Namespace Web.UI
<Serializable()> _
Public Class ScreenMessage

    ''' <summary>
    ''' Several names share one value, so they are told apart by number only: Alert reads back equal
    ''' to Warning.
    ''' </summary>
    Public Enum ScreenMessageType As Byte
        Info = 0
        Warning = 1
        ErrorMsg = 99
        ' The names the WinForms programs pass: the same kinds under their own names, plus two
        ' that show no icon.
        Information = Info
        InfoMessage = Info
        Alert = Warning
        [Error] = ErrorMsg
        Errors = ErrorMsg
        Exception = 100
        Success = 2
        OnlyOKButton = 3
    End Enum

    ''' <summary>
    ''' Kept as a Byte, which matches the enum's underlying type, so every enum value round-trips
    ''' through MessageType.
    ''' </summary>
    Private m_MsgType As Byte
    Private m_MsgText As String
    Private m_Prompted As Boolean = False
    Private m_Shown As Boolean = True

    Public Sub New(ByVal msgType As ScreenMessageType, ByVal msgText As String)
        Me.m_MsgType = msgType
        Me.m_MsgText = msgText
    End Sub

    Public Property MessageType() As ScreenMessageType
        Get
            Return m_MsgType
        End Get
        Set(ByVal Value As ScreenMessageType)
            m_MsgType = Value
        End Set
    End Property

    Public Property MessageText() As String
        Get
            Return m_MsgText
        End Get
        Set(ByVal Value As String)
            m_MsgText = Value
        End Set
    End Property

    Public Property Prompted() As Boolean
        Get
            Return m_Prompted
        End Get

        Set(ByVal Value As Boolean)
            ' Setting Prompted also sets Shown to the opposite value, so set Shown after Prompted
            ' if both are needed.
            m_Prompted = Value
            If m_Prompted Then
                m_Shown = False
            Else
                m_Shown = True
            End If
        End Set
    End Property

    Public Property Shown() As Boolean
        Get
            Return m_Shown
        End Get
        Set(ByVal Value As Boolean)
            m_Shown = Value
        End Set
    End Property

End Class
End Namespace
