Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports Infrastructure.Formatter
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign.Handler
Imports MELRANIX.App.MailServerConfig.Entity
Imports MELRANIX.App.MailServerConfig.Handler
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Main
Imports Xunit

''' <summary>The stand-in mail servers on ports of these tests.</summary>
Public Class SendMailServers
    Inherits MailServers
    Public Sub New()
        MyBase.New(10125, 11210, 10995)
    End Sub
End Class

''' <summary>
''' Sending a campaign from the main window and a test e-mail, through the SMTP server that the
''' 'SMTP' mail server settings name (the stand-in here).
''' </summary>
Public Class SendTests
    Implements IClassFixture(Of SendMailServers)
    Private Shared ReadOnly MainLabel As New ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MainForm).Assembly)
    Private ReadOnly m_Mail As SendMailServers
    Private ReadOnly m_Attachment As String

    Public Sub New(ByVal mail As SendMailServers)
        m_Mail = mail
        mail.Clear("melranix")
        m_Attachment = Path.Combine(TestHost.Root, "price-list.txt")
        File.WriteAllText(m_Attachment, "prices")
    End Sub

    ''' <summary>The texts of the messages the SMTP server has stored (any recipient lands in melranix).</summary>
    Private Function Received() As String()
        Return m_Mail.Messages("melranix").Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

    ''' <summary>The 'SMTP' row: server 127.0.0.1 at the port, sending speed (8 = no waits), POP before send, bounce handling.</summary>
    Private Sub SetMailServer(ByVal port As Integer, Optional ByVal speed As String = "8", Optional ByVal popBeforeSend As Boolean = False, Optional ByVal bounceHandling As Boolean = False)
        Dim handler As New MailServerConfigHandler(MainProgramTests.NewSession())
        Try
            Dim config As New MailServerConfigRO
            config.FLD_SERVER_TYPE = "SMTP"
            config = handler.FindByPK(config)
            config.Modify()
            config.FLD_SETTING_1 = "127.0.0.1" : config.FLD_SETTING_10 = port.ToString() : config.FLD_SETTING_14 = speed
            config.FLD_SETTING_26 = IIf(popBeforeSend, "1", "0") : config.FLD_SETTING_27 = "127.0.0.1"
            config.FLD_SETTING_28 = "melranix" : config.FLD_SETTING_29 = "melranix" : config.FLD_SETTING_30 = m_Mail.Pop3Port.ToString()
            config.FLD_SETTING_31 = "0" : config.FLD_SETTING_18 = IIf(bounceHandling, "1", "0")
            ' Plain SMTP without login, whatever other tests left.
            config.FLD_CONNECTSSL = "0" : config.FLD_SETTING_33 = "0"
            handler.Save(config)
        Finally
            handler.Remove()
        End Try
    End Sub

    ''' <summary>
    ''' The main window with a new campaign: mail merge on, subject and body with [@Name], one
    ''' attachment, and a recipient for each address (subscribed unless named in unsubscribed).
    ''' </summary>
    Private Function OpenCampaign(ByVal session As MELRANIXSession, ByVal emails() As String, Optional ByVal unsubscribed As String = "") As MainForm
        Dim main As MainForm = MainProgramTests.OpenMainWindow(session)
        Dim header As CampaignHeaderForm = Part(Of CampaignHeaderForm)(main, "m_frmCampaignHeaderForm")
        Part(Of TextBox)(header, "TxtCampaignName").Text = "Send " & Guid.NewGuid().ToString("N")
        Part(Of TextBox)(header, "TxtSendFromName").Text = "Sales"
        Part(Of TextBox)(header, "TxtSendFrom").Text = "sales@example.com"
        Part(Of CheckBox)(main, "ChkEnableMailMerge").Checked = True
        Part(Of TextBox)(main, "TxtSubject").Text = "Offer for [@Name]"
        Part(Of Object)(main, "HtmlEditorControl").BodyHtml = "<p>Dear [@Name],</p><p>our prices.</p>"
        Part(Of ListView)(main, "LVAttachment").Items.Add(New ListViewItem("price-list.txt") With {.Tag = m_Attachment})
        For Each email As String In emails
            Dim row As DataRow = main.dtEmail.NewRow()
            row(CampaignDtlImportRO.FN_EMAIL) = email
            row(CampaignDtlImportRO.FN_USER_NAME) = email.Split("@"c)(0)
            If email = unsubscribed Then row(CampaignDtlRO.FN_SUBSCRIBE) = "0"
            main.dtEmail.Rows.Add(row)
        Next
        Return main
    End Function

    ''' <summary>Send (toolbar 5), answering the save message, and waits for the run to end.</summary>
    Private Shared Sub Send(ByVal main As MainForm)
        Answering(DialogResult.OK, Sub() MainProgramTests.ClickToolbar(main, Infrastructure.InfConstant.TB_CMD_IDX_SEND))
        WaitFor(Function() Not main.m_timerChecker)
    End Sub

    ''' <summary>OK on the progress window, then File, Exit.</summary>
    Private Shared Sub CloseAll(ByVal main As MainForm)
        If main.m_progress IsNot Nothing Then Part(Of Button)(main.m_progress, "CmdOK").PerformClick()
        MainProgramTests.ExitProgram(main)
    End Sub

    Private Shared Function Statuses(ByVal main As MainForm) As String
        Return String.Join(",", main.dtEmail.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(CampaignDtlRO.FN_STATUS))))
    End Function

    ''' <summary>The saved statuses of the campaign's mail list and its success and fail counts.</summary>
    Private Shared Function Saved(ByVal main As MainForm) As String
        Dim handler As New CampaignHandler(main.MELRANIXSession)
        Try
            Dim id As String = Part(Of TextBox)(main, "TxtCampaignID").Text
            Dim campaign As New CampaignRO
            campaign.FLD_CAMPAIGN_ID = id
            campaign = handler.FindByPK(campaign)
            Dim criteria As New CampaignDtlRO
            criteria.TableName = CStr(handler.GetTableName(id))
            criteria.FLD_LIST_TYPE = "1"
            Dim list As CampaignDtlTO = handler.FindDtlByField(criteria)
            Return String.Join(",", Enumerable.Range(0, list.ActiveRecordCount).Select(Function(i) list.ActiveRecord(i).FLD_STATUS)) & _
                " " & ToDecimal(campaign.FLD_SUCCESS_COUNT) & "/" & ToDecimal(campaign.FLD_FAIL_COUNT)
        Finally
            handler.Remove()
        End Try
    End Function

    <Theory>
    <InlineData(False, "sales@example.com", "sales@example.com")>
    <InlineData(True, "bounce@send.test", "me@reply.test")>
    Public Sub CampaignSentFromTheMainWindowArrivesMergedWithItsAttachment(ByVal bounceHandling As Boolean, ByVal from As String, ByVal replyTo As String)
        SetMailServer(m_Mail.SmtpPort, bounceHandling:=bounceHandling)
        Dim main As MainForm = OpenCampaign(MainProgramTests.NewSession(), New String() {"ann@send.test", "bob@send.test", "cy@send.test"}, "bob@send.test")
        Try
            ' With bounce handling the mail goes out from the bounce address, replies go to the reply-to address.
            Dim header As CampaignHeaderForm = Part(Of CampaignHeaderForm)(main, "m_frmCampaignHeaderForm")
            Part(Of RadioButton)(header, "RdoNeedBounceHandling").Checked = bounceHandling
            Part(Of RadioButton)(header, "RdoNoBounceHandling").Checked = Not bounceHandling
            Part(Of TextBox)(header, "TxtBounceSendFrom").Text = "bounce@send.test"
            Part(Of TextBox)(header, "TxtReplyTo").Text = "me@reply.test"
            Send(main)
            Dim mails() As String = Received()
            Assert.Equal(2, mails.Length)
            Assert.Single(mails.Where(Function(m) m.Contains("Subject: Offer for ann") AndAlso m.Contains("To: ann <ann@send.test>")))
            Assert.Single(mails.Where(Function(m) m.Contains("Subject: Offer for cy")))
            Assert.All(mails, Sub(m) Assert.Contains("filename=price-list.txt", m))
            Assert.All(mails, Sub(m) Assert.Contains("From: Sales <" & from & ">", m))
            Assert.All(mails, Sub(m) Assert.Contains("Reply-To: Sales <" & replyTo & ">", m))
            Assert.Equal("0,1,0", Statuses(main))
            Assert.Equal("0,1,0 2/0", Saved(main))
            Assert.Equal(String.Format(MainLabel.GetString("SuccessFailStatus"), 2, 0), Part(Of StatusBarPanel)(main, "StatusPanel2").Text)
            ' OK on the progress window gives the main window back.
            Assert.False(main.Enabled)
            Part(Of Button)(main.m_progress, "CmdOK").PerformClick()
            Assert.True(main.Enabled)
            Assert.Null(main.m_progress)
        Finally
            CloseAll(main)
        End Try
    End Sub

    <Fact>
    Public Sub PausedResumedAndStoppedSendLeavesTheRestNotSent()
        ' Speed 0 waits 10 seconds between mails: Stop comes after the first.
        SetMailServer(m_Mail.SmtpPort, "0")
        Dim main As MainForm = OpenCampaign(MainProgramTests.NewSession(), New String() {"ann@send.test", "bob@send.test", "cy@send.test"})
        Try
            Answering(DialogResult.OK, Sub() Part(Of MenuItem)(main, "MenuSend").PerformClick())
            WaitFor(Function() Statuses(main) <> "1,1,1")
            ' Pause holds the run; Resume goes on with it (without POP before send).
            Part(Of Button)(main.m_progress, "CmdParse").PerformClick()
            Assert.False(Part(Of Timer)(main, "Timer1").Enabled)
            Assert.True(main.m_timerChecker)
            Part(Of Button)(main.m_progress, "CmdResume").PerformClick()
            Assert.True(Part(Of Button)(main.m_progress, "CmdParse").Visible)
            Assert.False(Part(Of Button)(main.m_progress, "CmdResume").Visible)
            Assert.True(Part(Of Timer)(main, "Timer1").Enabled)
            Assert.False(Part(Of Timer)(main, "PopConnectionTimer").Enabled)
            Part(Of Button)(main.m_progress, "CmdStop").PerformClick()
            Assert.False(main.m_timerChecker)
            Assert.Null(main.m_progress)
            Assert.Equal("0,1,1", Statuses(main))
            Assert.Equal("0,1,1 1/0", Saved(main))
            Assert.Single(Received())
        Finally
            CloseAll(main)
        End Try
    End Sub

    <Fact>
    Public Sub UnreachableServerMarksError()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim closedPort As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        SetMailServer(closedPort)
        Dim main As MainForm = OpenCampaign(MainProgramTests.NewSession(), New String() {"ann@send.test", "bob@send.test"})
        Try
            Send(main)
            Assert.Equal("2,2", Statuses(main))
            Assert.Equal("2,2 0/2", Saved(main))
        Finally
            CloseAll(main)
        End Try
    End Sub

    <Fact>
    Public Sub TrialSessionStopsAtTheSendLimit()
        SetMailServer(m_Mail.SmtpPort)
        Dim session As MELRANIXSession = MainProgramTests.NewSession()
        session.IsValidated = True
        session.IsTrailVersion = True
        Dim main As MainForm = OpenCampaign(session, New String() {"ann@send.test", "bob@send.test"})
        Try
            ' This session has sent to all but one of the recipients it may reach.
            GetType(MainForm).GetField("m_TrialSendCount", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(main, Infrastructure.InfConstant.MELRANIX_TRAIL_SEND_LIMIT - 1)
            Send(main)
            Assert.Equal("0,1", Statuses(main))
            Assert.Single(Received())
            Assert.Equal(String.Format(MainLabel.GetString("TrialSendLimit"), Infrastructure.InfConstant.MELRANIX_TRAIL_SEND_LIMIT), Part(Of Label)(main.m_progress, "LblProgress").Text)
        Finally
            CloseAll(main)
        End Try
    End Sub

    <Fact>
    Public Sub PopBeforeSendLogsInBeforeSending()
        SetMailServer(m_Mail.SmtpPort, popBeforeSend:=True)
        Dim main As MainForm = OpenCampaign(MainProgramTests.NewSession(), New String() {"ann@send.test"})
        Try
            Send(main)
            Assert.Equal("0", Statuses(main))
            Assert.Contains("Login: user=<melranix>", File.ReadAllText(Path.Combine(m_Mail.Folder, "dovecot.log")))
        Finally
            CloseAll(main)
        End Try
    End Sub

    <Fact>
    Public Sub TestEmailGoesToTheGivenAddressMergedForIt()
        SetMailServer(m_Mail.SmtpPort)
        Dim main As MainForm = OpenCampaign(MainProgramTests.NewSession(), New String() {"ann@send.test"})
        Try
            Dim shown As String = Answering(DialogResult.OK, Sub() Driving(Sub() Part(Of Button)(main, "CmdSendTest").PerformClick(),
                Dialog("SendTestEmailForm", Sub(f)
                    Part(Of TextBox)(f, "TxtEmailAddress").Text = "ann@send.test"
                    Part(Of Button)(f, "CmdSend").PerformClick()
                    Part(Of Button)(f, "CmdClose").PerformClick()
                End Sub)), GetType(SendTestEmailForm))
            Assert.Equal("A test email has been sent to ann@send.test." & Environment.NewLine, shown)
            Assert.Contains("Subject: Offer for ann", Received().Single())
            ' A test e-mail saves nothing.
            Assert.Equal("", Part(Of TextBox)(main, "TxtCampaignID").Text)
            Assert.Equal("1", Statuses(main))
        Finally
            CloseAll(main)
        End Try
    End Sub
End Class
