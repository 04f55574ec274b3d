' Keeps one open database connection, OLE DB or OracleClient, obtained through DbConnectorFactory
' when the object is built, and runs SQL against it. Every operation switches on the connector
' type and builds provider-specific commands through GetOleDbCommand or GetOracleCommand. Those
' builders log the SQL, store it as LastSQLStatement and attach the current transaction. Callers
' either pass SQL text to the one-shot methods or use the prepared-command path: PrepareCommand,
' then AddParameter calls, then one of the WithPCmd methods, then ClosePrepareCommand. A
' transaction opened by BeginTrans covers only commands built after it, and CloseConnection rolls
' back whatever is still uncommitted.
Option Explicit On 

Imports System.Data
Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Text

Imports Infrastructure.Db
Imports Infrastructure.Resource
Imports Infrastructure.Logging

Namespace Db
    Public Class DbConn


        ''' <summary>
        ''' Shared by every command this object creates; it is the connection the connector opened,
        ''' so it is already open when the constructor returns.
        ''' </summary>
        Private m_conn As IDbConnection
        ''' <summary>
        ''' Non-Nothing only between BeginTrans and CommitTrans, RollbackTrans or CloseConnection;
        ''' each command receives this value when it is built, so a later BeginTrans does not reach
        ''' a command already prepared.
        ''' </summary>
        Private m_transaction As IDbTransaction
        ''' <summary>
        ''' The command kept across PrepareCommand, AddParameter and the WithPCmd methods; Nothing
        ''' until PrepareCommand and again after ClosePrepareCommand.
        ''' </summary>
        Private m_pcmd As IDbCommand
        ''' <summary>
        ''' Set by the two command builders, so it holds the text of the latest command built,
        ''' whether or not it ran.
        ''' </summary>
        Private m_lastSQLStatement As String
        ''' <summary>
        ''' Chosen once by GetConnection; its Type drives every provider switch in this class.
        ''' </summary>
        Private m_dbConnector As AbstractDbConnector

        Private Shared ReadOnly MSG_INVALID_CONN_TYPE As String = "Invalid database connector type"
        Private Shared ReadOnly MSG_CMD_NOT_PREPARED As String = "Command not prepared"

        ''' <summary>
        ''' Nothing until the first command is built.
        ''' </summary>
        Public ReadOnly Property LastSQLStatement() As String
            Get
                Return m_lastSQLStatement
            End Get
        End Property

        ''' <summary>
        ''' Defaults to the OLE DB connector.
        ''' </summary>
        Public Sub New()
            GetConnection()
            m_pcmd = Nothing
        End Sub

        Public Sub New(ByVal dbType As AbstractDbConnector.DbConnectorType)
            GetConnection(dbType)
        End Sub

        ''' <summary>
        ''' Must follow PrepareCommand; with no prepared command m_pcmd is Nothing and the first
        ''' line throws a NullReferenceException. Clearing and disposing lets the next
        ''' PrepareCommand start from a fresh command.
        ''' </summary>
        Public Sub ClosePrepareCommand()
            m_pcmd.Parameters.Clear()
            m_pcmd.Dispose()
            m_pcmd = Nothing
        End Sub

        ''' <summary>
        ''' Parameters are added afterwards with AddParameter. With storeProc True, sql is taken as
        ''' a procedure name rather than statement text.
        ''' </summary>
        Public Sub PrepareCommand(ByVal sql As String, Optional ByVal storeProc As Boolean = False)

            Select Case m_dbConnector.Type
                Case AbstractDbConnector.DbConnectorType.dbctOleDb
                    m_pcmd = GetOleDbCommand(m_conn, sql)
                Case AbstractDbConnector.DbConnectorType.dbctOracleDb
                    m_pcmd = GetOracleCommand(m_conn, sql)
                Case Else
                    Throw New Exception(MSG_INVALID_CONN_TYPE)
            End Select

            If (storeProc) Then
                m_pcmd.CommandType = CommandType.StoredProcedure
            End If

        End Sub

        Public Sub ClearParameters()
            m_pcmd.Parameters.Clear()
        End Sub

        ''' <summary>
        ''' Returns the provider's affected-row count; unlike ExecuteNonQuery it writes no count to
        ''' the log.
        ''' </summary>
        Public Function ExecuteNonQueryWithPCmd() As Integer

            If Not m_pcmd Is Nothing Then
                Return m_pcmd.ExecuteNonQuery()
            End If

            Throw New Exception(MSG_CMD_NOT_PREPARED)
        End Function

        ''' <summary>
        ''' The adapter uses m_pcmd as its select command, so the parameters added with AddParameter
        ''' are sent with the query.
        ''' </summary>
        Public Function GetDataSetWithPCmd() As DataSet

            Dim data As DataSet

            Select Case m_dbConnector.Type
                Case AbstractDbConnector.DbConnectorType.dbctOleDb
                    Dim da As OleDbDataAdapter

                    data = New DataSet()
                    da = New OleDbDataAdapter(m_pcmd)
                    da.Fill(data)
                    da.Dispose()
                    da = Nothing

                    Return data
                Case AbstractDbConnector.DbConnectorType.dbctOracleDb
                    Dim da As OracleDataAdapter

                    data = New DataSet()
                    da = New OracleDataAdapter(m_pcmd)
                    da.Fill(data)
                    da.Dispose()
                    da = Nothing

                    Return data
                Case Else
                    Throw New Exception(MSG_INVALID_CONN_TYPE)

            End Select
        End Function

        ''' <summary>
        ''' Detaches the first table from its DataSet so the DataSet can be disposed while the table
        ''' is returned; a command that yields no result set leaves Tables empty and indexing item 0
        ''' throws.
        ''' </summary>
        Public Function GetDataTableWithPCmd() As DataTable

            Dim ds As DataSet
            Dim dt As DataTable

            ds = GetDataSetWithPCmd()

            dt = ds.Tables(0)
            ds.Tables.Remove(dt)
            dt.Dispose()

            ds.Dispose()

            Return dt

        End Function

        ''' <summary>
        ''' Numbering starts at 1, so DATA_TYPE_DOUBLE is 2, DATA_TYPE_STRING 3 and DATA_TYPE_DATE
        ''' 4.
        ''' </summary>
        Public Enum DataType
            DATA_TYPE_LONG = 1
            DATA_TYPE_DOUBLE
            DATA_TYPE_STRING
            DATA_TYPE_DATE
        End Enum

        ''' <summary>
        ''' Adds to m_pcmd, so PrepareCommand must run first. The type argument appears only in the
        ''' log line; the provider infers the parameter type from value. Returns the position from
        ''' Parameters.Add, for example 0 for the first parameter after PrepareCommand or
        ''' ClearParameters.
        ''' </summary>
        Public Function AddParameter(ByVal name As String, ByVal value As Object, ByVal type As DataType) As Integer
            Dim oleParam As OleDbParameter
            Dim oracleParam As OracleParameter

            Dim sb As New StringBuilder()
            sb.Append("[Parameter] [TYPE=")
            ' CStr of the enum writes its number, so AddParameter("ID", 7,
            ' DataType.DATA_TYPE_LONG) logs "[Parameter] [TYPE=1] ID=7".
            sb.Append(CStr(type))
            sb.Append("] ")
            sb.Append(name)
            sb.Append("=")
            ' Convert.ToString gives an empty string for values such as DBNull.Value, so the
            ' parameter is still added.
            sb.Append(Convert.ToString(value))
            LogSQL(sb.ToString())

            Select Case m_dbConnector.Type
                Case AbstractDbConnector.DbConnectorType.dbctOleDb
                    oleParam = New OleDbParameter(name, value)
                    Return m_pcmd.Parameters.Add(oleParam)
                Case AbstractDbConnector.DbConnectorType.dbctOracleDb
                    oracleParam = New OracleParameter(name, value)
                    Return m_pcmd.Parameters.Add(oracleParam)
                Case Else
                    Throw New Exception(MSG_INVALID_CONN_TYPE)

            End Select
        End Function

        ''' <summary>
        ''' A connection never obtained counts as closed; only the Closed state gives True, so Open,
        ''' Connecting or Broken give False.
        ''' </summary>
        Public Function IsConnectionClosed() As Boolean

            If (m_conn Is Nothing) Then Return True

            Return IIf(m_conn.State.Equals(ConnectionState.Closed), True, False)

        End Function

        ''' <summary>
        ''' An unknown dbType makes the factory return Nothing, so reading Conn throws a
        ''' NullReferenceException. Any exception raised while the connector opens its connection
        ''' reaches the caller.
        ''' </summary>
        Private Sub GetConnection(ByVal dbType As AbstractDbConnector.DbConnectorType)
            Dim factory As New DbConnectorFactory()

            Try
                m_dbConnector = factory.GetConnector(dbType)
                m_conn = m_dbConnector.Conn
                m_transaction = Nothing
                factory = Nothing

            Catch cause As OleDbException
                Throw cause
            End Try

        End Sub

        Private Sub GetConnection()
            GetConnection(AbstractDbConnector.DbConnectorType.dbctOleDb)
        End Sub

        ''' <summary>
        ''' Both builders share this sequence: log, record as last statement, then bind the current
        ''' transaction so the command runs inside it when one is open.
        ''' </summary>
        Private Function GetOleDbCommand(ByRef oleConn As OleDbConnection, ByRef sql As String) As OleDbCommand
            LogSQL(sql)
            m_lastSQLStatement = sql

            Dim cmd As OleDbCommand = oleConn.CreateCommand()
            cmd.Transaction = m_transaction
            cmd.CommandText = sql

            Return cmd
        End Function

        Private Function GetOracleCommand(ByRef oraConn As OracleConnection, ByRef sql As String) As OracleCommand
            LogSQL(sql)
            m_lastSQLStatement = sql

            Dim cmd As OracleCommand = oraConn.CreateCommand()
            cmd.Transaction = m_transaction
            cmd.CommandText = sql

            Return cmd
        End Function

        ''' <summary>
        ''' The caller owns the returned reader and closes it when done; the connection itself stays
        ''' open.
        ''' </summary>
        Public Function ExecuteReader(ByVal sql As String) As IDataReader

            Select Case m_dbConnector.Type
                Case AbstractDbConnector.DbConnectorType.dbctOleDb

                    Dim cmd As OleDbCommand = GetOleDbCommand(m_conn, sql)
                    Dim dr As OleDbDataReader = cmd.ExecuteReader()
                    cmd.Dispose()
                    cmd = Nothing

                    Return dr

                Case AbstractDbConnector.DbConnectorType.dbctOracleDb

                    Dim cmd As OracleCommand = GetOracleCommand(m_conn, sql)
                    Dim dr As OracleDataReader = cmd.ExecuteReader()
                    cmd.Dispose()
                    cmd = Nothing

                    Return dr

                Case Else
                    Throw New Exception(MSG_INVALID_CONN_TYPE)

            End Select

        End Function

        ''' <summary>
        ''' Fill places each result set in its own table, named "Table", "Table1" and so on.
        ''' </summary>
        Public Function GetDataSet(ByVal sql As String) As DataSet

            Select Case m_dbConnector.Type
                Case AbstractDbConnector.DbConnectorType.dbctOleDb
                    Dim ds As New DataSet()
                    Dim cmd As OleDbCommand = GetOleDbCommand(m_conn, sql)
                    Dim da As New OleDbDataAdapter(cmd)
                    da.Fill(ds)
                    da.Dispose()
                    da = Nothing
                    cmd.Dispose()
                    cmd = Nothing
                    Return ds
                Case AbstractDbConnector.DbConnectorType.dbctOracleDb
                    Dim ds As New DataSet()
                    Dim cmd As OracleCommand = GetOracleCommand(m_conn, sql)
                    Dim da As New OracleDataAdapter(cmd)
                    da.Fill(ds)
                    da.Dispose()
                    da = Nothing
                    cmd.Dispose()
                    cmd = Nothing
                    Return ds
                Case Else
                    Throw New Exception(MSG_INVALID_CONN_TYPE)
            End Select

        End Function

        ''' <summary>
        ''' fromIndex is the zero-based first row kept and maxRecords, given as text, is the row
        ''' limit; fromIndex 20 with maxRecords "10" keeps rows 20 to 29 in a table named "Table".
        ''' CInt throws on text that is not a number, and a limit of 0 keeps every row from
        ''' fromIndex on.
        ''' </summary>
        Public Function GetDataSet(ByVal sql As String, ByVal fromIndex As Integer, ByVal maxRecords As String) As DataSet

            Select Case m_dbConnector.Type
                Case AbstractDbConnector.DbConnectorType.dbctOleDb
                    Dim ds As New DataSet()
                    Dim cmd As OleDbCommand = GetOleDbCommand(m_conn, sql)
                    Dim da As New OleDbDataAdapter(cmd)
                    da.Fill(ds, fromIndex, CInt(maxRecords), "Table")
                    da.Dispose()
                    da = Nothing
                    cmd.Dispose()
                    cmd = Nothing
                    Return ds
                Case AbstractDbConnector.DbConnectorType.dbctOracleDb
                    Dim ds As New DataSet()
                    Dim cmd As OracleCommand = GetOracleCommand(m_conn, sql)
                    Dim da As New OracleDataAdapter(cmd)
                    da.Fill(ds, fromIndex, CInt(maxRecords), "Table")
                    da.Dispose()
                    da = Nothing
                    cmd.Dispose()
                    cmd = Nothing
                    Return ds
                Case Else
                    Throw New Exception(MSG_INVALID_CONN_TYPE)
            End Select

        End Function

        ''' <summary>
        ''' Same detaching as GetDataTableWithPCmd, followed by a log line with the row count, for
        ''' example "[CNT] 3 row(s) returned".
        ''' </summary>
        Public Function GetDataTable(ByVal sql As String) As DataTable

            Dim ds As DataSet
            Dim dt As DataTable

            ds = GetDataSet(sql)

            dt = ds.Tables(0)
            ds.Tables.Remove(dt)
            dt.Dispose()

            ds.Dispose()

            Logger.LogInfo(String.Format("[CNT] {0} row(s) returned", CStr(dt.Rows.Count)))

            Return dt

        End Function

        ''' <summary>
        ''' Runs the statement, logs the affected-row count through LogAffectedCount and returns it.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal sql As String) As Integer

            Select Case m_dbConnector.Type
                Case AbstractDbConnector.DbConnectorType.dbctOleDb
                    Dim cmd As OleDbCommand = GetOleDbCommand(m_conn, sql)
                    Dim c As Integer = cmd.ExecuteNonQuery()
                    cmd.Dispose()
                    LogAffectedCount(c)
                    Return c
                Case AbstractDbConnector.DbConnectorType.dbctOracleDb
                    Dim cmd As OracleCommand = GetOracleCommand(m_conn, sql)
                    Dim c As Integer = cmd.ExecuteNonQuery()
                    cmd.Dispose()
                    LogAffectedCount(c)
                    Return c
                Case Else
                    Throw New Exception(MSG_INVALID_CONN_TYPE)

            End Select

        End Function

        ''' <summary>
        ''' Only OLE DB connections support this overload; on an Oracle connection it throws the
        ''' invalid-connector message.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal sql As String, ByVal oleParameter As OleDbParameter) As Integer
            Select Case m_dbConnector.Type
                Case AbstractDbConnector.DbConnectorType.dbctOleDb
                    Dim cmd As OleDbCommand = GetOleDbCommand(m_conn, sql)
                    cmd.Parameters.Add(oleParameter)
                    Dim c As Integer = cmd.ExecuteNonQuery()
                    cmd.Dispose()
                    LogAffectedCount(c)
                    Return c
                Case Else
                    Throw New Exception(MSG_INVALID_CONN_TYPE)
            End Select

        End Function

        Protected Sub LogAffectedCount(ByVal c As Integer)
            Logger.LogInfo(String.Format("[CNT] {0} row(s) affected", c))
        End Sub

        ''' <summary>
        ''' Commands built from here on join the transaction; the prepared command joins only if
        ''' PrepareCommand runs after this call.
        ''' </summary>
        Public Sub BeginTrans()
            m_transaction = m_conn.BeginTransaction()
        End Sub

        ''' <summary>
        ''' With no open transaction this does nothing, so callers may call it unconditionally.
        ''' </summary>
        Public Sub CommitTrans()
            If (Not m_transaction Is Nothing) Then
                m_transaction.Commit()
                m_transaction.Dispose()
                m_transaction = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Same no-op rule as CommitTrans; CloseConnection relies on it.
        ''' </summary>
        Public Sub RollbackTrans()
            If (Not m_transaction Is Nothing) Then
                m_transaction.Rollback()
                m_transaction.Dispose()
                m_transaction = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Rolling back before Close means work not committed by CommitTrans is discarded. An
        ''' already closed connection is left untouched, and any transaction reference stays as it
        ''' is.
        ''' </summary>
        Public Sub CloseConnection()
            Select Case m_dbConnector.Type
                Case AbstractDbConnector.DbConnectorType.dbctOleDb
                    Dim oleConn As OleDbConnection
                    oleConn = m_conn
                    If (Not oleConn.State = ConnectionState.Closed) Then
                        RollbackTrans()
                        oleConn.Close()
                    End If
                Case AbstractDbConnector.DbConnectorType.dbctOracleDb
                    Dim oraConn As OracleConnection
                    oraConn = m_conn
                    If (Not oraConn.State = ConnectionState.Closed) Then
                        RollbackTrans()
                        oraConn.Close()
                    End If
                Case Else
                    Throw New Exception(MSG_INVALID_CONN_TYPE)
            End Select

        End Sub

        ''' <summary>
        ''' The scalar is the first column of the first row. The raw value, which may be Nothing or
        ''' DBNull, goes through Formatter.ReplaceDBNull before it is returned.
        ''' </summary>
        Public Function ExecuteScalar(ByVal sql As String) As Object

            Dim obj As Object
            Select Case m_dbConnector.Type
                Case AbstractDbConnector.DbConnectorType.dbctOleDb
                    Dim cmd As OleDbCommand = GetOleDbCommand(m_conn, sql)
                    obj = cmd.ExecuteScalar()
                    cmd.Dispose()
                    Return Formatter.ReplaceDBNull(obj)
                Case AbstractDbConnector.DbConnectorType.dbctOracleDb
                    Dim cmd As OracleCommand = GetOracleCommand(m_conn, sql)
                    obj = cmd.ExecuteScalar()
                    cmd.Dispose()
                    Return Formatter.ReplaceDBNull(obj)
                Case Else
                    Throw New Exception(MSG_INVALID_CONN_TYPE)
            End Select
        End Function

        ''' <summary>
        ''' Runs the prepared command with its parameters. Without PrepareCommand it throws the
        ''' not-prepared message, and an unknown connector type throws an exception with no message.
        ''' </summary>
        Public Function ExecuteScalarWithPCmd() As Object

            If (Not m_pcmd Is Nothing) Then
                Select Case m_dbConnector.Type
                    Case AbstractDbConnector.DbConnectorType.dbctOleDb
                        Return Formatter.ReplaceDBNull(CType(m_pcmd, OleDbCommand).ExecuteScalar())
                    Case AbstractDbConnector.DbConnectorType.dbctOracleDb
                        Return Formatter.ReplaceDBNull(CType(m_pcmd, OracleCommand).ExecuteScalar())
                    Case Else
                        Throw New Exception()
                End Select
            End If

            Throw New Exception(MSG_CMD_NOT_PREPARED)
        End Function

        ''' <summary>
        ''' The DEBUG setting is compared case-insensitively with "TRUE". When it matches, the line
        ''' gets an [SQL] prefix, plus a [TX] tag inside a transaction, as in "[SQL] [TX] DELETE
        ''' ...". Otherwise the bare SQL is written, and a missing setting compares unequal and
        ''' takes that bare path. Debug.WriteLine output appears only in builds with the DEBUG
        ''' symbol defined.
        ''' </summary>
        Protected Sub LogSQL(ByVal sql As String)
            If String.Compare(ConfigManager.GetConfig("DEBUG"), "TRUE", True) = 0 Then
                Dim sb As New StringBuilder()
                sb.Append("[SQL] ")
                If Not Me.m_transaction Is Nothing Then
                    sb.Append("[TX] ")
                End If
                sb.Append(sql)
                Debug.WriteLine(sb.ToString())
            Else
                Debug.WriteLine(sql)
            End If

        End Sub

        ''' <summary>
        ''' True from BeginTrans until CommitTrans, RollbackTrans or CloseConnection clears the
        ''' transaction.
        ''' </summary>
        Public ReadOnly Property InTransaction() As Boolean
            Get
                If (Me.m_transaction Is Nothing) Then
                    Return False
                End If

                Return True
            End Get
        End Property

    End Class

End Namespace
