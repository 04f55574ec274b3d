Namespace BounceMsgList.Handler
Public Class BounceMsgListHandler
    Inherits Infrastructure.Application.AppHandler
    ''' <summary>
    ''' One DAO is created per handler. The base-class hooks below give it the client info and
    ''' transaction and close its connection.
    ''' </summary>
    Protected m_Dao As Dao.BounceMsgListDao

    Public Sub New(ByVal ci As Infrastructure.Application.AppSession)
        MyBase.New(ci)
        m_Dao = New Dao.BounceMsgListDao
    End Sub
#Region " Implementation of Base-class "
    Protected Overrides Sub SetDaoClientInfo()
        m_Dao.ClientInfo = ClientInfo
    End Sub
#End Region
#Region " Public Function "
    ''' <summary>
    ''' Counts the rows that criteria matches in the table named by criteria.TableName.
    ''' </summary>
    Public Function SearchCount(ByVal criteria As Entity.BounceMsgListRO) As Long
        Return Me.m_Dao.SelectCount(criteria.TableName, criteria, True)
    End Function
    Public Function Search(ByVal criteria As Entity.BounceMsgListRO) As DataTable
        Return m_Dao.SearchByField(criteria)
    End Function
    Public Function SearchExistByField(ByVal criteria As Entity.BounceMsgListRO) As Boolean
        Return m_Dao.SearchExistByField(criteria)
    End Function

    Public Function Search(ByVal criteria As Entity.BounceMsgListRO, ByVal orderBy As String) As DataTable
        Return m_Dao.SearchByField(criteria, orderBy)
    End Function
    Public Function KeyExist(ByVal criteria As Entity.BounceMsgListRO) As Boolean
        Return m_Dao.Exists(criteria)
    End Function

    ''' <summary>
    ''' Returns True whenever m_Dao.Save returns without throwing; the DAO's own outcome is not
    ''' passed on.
    ''' </summary>
    Public Function Save(ByVal record As Entity.BounceMsgListRO) As Boolean
        m_Dao.Save(record)
        Return True
    End Function
#End Region

#Region " Implementation of Base-class "
    ''' <summary>
    ''' Closes the DAO's connection when the base class removes the DAO.
    ''' </summary>
    Protected Overrides Sub RemoveDao()
        m_Dao.CloseDbConn()
    End Sub

    ''' <summary>
    ''' Passes m_AppTrans to the DAO so that its statements run in the handler's transaction.
    ''' </summary>
    Protected Overrides Sub SetDaoTransaction()
        m_Dao.SetTransaction(m_AppTrans)
    End Sub

#End Region

#Region " Additional Function "

    Public Function FindByPK(ByVal criteria As Entity.BounceMsgListRO) As Entity.BounceMsgListRO
        Return Me.m_Dao.FindByPrimaryKey(criteria)
    End Function

    Public Function FindDtlByField(ByVal criteria As Entity.BounceMsgListRO) As Entity.BounceMsgListTO
        Return Me.m_Dao.FindDtlByField(criteria)
    End Function
    ''' <summary>
    ''' Loads all messages with no field filter, sorted by bounce type and then by message, both
    ''' ascending. Messages of one bounce type therefore come out together, in message order.
    ''' </summary>
    Public Function FindDtlByField4BounceTypeMessage() As Entity.BounceMsgListTO

        Dim criteria As Entity.BounceMsgListRO = New Entity.BounceMsgListRO

        Return Me.m_dao.FindDtlByField(criteria, Entity.BounceMsgListRO.FN_BOUNCE_TYPE & " asc, " & Entity.BounceMsgListRO.FN_BOUNCE_MSG & " asc")

    End Function
#End Region
End Class
End Namespace
