Imports Xunit
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign.Handler
Imports MELRANIX.App.BounceList.Handler

''' <summary>Campaigns and their mail_list tables, as 006's MainForm and ImportFileForm and the bounce form use them.</summary>
Public Class CampaignHandlerTests
    Private Shared Sub AddCampaign(ByVal session As Infrastructure.Application.AppSession, ByVal id As String, ByVal ParamArray emails() As String)
        Dim handler As New CampaignHandler(session)
        Dim campaign As New CampaignRO
        campaign.FLD_CAMPAIGN_ID = id
        campaign.FLD_CAMPAIGN_NAME = "Campaign " & id
        campaign.FLD_CREATE_DTTM = Date.Now
        campaign.FLD_EMAIL_CONTENT = "<p>" & New String("x"c, 1000) & "</p>"
        handler.Save(campaign)
        handler.CreateMailListTable(handler.GetMailListTableName(id))
        For Each email As String In emails
            Dim row As New CampaignDtlRO
            row.TableName = handler.GetTableName(id)
            row.FLD_EMAIL = email
            row.FLD_LIST_TYPE = "1"
            row.FLD_SUBSCRIBE = "1"
            row.FLD_STATUS = "1"
            row.FLD_DEAD_EMAIL = "0"
            handler.Save(row)
        Next
        handler.Remove()
    End Sub

    ''' <summary>The contact rows as 006's MainForm loads them: the campaign by its key, then its mail list.</summary>
    Private Shared Function MailList(ByVal session As Infrastructure.Application.AppSession, ByVal id As String) As CampaignDtlTO
        Dim handler As New CampaignHandler(session)
        Dim key As New CampaignRO
        key.FLD_CAMPAIGN_ID = id
        Dim criteria As New CampaignDtlRO
        criteria.TableName = handler.GetTableName(handler.FindByPK(key).FLD_CAMPAIGN_ID)
        criteria.FLD_LIST_TYPE = "1"
        Dim result As CampaignDtlTO = handler.FindDtlByField(criteria)
        handler.Remove()
        Return result
    End Function

    <Fact>
    Public Sub SavedCampaignAndItsMailListAreFound()
        Dim session = TestDb.NewSession()
        AddCampaign(session, "C1", "ann@x.org", "bob@x.org")

        Dim handler As New CampaignHandler(session)
        Dim key As New CampaignRO
        key.FLD_CAMPAIGN_ID = "C1"
        Dim found As CampaignRO = handler.FindByPK(key)
        handler.Remove()

        Assert.Equal("Campaign C1", found.FLD_CAMPAIGN_NAME)
        Assert.Equal(1007, found.FLD_EMAIL_CONTENT.Length)
        Dim list As CampaignDtlTO = MailList(session, "C1")
        Assert.Equal(2, list.ActiveRecordCount)
        Assert.Equal("ann@x.org", list(0).FLD_EMAIL)
    End Sub

    <Fact>
    Public Sub OptOutAndBounceStatusReachEveryCampaign()
        Dim session = TestDb.NewSession()
        AddCampaign(session, "C1", "ann@x.org", "bob@x.org", "cy@x.org")
        AddCampaign(session, "C2", "ann@x.org", "bob@x.org")

        Dim campaigns As New CampaignHandler(session)
        campaigns.UpdateOptOut(" 1=2  or email = 'ann@x.org'")
        campaigns.Remove()
        Dim bounced As New DataTable
        bounced.Columns.Add("Action")
        bounced.Columns.Add("email")
        bounced.Rows.Add("1", "bob@x.org")
        bounced.Rows.Add("0", "cy@x.org")
        Dim bounces As New BounceListHandler(session)
        bounces.UpdateMailList(bounced)
        bounces.Remove()

        For Each id As String In New String() {"C1", "C2"}
            Dim list As CampaignDtlTO = MailList(session, id)
            Assert.Equal("0", list(0).FLD_SUBSCRIBE)
            Assert.Equal("1", list(1).FLD_SUBSCRIBE)
            Assert.Equal("1", list(1).FLD_DEAD_EMAIL)
            Assert.Equal("3", list(1).FLD_STATUS)
        Next
        Assert.Equal("0", MailList(session, "C1")(2).FLD_DEAD_EMAIL)
        Assert.Equal("1", MailList(session, "C1")(2).FLD_STATUS)
    End Sub

    <Fact>
    Public Sub DropMailListTableRemovesTableAndCampaign()
        Dim session = TestDb.NewSession()
        AddCampaign(session, "C1", "ann@x.org")
        Dim handler As New CampaignHandler(session)
        Dim t As Infrastructure.Application.AppTransaction = handler.Transaction
        t.BeginTrans()
        handler.Transaction = t
        Dim dropped As Boolean = handler.DropMailListTable("C1")
        t.CommitTrans()

        Dim key As New CampaignRO
        key.FLD_CAMPAIGN_ID = "C1"
        Assert.True(dropped)
        Assert.False(handler.KeyExist(key))
        Assert.False(handler.MailListTableExist(handler.GetMailListTableName("C1")))
        Assert.False(handler.DropMailListTable("C1"))
        handler.Remove()
    End Sub
End Class
