' Base for database connectors, exposing an untyped connection object and a provider code that
' only derived classes can set.
Namespace Db
    Public MustInherit Class AbstractDbConnector
        Protected m_conn As Object
        Protected m_type As DbConnectorType

        Public ReadOnly Property Conn() As Object
            Get
                Return m_conn
            End Get
        End Property

        Public ReadOnly Property Type() As DbConnectorType
            Get
                Return m_type
            End Get
        End Property

        ''' <summary>
        ''' Provider code: OleDb or Oracle.
        ''' </summary>
        Public Enum DbConnectorType
            dbctOleDb = 1
            dbctOracleDb = 2
        End Enum
    End Class
End Namespace
