Imports Xunit
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Email.Handler

''' <summary>The mail merge of a campaign mail, as MELRANIXEmailHandler builds the message to send.</summary>
Public Class MailMergeTests
    <Fact>
    Public Sub MergesEmailNameAndCustomCaption()
        Dim campaign As New CampaignRO
        campaign.FLD_SEND_TYPE = "1"
        campaign.FLD_EMAIL_SUBJECT = "News for [@Name]"
        Dim header As New CampaignDtlRO
        header.FLD_EMAIL = "Email"
        header.FLD_USER_NAME = "Name"
        header.FLD_CUSTOM_1 = "City"
        Dim contact As New CampaignDtlRO
        contact.FLD_EMAIL = "ann@x.org"
        contact.FLD_USER_NAME = "Ann"
        contact.FLD_CUSTOM_1 = "Paris"
        Dim sendTo As New CampaignDtlTO
        sendTo.AddRecord(contact)
        Dim doc As New mshtml.HTMLDocument
        doc.write("<p>Dear [@Name] ([@Email]), see you in [@City] or [@Town].</p>")

        Dim handler As New MELRANIXEmailHandler("SMTP", "127.0.0.1", "25", "", "", EmailHandler.sendCharSet.UTF8, EmailHandler.sendMessageEncoding.Base64)
        Dim message As Lesnikowski.Mail.ISimpleMailMessage = handler.CreateMailMessage("me@x.org", "ann@x.org", New ArrayList, "", campaign, sendTo, doc, header)

        Assert.Equal("News for Ann", message.Subject)
        Assert.Contains("Dear Ann (ann@x.org), see you in Paris or [@Town].", message.HtmlDataString)
        Assert.Equal("ann@x.org", message.To(0).Address)
    End Sub

    <Fact>
    Public Sub CampaignSendAfterATestSendOnTheSameHandler_IsMerged()
        Dim campaign As New CampaignRO With {.FLD_SEND_TYPE = "1", .FLD_EMAIL_SUBJECT = "News for [@Name]", .FLD_SEND_FROM = "me@x.org", .FLD_REPLY_TO = "me@x.org", .FLD_SENDER_NAME = "Me", .FLD_EMAIL_TYPE = "1"}
        Dim header As New CampaignDtlRO With {.FLD_EMAIL = "Email", .FLD_USER_NAME = "Name"}
        Dim sendTo As New CampaignDtlTO
        sendTo.AddRecord(New CampaignDtlRO With {.FLD_EMAIL = "ann@x.org", .FLD_USER_NAME = "Ann"})
        Using mail As New MailServers()
            Dim handler As New MELRANIXEmailHandler("SMTP", "127.0.0.1", mail.SmtpPort.ToString(), "", "", EmailHandler.sendCharSet.UTF8, EmailHandler.sendMessageEncoding.Base64)
            Dim doc As New mshtml.HTMLDocument
            doc.write("<p>Dear [@Name]</p>")
            Assert.True(handler.SendEmail(campaign, "me@x.org", doc, "", New ArrayList))
            doc = New mshtml.HTMLDocument
            doc.write("<p>Dear [@Name]</p>")
            Assert.True(handler.SendEmail(campaign, sendTo, doc, header, "", New ArrayList))

            Assert.Contains(mail.Messages("melranix"), Function(f) IO.File.ReadAllText(f).Contains("Subject: News for Ann"))
        End Using
    End Sub
End Class
