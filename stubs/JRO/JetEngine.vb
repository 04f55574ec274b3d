' Stand-in for JRO.JetEngine / JRO.JetEngineClass (Jet and Replication Objects COM interop): CompactDatabase
' over the SQLite file that the Jet stand-in (stubs/OleDb) uses. It writes a compacted copy of the source
' database at the destination with SQLite's VACUUM INTO. Only Data Source is read from the Jet connection strings.
Imports Mono.Data.Sqlite

Namespace JRO

    Public Interface JetEngine
        Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
    End Interface

    Public Class JetEngineClass
        Implements JetEngine

        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String) Implements JetEngine.CompactDatabase
            Using conn As New SqliteConnection("Data Source=" & DataSource(SourceConnection) & ";FailIfMissing=True")
                conn.Open()
                Using cmd As SqliteCommand = conn.CreateCommand()
                    cmd.CommandText = "VACUUM INTO @dest"
                    cmd.Parameters.AddWithValue("@dest", DataSource(Destconnection))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ' The file named by "Data Source=" in a Jet connection string, with '\' turned into '/'.
        Private Shared Function DataSource(ByVal connection As String) As String
            For Each part As String In connection.Split(";"c)
                Dim pair() As String = part.Split(New Char() {"="c}, 2)
                If pair.Length = 2 AndAlso pair(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Return pair(1).Trim().Replace("\"c, "/"c)
                End If
            Next
            Throw New ArgumentException("No Data Source in the connection string.")
        End Function

    End Class

End Namespace
