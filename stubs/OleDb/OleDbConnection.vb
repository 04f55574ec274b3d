' Stand-in for System.Data.OleDb.OleDbConnection, the Jet/Access connection that Mono lacks (its OleDb throws
' NotImplementedException and there is no Jet engine). The connection string's Data Source is opened as a SQLite
' file through Mono.Data.Sqlite (WAL journal, busy timeout); Provider, User ID, password and Initial Catalog are
' ignored. A missing database file is made from the .sql file of the same name beside it.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDbConnection

        Private Const BUSY_TIMEOUT_MS As Integer = 30000
        Private Shared ReadOnly m_CreateLock As New Object
        Private ReadOnly m_File As String
        Friend ReadOnly Inner As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
            Dim settings As New DbConnectionStringBuilder()
            settings.ConnectionString = connectionString
            ' AppPath ends in "\" and the code adds "..\name": SQLite takes real paths only.
            m_File = Path.GetFullPath(CStr(settings("Data Source")).Replace("\"c, Path.DirectorySeparatorChar))
            Inner = New SqliteConnection(New SqliteConnectionStringBuilder() With {.DataSource = m_File}.ToString())
        End Sub

        Public Property ConnectionString As String Implements IDbConnection.ConnectionString
        Public ReadOnly Property ConnectionTimeout As Integer = 15 Implements IDbConnection.ConnectionTimeout
        Public ReadOnly Property Database As String = "" Implements IDbConnection.Database

        Public ReadOnly Property State As ConnectionState Implements IDbConnection.State
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open() Implements IDbConnection.Open
            SyncLock m_CreateLock
                If Not File.Exists(m_File) Then CreateDatabase()
            End SyncLock
            Try
                Inner.Open()
                Using cmd As New SqliteCommand("PRAGMA busy_timeout=" & BUSY_TIMEOUT_MS, Inner)
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Sub

        ''' <summary>Runs the schema script into a temp file and moves it in place, so no one opens a half-made file.</summary>
        Private Sub CreateDatabase()
            Dim script As String = Path.ChangeExtension(m_File, ".sql")
            If Not File.Exists(script) Then Throw New OleDbException("Could not find file '" & m_File & "'.", Nothing)
            Dim temp As String = m_File & "." & Guid.NewGuid().ToString("N") & ".tmp"
            Using conn As New SqliteConnection(New SqliteConnectionStringBuilder() With {.DataSource = temp}.ToString())
                conn.Open()
                Using tx As SqliteTransaction = conn.BeginTransaction(), cmd As New SqliteCommand(OleDbCommand.ToSqlite(File.ReadAllText(script)), conn)
                    cmd.ExecuteNonQuery()
                    tx.Commit()
                End Using
                Using cmd As New SqliteCommand("PRAGMA journal_mode=WAL", conn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            If Not File.Exists(m_File) Then File.Move(temp, m_File)
            File.Delete(temp)
        End Sub

        ''' <summary>Deferred, as Jet: a transaction locks nothing until it writes.</summary>
        Public Function BeginTransaction() As IDbTransaction Implements IDbConnection.BeginTransaction
            Return New OleDbTransaction(Me, Inner.BeginTransaction(IsolationLevel.ReadCommitted))
        End Function

        Public Function BeginTransaction(ByVal il As IsolationLevel) As IDbTransaction Implements IDbConnection.BeginTransaction
            Return BeginTransaction()
        End Function

        Public Function CreateCommand() As IDbCommand Implements IDbConnection.CreateCommand
            Return New OleDbCommand(Me)
        End Function

        Public Sub ChangeDatabase(ByVal databaseName As String) Implements IDbConnection.ChangeDatabase
            Throw New NotSupportedException()
        End Sub

        Public Sub Close() Implements IDbConnection.Close
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

End Namespace
