Imports System.IO
Imports System.Reflection
Imports Infrastructure.Data
Imports Infrastructure.Db
Imports MELRANIX.App.BounceList.Entity
Imports MELRANIX.App.BounceMsgList.Entity
Imports MELRANIX.App.MailServerConfig.Entity
Imports MELRANIX.App.MailServerConfig.Handler
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.WinService
Imports Xunit

''' <summary>
''' The service's timer tick (both jobs, as the service runs them) against the stand-in POP3 server, with
''' the mailboxes set in the 'SMTP' row of mail_server_config_list: plain POP3Client, or SSL through Pop3.
''' </summary>
Public Class WinSerOptOutTests
    Implements IClassFixture(Of MailServers)
    Private ReadOnly m_Mail As MailServers

    Public Sub New(ByVal mail As MailServers)
        m_Mail = mail
        mail.Clear("optout", "bounce")
        File.Delete(Path.Combine(TestHost.Root, "PR-MMM.dbm"))
        For Each folder As String In New String() {"OptOut", "OptOut_Undetermine", "Bounce_Undetermine"}
            If Directory.Exists(Path.Combine(TestHost.Root, folder)) Then Directory.Delete(Path.Combine(TestHost.Root, folder), True)
        Next
    End Sub

    ''' <summary>One tick of the service's timer, with both mailboxes read over POP3 or POP3 over SSL.</summary>
    Private Sub Tick(ByVal ssl As Boolean)
        Dim service As New WinSerOptOut()
        Dim timer As System.Timers.Timer = GetType(WinSerOptOut).GetProperty("Timer1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(service)
        timer.Stop()
        Dim handler As New MailServerConfigHandler(GetType(WinSerOptOut).GetField("m_MELRANIXSession", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(service))
        Dim config As New MailServerConfigRO
        config.FLD_SERVER_TYPE = "SMTP"
        config = handler.FindByPK(config)
        config.FLD_SETTING_4 = "127.0.0.1" : config.FLD_SETTING_5 = "bounce" : config.FLD_SETTING_6 = "bounce" : config.FLD_SETTING_11 = m_Mail.Pop3Port.ToString()
        config.FLD_SETTING_7 = "127.0.0.1" : config.FLD_SETTING_8 = "optout" : config.FLD_SETTING_9 = "optout" : config.FLD_SETTING_12 = m_Mail.Pop3Port.ToString()
        config.FLD_SETTING_18 = "1" : config.FLD_SETTING_21 = "1"
        config.FLD_HARDBOUNCESSL = IIf(ssl, "1", "0") : config.FLD_OUPOUTSSL = IIf(ssl, "1", "0")
        config.Modify()
        handler.Save(config)
        handler.Remove()
        GetType(WinSerOptOut).GetMethod("Timer1_Elapsed", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(service, New Object() {Nothing, Nothing})
        timer.Stop()
        service.Dispose()
    End Sub

    Private Shared Function Rows(ByVal table As RecordObject, ByVal where As String, ByVal ParamArray values() As Object) As DataTable
        Dim conn As New DbConn()
        Try
            conn.PrepareCommand("SELECT * FROM " & table.TableName & where)
            For Each value As Object In values
                conn.AddParameter("p", value, DbConn.DataType.DATA_TYPE_STRING)
            Next
            Return conn.GetDataTableWithPCmd()
        Finally
            conn.CloseConnection()
        End Try
    End Function

    Private Shared Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        Dim conn As New DbConn()
        Try
            conn.PrepareCommand(sql)
            For Each value As Object In values
                conn.AddParameter("p", value, DbConn.DataType.DATA_TYPE_STRING)
            Next
            conn.ExecuteNonQueryWithPCmd()
        Finally
            conn.CloseConnection()
        End Try
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub OptOutMailbox_UnsubscribeReplyIsOptedOutAndOtherMailIsUndetermined(ByVal ssl As Boolean)
        m_Mail.Deliver("optout", "reader@example.com", "Re: Unsubscribe From Mailing List[reader@example.com]", "Please take me off.")
        m_Mail.Deliver("optout", "friend@example.com", "Hello", "Not a reply to the list.")
        m_Mail.Deliver("optout", "tagged@example.com", "[External] Re: Unsubscribe From Mailing List[tagged@example.com]", "Me too.")

        Tick(ssl)

        Assert.Equal(1, Rows(New OptOutRO, " WHERE email = ?", "reader@example.com").Rows.Count)
        Assert.Equal(1, Rows(New OptOutRO, " WHERE email = ?", "tagged@example.com").Rows.Count)
        ' The archived mail is the whole mail, headers included.
        Assert.Contains("Subject: Re: Unsubscribe From Mailing List", File.ReadAllText(Path.Combine(TestHost.Root, "OptOut", "reader@example.com", "reader@example.com_0000000001.eml")))
        Dim undetermined As DataTable = Rows(New OptOutUndetermineListRO, "")
        Assert.Equal("Hello", undetermined.Rows.Cast(Of DataRow).Single()("email_subject"))
        Assert.Equal("Not a reply to the list.", CStr(undetermined.Rows(0)("email_content")).Trim())
        Assert.True(File.Exists(Path.Combine(TestHost.Root, "OptOut_Undetermine", undetermined.Rows(0)("email_id") & ".eml")))
        Assert.Empty(m_Mail.Messages("optout"))
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub BounceMailbox_HardBounceOfOneAddressCountsAndTheRestIsUndetermined(ByVal ssl As Boolean)
        Dim hardPhrase As String = Rows(New BounceMsgListRO, " WHERE bounce_type = ?", "0").Rows(0)("bounce_msg")
        Execute("INSERT INTO " & New BounceListRO().TableName & " (email, bounce_type, count_hard_bounce, count_soft_bounce) VALUES (?, ?, ?, ?)", "dead@example.com", "0", 2, 0)
        Execute("INSERT INTO " & New BounceExcludeListRO().TableName & " (email) VALUES (?)", "postmaster@example.net")
        m_Mail.Deliver("bounce", "mailer-daemon@example.net", "Undelivered Mail", "This is the mail system." & vbCrLf & "<dead@example.com>: " & hardPhrase)
        m_Mail.Deliver("bounce", "mailer-daemon@example.net", "Undelivered Mail", "<postmaster@example.net>: " & hardPhrase)
        m_Mail.Deliver("bounce", "mailer-daemon@example.net", "Delivery report", "Your message was delayed.")
        ' An ordinary reply that names one address is no bounce of it.
        m_Mail.Deliver("bounce", "reader@example.com", "Re: News", "Thanks, please add colleague@example.com too.")

        Tick(ssl)

        Assert.Equal(3, CInt(Rows(New BounceListRO, " WHERE email = ?", "dead@example.com").Rows(0)("count_hard_bounce")))
        Assert.Empty(Rows(New BounceListRO, " WHERE email = ?", "colleague@example.com").Rows)
        Dim undetermined As DataTable = Rows(New BounceUndetermineListRO, "")
        Assert.Equal(3, undetermined.Rows.Count)
        Assert.Equal("Your message was delayed.", CStr(undetermined.Select("email_subject = 'Delivery report'")(0)("email_content")).Trim())
        Assert.Equal(3, Directory.GetFiles(Path.Combine(TestHost.Root, "Bounce_Undetermine"), "*.eml").Length)
        Assert.Empty(m_Mail.Messages("bounce"))
    End Sub
End Class
