Namespace BackupRestore.Handler
Public Class BackupRestoreHandler
    Inherits Infrastructure.Application.AppHandler
    Protected m_Dao As Dao.BackupRestoreDao

    Public Sub New(ByVal ci As Infrastructure.Application.AppSession)
        MyBase.New(ci)
        m_Dao = New Dao.BackupRestoreDao
    End Sub

#Region " Public Function "
    Public Function Search(ByVal criteria As Entity.BackupRestoreRO, ByVal orderBy As String) As DataTable
        Return m_Dao.SearchByField(criteria, orderBy)
    End Function
    Public Function KeyExist(ByVal criteria As Entity.BackupRestoreRO) As Boolean
        Return m_Dao.Exists(criteria)
    End Function

    Public Function Save(ByVal record As Entity.BackupRestoreRO) As Boolean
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
