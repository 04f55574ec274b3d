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
            Dim settings As New Data.Common.DbConnectionStringBuilder()
            settings.ConnectionString = connection
            Return CStr(settings("Data Source")).Replace("\"c, "/"c)
        End Function

    End Class

End Namespace
