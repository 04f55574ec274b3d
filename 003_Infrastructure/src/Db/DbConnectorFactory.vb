Option Explicit On 

Imports Infrastructure.Db

Namespace Db
    ''' <summary>
    ''' Each connector opens its connection when it is created.
    ''' </summary>
    Public Class DbConnectorFactory
        '
        ' source: GoF - Abstract Factory [dp64]
        '
        ' Creates appropriate connectors for the called types using 
        ' the Abstract Factory pattern.
        '
        Public Function GetConnector(ByVal type As AbstractDbConnector.DbConnectorType) _
            As AbstractDbConnector
            Select Case type
                Case AbstractDbConnector.DbConnectorType.dbctOleDb
                    Return New OleDbConnector()
                Case AbstractDbConnector.DbConnectorType.dbctOracleDb
                    Return New OracleConnector()
            End Select

            ' Callers must handle Nothing, since unknown types get no connector.
            Return Nothing      'if invalid type value is passed
        End Function

        ''' <summary>
        ''' The parameterless overload always gives OLE DB.
        ''' </summary>
        Public Function GetConnector() As AbstractDbConnector
            Return GetConnector(AbstractDbConnector.DbConnectorType.dbctOleDb)
        End Function
    End Class
End Namespace
