Imports Infrastructure.Web.UI.ScreenMessage
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message

Namespace Main
    ''' <summary>
    ''' Test Connection (the POP3 server of a tab: POP before send, bounce or opt-out mailbox) and
    ''' Send Test Email (through the SMTP settings of the first tab), with the values as they stand
    ''' on the screen, saved or not.
    ''' </summary>
    Partial Public Class MailServerConfig

        Private Sub CmdPopTestConnection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPopTestConnection.Click
            TestPOP3Connection(TxtPopServer, LblPopServer, CInt(NudPopPortNo.Value), TxtPopAccountName.Text, TxtPopPassword.Text, False)
        End Sub

        Private Sub CmdDetectPOP3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDetectPOP3.Click
            TestPOP3Connection(TxtBouncePOP3Address, LblBouncePOP3Address, CInt(NudBouncePOP3PortNo.Value), TxtBouncePOP3AccName.Text, TxtBouncePOP3Pwd.Text, ChkHardBounceSSl.Checked)
        End Sub

        Private Sub CmdDetectOptOutPOP3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDetectOptOutPOP3.Click
            TestPOP3Connection(TxtOptOutPOP3Address, LblOptOutPOP3Address, CInt(NudOptOutPOP3PortNo.Value), TxtOptOutPOP3AccName.Text, TxtOptOutPOP3Pwd.Text, ChkOptOutSSl.Checked)
        End Sub

        ''' <summary>Connects, logs in when an account is given, and tells the outcome.</summary>
        Private Sub TestPOP3Connection(ByVal server As TextBox, ByVal serverLabel As Label, ByVal port As Integer, ByVal user As String, ByVal password As String, ByVal ssl As Boolean)
            Dim msgList As New MessageList
            If Not Validator.ChkEmpty(server, serverLabel.Text, msgList) Then
                MessageHelper.ShowMsg(ScreenMessageType.Error, msgList)
                Return
            End If
            Dim address As String = server.Text.Trim & ":" & port
            Me.Cursor = Cursors.WaitCursor
            Try
                ConnectPOP3(server.Text.Trim, port, user, password, ssl)
                MessageHelper.ShowMsg(ScreenMessageType.Info, String.Format(MessageHelper.GetMessageText("InfoConnectionSuccess"), address))
            Catch ex As Exception
                MessageHelper.ShowMsg(ScreenMessageType.Error, String.Format(MessageHelper.GetMessageText("ErrorConnectionFail"), address, ex.Message))
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Friend Shared Sub ConnectPOP3(ByVal host As String, ByVal port As Integer, ByVal user As String, ByVal password As String, ByVal ssl As Boolean)
            Dim client As New Lesnikowski.Client.Pop3()
            client.User = user.Trim
            client.Password = password
            Try
                If ssl Then
                    client.ConnectSSL(host, port)
                Else
                    client.Connect(host, port)
                End If
                If client.User <> "" Then client.Login()
            Finally
                client.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Sends one message from the address the campaigns go out from (the bounce address with
        ''' bounce handling, else the From address) to the user's normal address (the reply-to
        ''' address with bounce handling, else the From address), logging in to the POP server
        ''' first when POP before send is on. SSL is STARTTLS, as the e-mail handler sends.
        ''' </summary>
        Private Sub CmdSendTestEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdSendTestEmail.Click
            Dim mailFrom As String = IIf(RdoNeedBounceHandling.Checked, TxtBounceEmailAddress.Text, TxtSendFromAddress.Text).Trim
            Dim mailTo As String = IIf(RdoNeedBounceHandling.Checked, TxtReplyToAddress.Text, TxtSendFromAddress.Text).Trim
            Dim msgList As New MessageList
            Validator.ChkEmpty(TxtSmtpAddress, LblSmtpServerAddress.Text, msgList)
            If RdoNeedBounceHandling.Checked Then
                Validator.chkEmail(mailFrom, LblBounceEmailAddress.Text, True, msgList)
                Validator.chkEmail(mailTo, LblReplyToAddress.Text, True, msgList)
            Else
                Validator.chkEmail(mailFrom, LblFromEmailAddress.Text, True, msgList)
            End If
            If Not msgList.IsEmpty Then
                MessageHelper.ShowMsg(ScreenMessageType.Error, msgList)
                Return
            End If

            Dim builder As New Lesnikowski.Mail.SimpleMailMessageBuilder()
            builder.Subject = CmdSendTestEmail.Text
            builder.From.Add(New Lesnikowski.Mail.Headers.MailBox(TxtSendFromName.Text.Trim, mailFrom))
            builder.To.Add(New Lesnikowski.Mail.Headers.MailBox(mailTo, mailTo))
            builder.SetHtmlData("<html><body>" & System.Web.HttpUtility.HtmlEncode(CmdSendTestEmail.Text) & "</body></html>")
            Dim client As New Lesnikowski.Client.Smtp()
            Me.Cursor = Cursors.WaitCursor
            Try
                If ChkPopB4Send.Checked Then ConnectPOP3(TxtPopServer.Text.Trim, CInt(NudPopPortNo.Value), TxtPopAccountName.Text, TxtPopPassword.Text, False)
                client.Connect(TxtSmtpAddress.Text.Trim, CInt(NudSMTPPortNo.Value))
                client.Ehlo(Lesnikowski.Client.HeloType.Ehlo, Environment.MachineName)
                If ChkSSLconnection.Checked Then client.StartTLS()
                If ChkNeedAuth.Checked Then
                    client.User = TxtAccName.Text.Trim
                    client.Password = TxtPassword.Text
                    client.Login()
                End If
                client.SendMessage(builder.Create())
                MessageHelper.ShowMsg(ScreenMessageType.Info, String.Format(MessageHelper.GetMessageText("InfoTestEmailSent"), mailTo))
            Catch ex As Exception
                MessageHelper.ShowMsg(ScreenMessageType.Error, String.Format(MessageHelper.GetMessageText("ErrorConnectionFail"), TxtSmtpAddress.Text.Trim & ":" & NudSMTPPortNo.Value, ex.Message))
            Finally
                client.Close()
                Me.Cursor = Cursors.Default
            End Try
        End Sub

    End Class
End Namespace
