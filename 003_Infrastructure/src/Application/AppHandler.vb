' Gives subclasses a shared base for saving and deleting master/detail records through a RecordDao
' inside one AppTransaction. The constructor makes a private transaction and RecordDao and passes
' the session to that DAO. Assigning Transaction lets the handler join a transaction that is
' already open. The multi-step saves and deletes call BeginTrans, then either commit or roll back.
' After a rollback, the in-memory record status is also reset. Subclasses supply SetDaoTransaction
' and may override SetDaoClientInfo and RemoveDao to wire their own DAOs into the same transaction
' and session.
Imports Infrastructure.Db
Imports Infrastructure.Resource
Imports Infrastructure.Data
Imports Infrastructure.Data.Sql

Namespace Application

    Public MustInherit Class AppHandler

        ''' <summary>
        ''' Starts as a handler-owned, idle transaction. The Transaction setter can replace it with
        ''' a caller's transaction so that nested handlers share one connection.
        ''' </summary>
        Protected m_AppTrans As AppTransaction
        Protected m_RecordDao As RecordDao
        Protected m_ClientInfo As AppSession

        Public Sub New(ByVal clientInfo As AppSession)
            m_AppTrans = New AppTransaction
            m_RecordDao = New RecordDao
            m_ClientInfo = clientInfo
            ' The RecordDao needs the session from the start because the save methods run through
            ' it and nowhere else.
            m_RecordDao.ClientInfo = clientInfo
        End Sub

        Public Property ClientInfo() As AppSession
            Get
                Return m_ClientInfo
            End Get

            Set(ByVal Value As AppSession)
                'ALWAYS set the record dao client info
                m_ClientInfo = Value
                m_RecordDao.ClientInfo = Value
                ' Runs after the RecordDao already has the new session, so an override can copy it
                ' to other DAOs or set a different session on each one.
                SetDaoClientInfo()
            End Set
        End Property

        ''' <summary>
        ''' Called only from the Transaction setter, and only when the assigned transaction is
        ''' already active. Implementations attach their own DAOs to m_AppTrans here.
        ''' </summary>
        Protected MustOverride Sub SetDaoTransaction()

        Protected Overridable Sub RemoveDao()

        End Sub

        Public Sub Remove()
            ' Closes the RecordDao connection first, then lets the subclass release the DAOs it
            ' owns.
            m_RecordDao.CloseDbConn()
            RemoveDao()
        End Sub

        'NOTE: for handler that need to have a different clientinfo set for each of the dao
        'this function can be overriden so that each of the dao clientinfo is set accordingy
        'instead of assigning the same into each of the con
        Protected Overridable Sub SetDaoClientInfo()

        End Sub

        Public Property Transaction() As AppTransaction

            Get
                Return m_AppTrans
            End Get

            Set(ByVal Value As AppTransaction)
                m_AppTrans = Value
                ' A Nothing or idle transaction is stored without wiring any DAO. The DAOs are
                ' attached later, when a method here calls BeginTrans.
                If Not m_AppTrans Is Nothing Then
                    If m_AppTrans.IsInTransaction Then
                        SetRecordDaoTransaction()
                        ' With a shared transaction, the BeginTrans/CommitTrans pairs inside this
                        ' handler only change its nesting level. The commit happens when the
                        ' caller's outermost call brings the level back to zero.
                        SetDaoTransaction()
                    End If
                End If
            End Set

        End Property

        Protected Sub SetRecordDaoTransaction()
            m_RecordDao.SetTransaction(m_AppTrans)
        End Sub

        ''' <summary>
        ''' Neither single save opens a transaction. It joins one only if the RecordDao was already
        ''' given one through the Transaction setter or an earlier multi-step call.
        ''' </summary>
        Public Function SaveMaster(ByVal rec As RecordObject) As Integer
            Return m_RecordDao.Save(rec)
        End Function

        Public Function SaveDetail(ByVal tbl As TableObject) As Integer
            Return m_RecordDao.SaveAll(tbl)
        End Function

        ''' <summary>
        ''' keys and values are paired by index, so values must have at least as many entries as
        ''' keys. Every table gets the same AND-ed condition. For example, tables {"A","B"} with one
        ''' key produce two DELETEs that share one WHERE clause.
        ''' </summary>
        Public Sub DeleteAll(ByVal tables() As String, ByVal keys() As String, ByVal values() As Object)
            Dim builder As New SqlBuilder
            Dim group As New SqlConditionGroup(SqlElement.SqlRelationship.RELAnd)
            Dim keyIndex As Integer
            For keyIndex = 0 To keys.Length - 1
                group.AddCondition(New SqlCondition(keys(keyIndex), SqlElement.SqlOperator.OPREquals, values(keyIndex)))
            Next
            Dim condStr As String = group.ToSqlText(builder)
            Dim sql As String
            Dim tableIndex As Integer
            m_AppTrans.BeginTrans()
            'delete all tables in transaction
            Try
                For tableIndex = 0 To tables.Length - 1
                    sql = "DELETE FROM " & tables(tableIndex)
                    ' If the condition text is Nothing or blank, for example when keys is empty,
                    ' the DELETE has no WHERE and removes every row of the table.
                    If Not condStr Is Nothing AndAlso condStr.Trim.Length > 0 Then
                        sql = sql & " WHERE " & condStr
                    End If
                    m_AppTrans.GetDbConn.ExecuteNonQuery(sql)
                Next
                m_AppTrans.CommitTrans()
            Catch e As Exception
                ' One failing table rolls back the deletes already made on the earlier tables, and
                ' the error is then rethrown.
                m_AppTrans.RollbackTrans()
                Throw e
            End Try

        End Sub

        ''' <summary>
        ''' The three overloads below wrap a single master or detail in a one-element array and
        ''' forward to the array version.
        ''' </summary>
        Public Function SaveMasterDetail(ByVal level0 As RecordObject, ByVal level1 As TableObject) As Integer
            Dim m(0) As RecordObject
            m(0) = level0
            Dim d(0) As TableObject
            d(0) = level1
            Return SaveMasterDetail(m, d)
        End Function

        Public Function SaveMasterDetail(ByVal level0 As RecordObject, ByVal level1() As TableObject) As Integer
            Dim m(0) As RecordObject
            m(0) = level0
            Return SaveMasterDetail(m, level1)
        End Function

        Public Function SaveMasterDetail(ByVal level0() As RecordObject, ByVal level1 As TableObject) As Integer
            Dim d(0) As TableObject
            d(0) = level1
            Return SaveMasterDetail(level0, d)
        End Function

        Public Function SaveMasterDetail(ByVal level0() As RecordObject, ByVal level1() As TableObject) As Integer
            m_AppTrans.BeginTrans()
            ' Only the RecordDao is attached to the transaction here. Subclass DAOs join only
            ' through the Transaction setter.
            m_RecordDao.SetTransaction(m_AppTrans)
            Dim count, index As Integer
            Try
                count = 0
                For index = 0 To level0.Length - 1
                    ' count adds up the results of Save and SaveAll. For example, one master
                    ' returning 1 and a detail table returning 3 gives 4.
                    count = count + m_RecordDao.Save(level0(index))
                Next
                For index = 0 To level1.Length - 1
                    count = count + m_RecordDao.SaveAll(level1(index))
                Next
                m_AppTrans.CommitTrans()
                Return count
            Catch e As Exception
                ' The database is rolled back first. The statuses of every non-null master and
                ' detail object are then reset, so objects that were saved but never committed are
                ' no longer marked as saved.
                m_AppTrans.RollbackTrans()
                For index = 0 To level0.Length - 1
                    If Not level0(index) Is Nothing Then
                        level0(index).RollbackStatus()
                    End If
                Next
                For index = 0 To level1.Length - 1
                    If Not level1(index) Is Nothing Then
                        level1(index).RollbackStatus()
                    End If
                Next
                Throw e
            End Try
        End Function

        Public Function DeleteMasterDetail(ByVal level0 As RecordObject, ByVal level1 As TableObject) As Boolean
            Dim d(0) As TableObject
            d(0) = level1
            Return DeleteMasterDetail(level0, d)
        End Function

        Public Function DeleteMasterDetail(ByVal level0 As RecordObject, ByVal level1() As TableObject) As Boolean
            m_AppTrans.BeginTrans()
            m_RecordDao.SetTransaction(m_AppTrans)
            Dim index As Integer
            Try
                ' The detail records and then the master are marked deleted, and the deletes are saved.
                ' The result is True when the master's Save reports a nonzero row count.
                For index = 0 To level1.Length - 1
                    If Not level1(index) Is Nothing Then
                        level1(index).DeleteAllRecords()
                        m_RecordDao.SaveAll(level1(index))
                    End If
                Next
                level0.Delete(True)
                Dim result As Integer = m_RecordDao.Save(level0)
                m_AppTrans.CommitTrans()
                Return (result <> 0)
            Catch e As Exception

                m_AppTrans.RollbackTrans()
                ' Unlike the save path, the master's status is reset without a Nothing check, so
                ' this runs even when level0 is Nothing.
                level0.RollbackStatus()
                For index = 0 To level1.Length - 1
                    If Not level1(index) Is Nothing Then
                        level1(index).RollbackStatus()
                    End If
                Next
                Throw e
            End Try
        End Function

    End Class

End Namespace
