Imports Xunit
Imports MELRANIX.App.MailServerConfig.Entity
Imports MELRANIX.App.MailServerConfig.Handler

''' <summary>The settings of the 'SMTP' row, as the service (005), the main program (006) and the mail handler read them.</summary>
Public Class MailServerConfigHandlerTests
    <Fact>
    Public Sub BounceOptOutAndSmtpSettingsReadBack()
        Dim session = TestDb.NewSession()
        Dim handler As New MailServerConfigHandler(session)
        Dim row As New MailServerConfigRO
        row.FLD_SERVER_TYPE = "SMTP"
        row = handler.FindByPK(row)
        row.Modify()
        row.FLD_SETTING_1 = "127.0.0.1" : row.FLD_SETTING_10 = ""
        row.FLD_SETTING_2 = "smtpuser" : row.FLD_SETTING_3 = "smtppwd" : row.FLD_SETTING_33 = "0"
        row.FLD_SETTING_4 = "127.0.0.1" : row.FLD_SETTING_5 = "bounce" : row.FLD_SETTING_6 = "bpwd" : row.FLD_SETTING_11 = "1110"
        row.FLD_SETTING_18 = "1" : row.FLD_HARDBOUNCESSL = "0"
        row.FLD_SETTING_7 = "127.0.0.1" : row.FLD_SETTING_8 = "optout" : row.FLD_SETTING_9 = "opwd" : row.FLD_SETTING_12 = "1111"
        row.FLD_SETTING_21 = "1" : row.FLD_OUPOUTSSL = "1" : row.FLD_SETTING_13 = "optout@x.org"
        row.FLD_SETTING_22 = "Unsubscribe" : row.FLD_SETTING_23 = "Remove me" : row.FLD_SETTING_24 = "0" : row.FLD_SETTING_25 = "footer"
        handler.Save(row)

        Dim requestBounce As Boolean, host As String = "", user As String = "", pwd As String = "", port As Short, ssl As String = ""
        Assert.True(handler.GetBouncePOP3Config("SMTP", requestBounce, host, user, pwd, port, ssl))
        Assert.Equal({"True", "127.0.0.1", "bounce", "bpwd", "1110", "0"}, {CStr(requestBounce), host, user, pwd, CStr(port), ssl})
        Assert.True(handler.GetOptOutPOP3Config("SMTP", requestBounce, host, user, pwd, port, ssl))
        Assert.Equal({"True", "optout", "opwd", "1111", "1"}, {CStr(requestBounce), user, pwd, CStr(port), ssl})
        Dim subject As String = "", link As String = "", footer As String = "", address As String = "", needOptOut As Boolean
        Assert.True(handler.GetOptOutEmailConfig("SMTP", subject, link, footer, address, needOptOut))
        Assert.Equal({"Remove me", "Unsubscribe", "", "optout@x.org", "True"}, {subject, link, footer, address, CStr(needOptOut)})
        Dim smtpPort As String = ""
        Assert.True(handler.GetSMTPIncomingServerConfig("SMTP", host, smtpPort, user, pwd))
        Assert.Equal({"127.0.0.1", "25", "", ""}, {host, smtpPort, user, pwd})
        Assert.False(handler.GetSMTPIncomingServerConfig("POP3", host, smtpPort, user, pwd))
        handler.Remove()
    End Sub
End Class
