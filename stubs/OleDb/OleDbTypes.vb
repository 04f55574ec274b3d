' Stand-ins for the rest of System.Data.OleDb that the database code uses (Jet/Access through OLE DB, which Mono
' lacks): transaction, parameter, data adapter, data reader and exception, over Mono.Data.Sqlite.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbTransaction
        Implements IDbTransaction

        Private ReadOnly m_Inner As SqliteTransaction

        Friend Sub New(ByVal connection As OleDbConnection, ByVal inner As SqliteTransaction)
            Me.Connection = connection
            m_Inner = inner
        End Sub

        Public ReadOnly Property Connection As IDbConnection Implements IDbTransaction.Connection

        Public ReadOnly Property IsolationLevel As IsolationLevel Implements IDbTransaction.IsolationLevel
            Get
                Return m_Inner.IsolationLevel
            End Get
        End Property

        Public Sub Commit() Implements IDbTransaction.Commit
            m_Inner.Commit()
        End Sub

        Public Sub Rollback() Implements IDbTransaction.Rollback
            m_Inner.Rollback()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Inner.Dispose()
        End Sub
    End Class

    ''' <summary>Bound by position: the name is not matched against the SQL.</summary>
    Public Class OleDbParameter
        Public Sub New(ByVal name As String, ByVal value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits ArrayList
        Implements IDataParameterCollection

        Default Public Overloads Property Item(ByVal parameterName As String) As Object Implements IDataParameterCollection.Item
            Get
                Return MyBase.Item(IndexOf(parameterName))
            End Get
            Set(ByVal value As Object)
                MyBase.Item(IndexOf(parameterName)) = value
            End Set
        End Property

        Public Overloads Function IndexOf(ByVal parameterName As String) As Integer Implements IDataParameterCollection.IndexOf
            For i As Integer = 0 To Count - 1
                If String.Equals(CType(MyBase.Item(i), OleDbParameter).ParameterName, parameterName) Then Return i
            Next
            Return -1
        End Function

        Public Overloads Function Contains(ByVal parameterName As String) As Boolean Implements IDataParameterCollection.Contains
            Return IndexOf(parameterName) >= 0
        End Function

        Public Overloads Sub RemoveAt(ByVal parameterName As String) Implements IDataParameterCollection.RemoveAt
            RemoveAt(IndexOf(parameterName))
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Sub New(ByVal selectCommand As OleDbCommand)
            CType(Me, IDbDataAdapter).SelectCommand = selectCommand
        End Sub
    End Class

    ''' <summary>Reads the rows that OleDbCommand.ExecuteReader has already fetched (a DataTableReader, which is sealed).</summary>
    Public Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly m_Rows As DataTableReader

        Friend Sub New(ByVal rows As DataTable)
            m_Rows = New DataTableReader(rows)
        End Sub

        Public Overrides ReadOnly Property Depth() As Integer
            Get
                Return m_Rows.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount() As Integer
            Get
                Return m_Rows.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows() As Boolean
            Get
                Return m_Rows.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed() As Boolean
            Get
                Return m_Rows.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected() As Integer
            Get
                Return m_Rows.RecordsAffected
            End Get
        End Property

        Public Overrides Default ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return m_Rows.Item(ordinal)
            End Get
        End Property

        Public Overrides Default ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return m_Rows.Item(name)
            End Get
        End Property

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return m_Rows.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return m_Rows.GetByte(ordinal)
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return m_Rows.GetChar(ordinal)
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return m_Rows.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return m_Rows.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return m_Rows.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return m_Rows.GetDouble(ordinal)
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return m_Rows.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return m_Rows.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return m_Rows.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return m_Rows.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return m_Rows.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return m_Rows.GetInt64(ordinal)
        End Function

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return m_Rows.GetName(ordinal)
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return m_Rows.GetString(ordinal)
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return m_Rows.GetValue(ordinal)
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return m_Rows.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return m_Rows.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return m_Rows.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return m_Rows.GetOrdinal(name)
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return m_Rows.GetValues(values)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return m_Rows.GetEnumerator()
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Return m_Rows.GetSchemaTable()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return m_Rows.NextResult()
        End Function

        Public Overrides Function Read() As Boolean
            Return m_Rows.Read()
        End Function

        Public Overrides Sub Close()
            m_Rows.Close()
        End Sub
    End Class

    Public Class OleDbException
        Inherits DbException

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

End Namespace
