''' <summary>
''' Pairs a display text with a string value for list controls. ToString returns Text, which a list
''' box shows for items it holds, while Value stays out of sight. Both start as Nothing, so Text
''' must be set before the item is displayed or ToString is called.
''' </summary>
Public Class ListBoxItem
#Region "Private Instance Variables"
    Private m_Text As String
    Private m_Value As String
#End Region

#Region "Constructor"
    Public Sub New()
        m_Text = Nothing
        m_Value = Nothing
    End Sub
#End Region

#Region "Getter and Setter"
    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return m_Value
        End Get
        Set(ByVal Value As String)
            m_Value = Value
        End Set
    End Property
#End Region

#Region "Public Methods"
    Public Overrides Function ToString() As String
        Return m_Text.ToString
    End Function
#End Region
End Class
