' Pairs a Currency with a Double amount; the currency is fixed at construction, while the amount
' can be changed through Value.
Namespace Globalization
Public Class UniDollar
    Protected m_Curr As Currency
    Protected m_Value As Double

    Public ReadOnly Property Currency() As Currency
        Get
            Return m_Curr
        End Get
    End Property

    Public Property Value() As Double
        Get
            Return m_Value
        End Get
        Set(ByVal Value As Double)
            m_Value = Value
        End Set
    End Property

    Public Sub New(ByVal curr As Currency)
        m_Curr = curr
    End Sub

    Public Sub New(ByVal curr As Currency, ByVal value As Double)
        Me.New(curr)
        m_Value = value
    End Sub

    Public Sub New(ByVal currCode As String)
        ' The Currency is built from the code alone, so its symbol is the "$" default that the
        ' one-argument Currency constructor supplies.
        m_Curr = New Currency(currCode)
    End Sub

    Public Sub New(ByVal currCode As String, ByVal value As Double)
        Me.New(currCode)
        m_Value = value
    End Sub

End Class
End Namespace
