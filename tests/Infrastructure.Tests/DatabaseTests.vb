Imports System.IO
Imports Infrastructure.Application
Imports Infrastructure.Data
Imports Infrastructure.Db
Imports Infrastructure.Resource
Imports Xunit

''' <summary>
''' The database jobs through 003's DbConn, RecordDao, AppTransaction and SequenceCatalog, over the Jet stand-in
''' (stubs/OleDb) on the PR-MMM.dbm that it makes from PR-MMM.sql in the test host's folder.
''' </summary>
Public Class DatabaseTests

    ''' <summary>A campaign row mapped as 004's CampaignRO maps it (only 003 is referenced here).</summary>
    Public Class CampaignRow
        Inherits ConcurrentRecordObject

        Public FLD_CAMPAIGN_ID As String
        Public FLD_CAMPAIGN_NAME As String
        Public FLD_CREATE_DTTM As Object

        Public Sub New()
            m_TableName = "campaign"
            SetPrimaryKey("campaign_id")
        End Sub
    End Class

    Private Shared Function Campaign(ByVal id As String) As CampaignRow
        Dim root As String = TestHost.Root
        Return New CampaignRow With {.FLD_CAMPAIGN_ID = id}
    End Function

    <Fact>
    Public Sub FirstConnectionMakesTheDatabaseFromTheSchema()
        For Each f As String In Directory.GetFiles(TestHost.Root, "PR-MMM.dbm*")
            File.Delete(f)
        Next
        Dim conn As New DbConn()
        Try
            Assert.True(File.Exists(Path.Combine(TestHost.Root, "PR-MMM.dbm")))
            Assert.Equal(CObj("127.0.0.1"), conn.ExecuteScalar("select SETTING_1 from mail_server_config_list where server_type = 'SMTP'"))
            Assert.Equal(1D, CDec(conn.ExecuteScalar("select count(*) from send_speed where is_default = '1'")))
        Finally
            conn.CloseConnection()
        End Try
    End Sub

    <Fact>
    Public Sub RecordDaoInsertsFindsSearchesUpdatesAndDeletes()
        Dim dao As New RecordDao()
        Dim created As New Date(2026, 3, 4, 5, 6, 7)
        Dim rec As CampaignRow = Campaign("R1")
        rec.FLD_CAMPAIGN_NAME = "Spring Sale"
        rec.FLD_CREATE_DTTM = created
        Try
            Assert.Equal(1, dao.Insert(rec))
            Dim found As CampaignRow = dao.FindByPrimaryKey(Campaign("r1"))
            Assert.Equal(CObj(created), found.FLD_CREATE_DTTM)

            ' UCASE(CAMPAIGN_NAME) LIKE UCASE('%ring sa%')
            Dim hits As New DataTable()
            Dim criteria As New CampaignRow With {.FLD_CAMPAIGN_NAME = "ring sa"}
            dao.SearchDataTable(hits, criteria, Nothing)
            Assert.Equal(1, hits.Rows.Count)

            found.FLD_CAMPAIGN_NAME = "Autumn"
            Assert.Equal(1, dao.Update(found))
            Assert.Equal("Autumn", CType(dao.FindByPrimaryKey(Campaign("R1")), CampaignRow).FLD_CAMPAIGN_NAME)
            Assert.Equal(1, dao.Delete(found))
            Assert.Null(dao.FindByPrimaryKey(Campaign("R1")))
        Finally
            dao.CloseDbConn()
        End Try
    End Sub

    <Fact>
    Public Sub TransactionRollsBackAndCommitsWhileAnotherConnectionReads()
        Dim trans As New AppTransaction()
        Dim dao As New RecordDao()
        Dim reader As New RecordDao()
        Dim rec As CampaignRow = Campaign("T1")
        Try
            trans.BeginTrans()
            dao.SetTransaction(trans)
            dao.Insert(rec)
            Assert.True(dao.Exists(rec))
            Assert.False(reader.Exists(rec))
            trans.RollbackTrans()
            Assert.False(reader.Exists(rec))

            trans.BeginTrans()
            dao.SetTransaction(trans)
            dao.Insert(rec)
            trans.CommitTrans()
            Assert.True(reader.Exists(rec))
            reader.Delete(rec)
        Finally
            reader.CloseDbConn()
            dao.CloseDbConn()
        End Try
    End Sub

    ''' <summary>As CampaignDao: the mail list table is made and dropped in a transaction, its existence probed
    ''' with "select *" through ExecuteNonQuery (>= 0 present, an exception missing); as in Jet, its text matches
    ''' without case and takes numbers as text.</summary>
    <Fact>
    Public Sub MailListTableIsCreatedProbedAndDroppedInTransactions()
        Dim root As String = TestHost.Root
        Dim trans As New AppTransaction()
        Dim conn As DbConn = Nothing
        Try
            trans.BeginTrans()
            Assert.True(trans.GetDbConn().ExecuteNonQuery("CREATE TABLE mail_list_D1 (email TEXT(255)  NOT NULL,status TEXT(255)  NOT NULL);") >= 0)
            trans.GetDbConn().ExecuteNonQuery("insert into mail_list_D1 (email, status) values ('a@b.c', '1')")
            trans.CommitTrans()

            conn = New DbConn()
            Assert.True(conn.ExecuteNonQuery("select * from mail_list_D1") >= 0)
            Assert.Equal(1, conn.ExecuteNonQuery("Update mail_list_D1 set status = 3 where  email in ('A@B.c')"))
            Assert.Equal(CObj("3"), conn.ExecuteScalar("select status from MAIL_LIST_D1"))

            trans.BeginTrans()
            Assert.True(trans.GetDbConn().ExecuteNonQuery("drop table mail_list_D1") >= 0)
            trans.CommitTrans()
            Assert.ThrowsAny(Of Exception)(Function() conn.ExecuteNonQuery("select * from mail_list_D1"))
        Finally
            If conn IsNot Nothing Then conn.CloseConnection()
        End Try
    End Sub

    <Fact>
    Public Sub SequenceCatalogGivesSuccessiveNumbers()
        Dim root As String = TestHost.Root
        Dim catalog As New SequenceCatalog(New AppSession())
        Dim first As Long = catalog.GetNextValue("bounceUndetermineID")
        Assert.Equal(first + 1, catalog.GetNextValue("bounceUndetermineID"))
        catalog.Remove()
    End Sub

End Class
