' Wraps one database connection and transaction with a nesting counter. The outermost BeginTrans
' opens a new DbConn and starts the database transaction, and inner calls only raise the level.
' CommitTrans and RollbackTrans each lower the level. Only the call that brings it to zero or
' below actually commits or rolls back, then closes and drops the connection.
Imports Infrastructure.Db

Namespace Application

    Public Class AppTransaction

        Private m_dbConn As DbConn
        Private m_inTrans As Boolean
        ''' <summary>
        ''' For example, BeginTrans twice gives level 2. The first commit only lowers it to 1, and
        ''' the second commits and closes.
        ''' </summary>
        Private m_level As Integer = 0

        Public Sub New()
            m_inTrans = False
        End Sub

        Public ReadOnly Property IsInTransaction() As Boolean
            Get
                Return m_inTrans
            End Get
        End Property

        Public Function GetDbConn() As DbConn
            ' Returns Nothing when no transaction is open, because the connection exists only
            ' between the outermost begin and its matching end.
            Return m_dbConn
        End Function

        Public Sub BeginTrans()
            If m_level <= 0 Then
                m_level = 0
                m_dbConn = New DbConn
                m_dbConn.BeginTrans()
                m_inTrans = True
            End If
            m_level = m_level + 1
        End Sub

        Public Sub RollbackTrans()
            m_level = m_level - 1
            If m_level <= 0 Then
                Try
                    m_dbConn.RollbackTrans()
                Finally
                    m_inTrans = False
                    CloseDbConnection()
                End Try
            End If
        End Sub

        Public Sub CommitTrans()
            m_level = m_level - 1
            If m_level <= 0 Then
                m_dbConn.CommitTrans()
                m_inTrans = False
                CloseDbConnection()
            End If
        End Sub

        Private Sub CloseDbConnection()
            m_dbConn.CloseConnection()
            m_dbConn = Nothing
        End Sub

    End Class

End Namespace
