Namespace OptOut.Handler
Public Class OptOutHandler
    Inherits Infrastructure.Application.AppHandler
    Protected m_Dao As Infrastructure.Db.RecordDao

    Public Sub New(ByVal ci As Infrastructure.Application.AppSession)
        MyBase.New(ci)
        m_Dao = New Infrastructure.Db.RecordDao
    End Sub

#Region " Public Function "
    Public Function KeyExist(ByVal criteria As Entity.OptOutRO) As Boolean
        Return m_Dao.Exists(criteria)
    End Function
    Public Function FindByPrimaryKey(ByVal criteria As Entity.OptOutRO) As Entity.OptOutRO
        Return Me.m_Dao.FindByPrimaryKey(criteria)
    End Function
    ''' <summary>Every opted-out address, in address order.</summary>
    Public Function FindAll() As Entity.OptOutTO
        Dim result As New Entity.OptOutTO
        m_Dao.SelectData(result, "", Entity.OptOutRO.FN_EMAIL)
        Return result
    End Function
    Public Function Save(ByVal record As Entity.OptOutUndetermineListRO) As Boolean
        m_Dao.Save(record)
        Return True
    End Function
#End Region

#Region " Implementation of Base-class "
    Protected Overrides Sub SetDaoClientInfo()
        m_Dao.ClientInfo = ClientInfo
    End Sub

    Protected Overrides Sub RemoveDao()
        m_Dao.CloseDbConn()
    End Sub

    Protected Overrides Sub SetDaoTransaction()
        m_Dao.SetTransaction(m_AppTrans)
    End Sub
#End Region

End Class
End Namespace
