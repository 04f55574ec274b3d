Option Strict Off
Imports System
Imports Infrastructure
Imports Infrastructure.Application
Imports Infrastructure.Db
Imports System.Data
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign.Dao

Namespace Campaign.Handler
    ''' <summary>
    ''' Business layer for campaigns. Each call is forwarded to one CampaignDao, and the overridden
    ''' hooks hand the session's client info and transaction to that DAO and close its connection.
    ''' </summary>
    Public Class CampaignHandler
        Inherits AppHandler

        ''' <summary>
        ''' This DAO is created once per handler and shared by every method, so the transaction and
        ''' client info set on it apply to all of them.
        ''' </summary>
        Protected m_Dao As CampaignDao

        Public Sub New(ByVal ci As AppSession)
            MyBase.New(ci)
            Me.m_Dao = New CampaignDao
        End Sub

        'Set Client Information
        Protected Overrides Sub SetDaoClientInfo()
            ' Copies the session's ClientInfo to the DAO before it does any work.
            Me.m_Dao.ClientInfo = Me.ClientInfo
        End Sub

        Public Function SearchCount(ByVal criteria As CampaignRO) As Long
            ' criteria.TableName is "campaign" for any CampaignRO, because the constructor sets
            ' it.
            Return Me.m_Dao.SelectCount(criteria.TableName, criteria, True)
        End Function

        Public Function Search(ByVal criteria As CampaignRO) As DataTable
            Return Me.m_Dao.SearchByField(criteria)
        End Function

        Public Function SearchExistByField(ByVal criteria As CampaignRO) As Boolean
            Return Me.m_Dao.SearchExistByField(criteria)
        End Function

        Public Function Search(ByVal criteria As CampaignRO, ByVal orderBy As String) As DataTable
            Return Me.m_Dao.SearchByField(criteria, orderBy)
        End Function

        Public Function KeyExist(ByVal criteria As CampaignRO) As Boolean
            Return Me.m_Dao.Exists(criteria)
        End Function

        ''' <summary>
        ''' Returns True whenever the DAO call returns. A failure reaches the caller only as an
        ''' exception from the DAO.
        ''' </summary>
        Public Function Save(ByVal record As CampaignRO) As Boolean
            Me.m_Dao.Save(record)
            Return True
        End Function

        Public Function SaveMailList(ByVal record As CampaignDtlRO) As Boolean
            Return Me.m_Dao.SaveMailList(record)
        End Function

        ''' <summary>
        ''' Works the same way for detail records: the result is always True, and failures only
        ''' surface as exceptions.
        ''' </summary>
        Public Function Save(ByVal record As CampaignDtlRO) As Boolean
            Me.m_Dao.Save(record)
            Return True
        End Function

        Protected Overrides Sub RemoveDao()
            Me.m_Dao.CloseDbConn()
        End Sub

        Protected Overrides Sub SetDaoTransaction()
            ' Passes m_AppTrans to the DAO so its statements join the handler's transaction.
            Me.m_Dao.SetTransaction(Me.m_AppTrans)
        End Sub

        '----------- CampaignDtlHandler----------
        Public Function FindDtlByField(ByVal criteria As CampaignDtlRO) As CampaignDtlTO
            Return m_Dao.FindDtlByField(criteria)
        End Function

        '----------- AttachmentLHandler----------
        Public Function FindAttachmentByField(ByVal criteria As AttachmentRO) As AttachmentTO
            Return m_Dao.FindAttachmentByField(criteria)
        End Function

        'Find Camapign By Primary Key
        Public Function FindByPK(ByVal criteria As CampaignRO) As CampaignRO
            Return CType(m_Dao.FindByPrimaryKey(criteria), CampaignRO)
        End Function

        Public Function UpdateOptOut(ByVal criteria As String) As Boolean
            Return m_Dao.UpdateOptOut(criteria)
        End Function

        Public Function CreateMailListTable(ByVal strTableName As String) As Boolean
            Return Me.m_Dao.CreateMailListTable(strTableName)
        End Function

        Public Function MailListTableExist(ByVal strTableName As String) As Boolean
            Return Me.m_Dao.MailListTableExist(strTableName)
        End Function

        Public Function FindByField4CampaignID(ByVal campaignRO As CampaignRO) As CampaignTO
            Return m_Dao.FindByField4CampaignID(campaignRO)
        End Function

        ''' <summary>
        ''' Delegates to the string overload, using the record's FLD_CAMPAIGN_ID.
        ''' </summary>
        Function GetMailListTableName(ByVal campaignRO As CampaignRO) As String
            Return GetMailListTableName(campaignRO.FLD_CAMPAIGN_ID)
        End Function

        Public Function GetMailListTableName(ByVal campaignID As String) As String
            ' The table name is CampaignDtlRO.TABLE_NAME_PREFIX followed by the id. For example,
            ' id "42" gives the prefix with "42" appended. A Nothing id leaves just the prefix.
            Return CampaignDtlRO.TABLE_NAME_PREFIX + campaignID
        End Function

        ''' <summary>
        ''' Drops the mail-list table first, then deletes the campaign row. If the row is missing,
        ''' the result is False even though the table is already dropped. If the drop returns False,
        ''' the function ends without a Return and gives False.
        ''' </summary>
        Public Function DropMailListTable(ByVal campaignId As String) As Boolean
            If (Me.m_Dao.DropMailListTable(Me.GetMailListTableName(campaignId))) Then
                Dim campaign As New CampaignRO
                campaign.FLD_CAMPAIGN_ID = campaignId
                If (KeyExist(campaign)) Then
                    campaign = FindByPK(campaign)
                    ' Marks the loaded record with Delete(True); the Save that follows hands it to
                    ' the DAO.
                    campaign.Delete(True)
                    Save(campaign)
                    Return True
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Gathers the mail-list table names of every active campaign and passes them to the DAO in
        ''' a single transaction, together with both bounce lists. Nothing happens if no campaign
        ''' table comes back.
        ''' </summary>
        Public Sub UpdateDeadMailStatus(ByVal softBounce As ArrayList, ByVal hardBounce As ArrayList)
            ' A Nothing criteria is passed here to fetch the campaign list without filtering by an
            ' id.
            Dim campaignTable As CampaignTO = Me.FindByField4CampaignID(Nothing)
            If (Not campaignTable Is Nothing) Then
                Dim tableNames As ArrayList = New ArrayList
                Dim objCampaignRO As New CampaignRO
                Dim idx As Integer
                For idx = 0 To campaignTable.ActiveRecordCount - 1
                    objCampaignRO = campaignTable.ActiveRecord(idx)
                    tableNames.Add(Me.GetMailListTableName(objCampaignRO))
                Next
                Try
                    ' The DAO call is wrapped in begin/commit so that every mail-list table is
                    ' updated, or none is if the call fails.
                    Transaction.BeginTrans()
                    Me.m_Dao.UpdateDeadMailStatus(tableNames, softBounce, hardBounce)
                    Transaction.CommitTrans()
                Catch ex As Exception
                    ' Rolls back before rethrowing, so the caller still sees the original
                    ' exception.
                    Transaction.RollbackTrans()
                    Throw ex
                Finally
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Builds the same name as GetMailListTableName, but typed as Object.
        ''' </summary>
        Function GetTableName(ByVal campaignID As String) As Object
            Return CampaignDtlRO.TABLE_NAME_PREFIX + campaignID
        End Function

    End Class
End Namespace
