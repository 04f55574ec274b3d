Namespace Globalization
''' ---------------------------------------------------------------------------------------------
''' <summary>
''' Notes that this feature is just a dream, it requires a lot of currency conversion things to get
''' work. It is too early to implement, at this early stage of the system development
''' </summary>
''' ---------------------------------------------------------------------------------------------
Public Class Currency
    ''' <summary>
    ''' Holds only a code and a symbol; no conversion or validation happens, and the code is stored
    ''' exactly as given.
    ''' </summary>
    Protected m_CurrCode As String
    Protected m_Symbol As Char
    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Currency code (eg "USD")
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------
    Public ReadOnly Property Code() As String
        Get
            Return m_CurrCode
        End Get
    End Property

    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Currency symbol (eg "$")
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------
    Public ReadOnly Property Symbol() As Char
        Get
            Return m_Symbol
        End Get
    End Property


    ''' <summary>
    ''' The public constructor always uses "$"; another symbol can only be set through the protected
    ''' constructor from a subclass.
    ''' </summary>
    Public Sub New(ByVal currCode As String)
        Me.New(currCode, "$"c)
    End Sub

    Protected Sub New(ByVal currCode As String, ByVal symb As Char)
        m_CurrCode = currCode
        m_Symbol = symb
    End Sub

End Class
End Namespace
