' Stand-in for System.Data.OleDb.OleDbCommand (Jet/Access through OLE DB, which Mono lacks): runs the command on
' the connection's SQLite file through Mono.Data.Sqlite. The Jet SQL the code sends is turned into SQLite's:
' #MM-dd-yyyy HH:mm:ss# and #MM-dd-yyyy# literals become 'yyyy-MM-dd HH:mm:ss' text, UCASE( becomes UPPER(, and
' TEXT columns compare without case, as Jet's do; ? parameters are bound by position. As Jet, ExecuteNonQuery
' gives 0 or more for a SELECT or DDL.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Implements IDbCommand

        ' A quoted text is matched first so that it stays as it is.
        Private Shared ReadOnly m_JetSyntax As New Regex("'[^']*'|#(\d{2})-(\d{2})-(\d{4})(?: (\d{2})\D(\d{2})\D(\d{2}))?#|\bUCASE\s*\(|\b(?:LONG)?TEXT\b(?:\s*\(\s*\d+\s*\))?", RegexOptions.IgnoreCase)

        Friend Sub New(ByVal connection As OleDbConnection)
            Me.Connection = connection
        End Sub

        Public Property CommandText As String Implements IDbCommand.CommandText
        Public Property CommandTimeout As Integer = 30 Implements IDbCommand.CommandTimeout
        Public Property CommandType As CommandType = CommandType.Text Implements IDbCommand.CommandType
        Public Property Connection As IDbConnection Implements IDbCommand.Connection
        Public ReadOnly Property Parameters As IDataParameterCollection = New OleDbParameterCollection() Implements IDbCommand.Parameters
        ' SQLite keeps the transaction on the connection, so the command needs no more than this.
        Public Property Transaction As IDbTransaction Implements IDbCommand.Transaction
        Public Property UpdatedRowSource As UpdateRowSource Implements IDbCommand.UpdatedRowSource

        Friend Shared Function ToSqlite(ByVal sql As String) As String
            Return m_JetSyntax.Replace(sql, AddressOf ToSqlite)
        End Function

        Private Shared Function ToSqlite(ByVal m As Match) As String
            If m.Value.StartsWith("'") Then Return m.Value
            If m.Value.StartsWith("#") Then
                Dim g As GroupCollection = m.Groups
                Return "'" & g(3).Value & "-" & g(1).Value & "-" & g(2).Value & If(g(4).Success, " " & g(4).Value & ":" & g(5).Value & ":" & g(6).Value, "") & "'"
            End If
            If m.Value.StartsWith("U", StringComparison.OrdinalIgnoreCase) Then Return "UPPER("
            Return m.Value & " COLLATE NOCASE"
        End Function

        Private Function Run(Of T)(ByVal work As Func(Of SqliteCommand, T)) As T
            Using cmd As New SqliteCommand(ToSqlite(CommandText), CType(Connection, OleDbConnection).Inner)
                cmd.CommandTimeout = CommandTimeout
                For Each p As OleDbParameter In Parameters
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = p.Value})
                Next
                Try
                    Return work(cmd)
                Catch ex As SqliteException
                    Throw New OleDbException(ex.Message, ex)
                End Try
            End Using
        End Function

        Public Function ExecuteNonQuery() As Integer Implements IDbCommand.ExecuteNonQuery
            Return Math.Max(0, Run(Function(cmd) cmd.ExecuteNonQuery()))
        End Function

        Public Function ExecuteScalar() As Object Implements IDbCommand.ExecuteScalar
            Return Run(Function(cmd) cmd.ExecuteScalar())
        End Function

        ''' <summary>The rows are read at once, so no SQLite statement stays open after the call.</summary>
        Public Function ExecuteReader() As OleDbDataReader
            Dim rows As New DataTable()
            Run(Function(cmd)
                    Using adapter As New SqliteDataAdapter(cmd)
                        Return adapter.Fill(rows)
                    End Using
                End Function)
            Return New OleDbDataReader(rows)
        End Function

        Private Function ExecuteDataReader(ByVal behavior As CommandBehavior) As IDataReader Implements IDbCommand.ExecuteReader
            Return ExecuteReader()
        End Function

        Private Function ExecuteDataReader() As IDataReader Implements IDbCommand.ExecuteReader
            Return ExecuteReader()
        End Function

        Public Function CreateParameter() As IDbDataParameter Implements IDbCommand.CreateParameter
            Throw New NotSupportedException()
        End Function

        Public Sub Prepare() Implements IDbCommand.Prepare
        End Sub

        Public Sub Cancel() Implements IDbCommand.Cancel
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
