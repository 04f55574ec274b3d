Namespace Common
Public Class ComboBoxItem


    Dim m_item As String
    Dim m_value As String
    ''' <summary>
    ''' Item and Value take Object but store String, so any assigned value is converted to its
    ''' string form.
    ''' </summary>
    Public Property Item() As Object
        Get
            Return m_item
        End Get
        Set(ByVal Value As Object)
            m_item = Value
        End Set
    End Property


    Public Property Value() As Object
        Get
            Return m_value
        End Get
        Set(ByVal Value As Object)
            m_value = Value
        End Set
    End Property

    ''' <summary>
    ''' The ComboBox shows this text for the item.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.m_item
    End Function

    Public Sub New(ByVal item As String, ByVal value As String)
        m_item = item
        m_value = value
    End Sub
End Class
End Namespace
