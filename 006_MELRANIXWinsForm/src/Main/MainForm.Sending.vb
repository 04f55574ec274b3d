Imports Infrastructure
Imports Infrastructure.Application
Imports Infrastructure.Db
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign.Handler
Imports MELRANIX.App.Email.Handler
Imports MELRANIX.App.MailServerConfig.Handler
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.App.OptOut.Handler
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message

Namespace Main
    Partial Public Class MainForm
        Inherits MELRANIX.WinsForm.Base.BaseForm
        Implements MELRANIX.WinsForm.Common.ISearchListParent, Infrastructure.Application.ICallableApplication

#Region "Sending: declare"
        ''' <summary>The grid rows still to be sent in this run, in grid order; Nothing when no run is on.</summary>
        Private m_SendRows As ArrayList
        Private m_SendIndex As Integer
        Private m_SendSuccess As Integer
        Private m_SendFail As Integer
        ''' <summary>Sending speed: mails per block, milliseconds between mails and between blocks.</summary>
        Private m_SendBlockSize As Long
        Private m_SendInterval As Long
        Private m_SendWaitInterval As Long
        ''' <summary>POP before send is on for this run: PopConnectionTimer logs in again every POP interval.</summary>
        Private m_PopBeforeSend As Boolean
        ''' <summary>Recipients sent to in this session, counted against the trial version's limit.</summary>
        Private m_TrialSendCount As Integer
#End Region

#Region "Sending"
        Private Sub MenuSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSend.Click
            SendEmail()
        End Sub

        ''' <summary>
        ''' Sends the campaign: it is saved first (with its checks), then every subscribed, not dead,
        ''' not opted-out (unless the campaign ignores opt-out) recipient whose status is Not sent
        ''' gets the merged mail, one a Timer1 tick at the configured sending speed, with the
        ''' progress window open. Called again by the progress window's Resume, it goes on with the
        ''' recipients still queued.
        ''' </summary>
        Public Sub SendEmail()
            If m_timerChecker AndAlso m_SendRows IsNot Nothing Then
                ' The progress window's Resume restarts PopConnectionTimer whatever the setting.
                If Not m_PopBeforeSend Then PopConnectionTimer.Stop()
                Timer1.Start()
                Exit Sub
            End If
            Try
                If Not DoSaveEditAction() Then Exit Sub

                m_SendRows = GetSendList()
                m_SendIndex = 0
                m_SendSuccess = 0
                m_SendFail = 0
                ReadSendingSpeed()

                m_progress = New ProgressWindow(Me)
                m_progress.CmdOK.Visible = False
                m_progress.SetMaximum(Math.Max(1, m_SendRows.Count))
                m_progress.Show()
                m_progress.SetText(String.Format(m_MainFormLabel.GetString("SendProcessTotal"), m_SendRows.Count))
                m_progress.SetSuccessFail(String.Format(m_MainFormLabel.GetString("SuccessFailStatus"), 0, 0))
                m_timerChecker = True
                Me.Enabled = False

                Timer1.Interval = 1
                m_PopBeforeSend = False
                Dim mailConfigHldr As New MailServerConfigHandler(MELRANIXSession)
                Try
                    Dim hostName As String = "", userName As String = "", password As String = ""
                    Dim portNo As Short
                    Dim waitInterval, popInterval As Long
                    If mailConfigHldr.GetPopB4SendConfig("SMTP", hostName, portNo, userName, password, waitInterval, popInterval) Then
                        ' The first mail waits for the POP wait interval after the POP3 login.
                        m_PopBeforeSend = True
                        PopConnectionStartThread()
                        PopConnectionTimer.Interval = CInt(Math.Max(1, popInterval))
                        PopConnectionTimer.Start()
                        Timer1.Interval = CInt(Math.Max(1, waitInterval))
                    End If
                Finally
                    mailConfigHldr.Remove()
                End Try
                Timer1.Start()
            Catch ex As Exception
                If m_progress IsNot Nothing Then
                    m_progress.stopButtonClicked = True
                    m_progress.Close()
                End If
                StopTimer()
                MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Ends the sending run (the progress window's Stop or OK, which then closes it): the
        ''' recipients not reached keep Not sent, and the main window is usable again.
        ''' </summary>
        Public Sub StopTimer()
            EndSendRun()
            m_timerChecker = False
            m_progress = Nothing
            Me.Enabled = True
        End Sub

        Private Sub EndSendRun()
            Timer1.Stop()
            PopConnectionTimer.Stop()
            m_SendRows = Nothing
            CalTotalCount()
        End Sub

        ''' <summary>
        ''' Logs in to the POP3 server of the POP-before-send setting and out again (QUIT), so that
        ''' the SMTP server lets this address send. Runs on its own thread on each PopConnectionTimer
        ''' tick; a failed login is logged and sending goes on.
        ''' </summary>
        Private Sub PopConnectionStartThread()
            Dim mailConfigHldr As New MailServerConfigHandler(MELRANIXSession)
            Try
                Dim hostName As String = "", userName As String = "", password As String = ""
                Dim portNo As Short
                Dim waitInterval, popInterval As Long
                If Not mailConfigHldr.GetPopB4SendConfig("SMTP", hostName, portNo, userName, password, waitInterval, popInterval) Then Exit Sub
                MailServerConfig.ConnectPOP3(hostName, portNo, userName, password, False)
            Catch ex As Exception
                Infrastructure.Logging.ExceptionLogger.WinAppLogError("POP before send", ex)
            Finally
                mailConfigHldr.Remove()
            End Try
        End Sub

        ''' <summary>
        ''' Sends to the next queued recipient; its status becomes Sent or Error in the grid and in
        ''' mail_list_id, and the campaign's success or fail count grows by one. The next tick comes
        ''' after the sending interval, or the block interval after each block.
        ''' </summary>
        Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
            Timer1.Stop()
            If m_SendRows Is Nothing Then Exit Sub
            Try
                If m_SendIndex >= m_SendRows.Count Then
                    EndSending(m_MainFormLabel.GetString("SendComplete"))
                    Exit Sub
                End If
                If IsTrailVerson AndAlso m_TrialSendCount >= InfConstant.MELRANIX_TRAIL_SEND_LIMIT Then
                    EndSending(String.Format(m_MainFormLabel.GetString("TrialSendLimit"), InfConstant.MELRANIX_TRAIL_SEND_LIMIT))
                    Exit Sub
                End If

                Dim row As DataRow = CType(m_SendRows(m_SendIndex), DataRow)
                m_SendIndex += 1
                m_TrialSendCount += 1
                Dim email As String = Formatter.ReplaceNullString(row(CampaignDtlImportRO.FN_EMAIL))
                StatusPanel1.Text = String.Format(m_MainFormLabel.GetString("SendProcessEmail"), email)
                m_progress.SetText(StatusPanel1.Text)

                Dim sent As Boolean = SendComposedEmail(RecipientTO(row))
                row(CampaignDtlRO.FN_STATUS) = IIf(sent, InfConstant.STR_STATUS_SENT, InfConstant.STR_STATUS_ERROR)
                If sent Then m_SendSuccess += 1 Else m_SendFail += 1
                SaveSendStatus(email, sent)

                m_progress.Increment()
                m_progress.SetSuccessFail(String.Format(m_MainFormLabel.GetString("SuccessFailStatus"), m_SendSuccess, m_SendFail))
                If m_SendIndex Mod Math.Max(1, m_SendBlockSize) = 0 Then
                    Timer1.Interval = CInt(Math.Max(1, m_SendWaitInterval))
                Else
                    Timer1.Interval = CInt(Math.Max(1, m_SendInterval))
                End If
                If m_SendIndex >= m_SendRows.Count Then Timer1.Interval = 1
                Timer1.Start()
            Catch ex As Exception
                EndSending(ex.Message)
                MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            End Try
        End Sub

        ''' <summary>The run is over: the progress window keeps its OK button, which gives the main window back.</summary>
        Private Sub EndSending(ByVal text As String)
            EndSendRun()
            m_timerChecker = False
            StatusPanel1.Text = Formatter.ReplaceNullString(m_CampaignRO.FLD_CAMPAIGN_NAME)
            m_progress.CmdStop.Visible = False
            m_progress.CmdParse.Visible = False
            m_progress.CmdResume.Visible = False
            m_progress.CmdOK.Visible = True
            m_progress.SetText(text)
        End Sub

        ''' <summary>
        ''' The rows to send: subscribed, not dead, status Not sent, and not in the opt-out list
        ''' unless the campaign ignores opt-out.
        ''' </summary>
        Private Function GetSendList() As ArrayList
            Dim rows As New ArrayList
            Dim ignoreOptOut As Boolean = m_frmCampaignHeaderForm.ChkIgnoreOptOut.Checked
            Dim optOutHldr As New OptOutHandler(MELRANIXSession)
            Try
                For Each row As DataRow In dtEmail.Rows
                    If Formatter.ReplaceNullString(row(CampaignDtlRO.FN_SUBSCRIBE)) = "1" AndAlso _
                        Formatter.ReplaceNullString(row(CampaignDtlRO.FN_DEAD_EMAIL)) <> "1" AndAlso _
                        Formatter.ReplaceNullString(row(CampaignDtlRO.FN_STATUS)) = InfConstant.STR_STATUS_NOTSENT Then
                        Dim optOutRO As New OptOutRO
                        optOutRO.FLD_EMAIL = Formatter.ReplaceNullString(row(CampaignDtlImportRO.FN_EMAIL))
                        If ignoreOptOut OrElse Not optOutHldr.KeyExist(optOutRO) Then rows.Add(row)
                    End If
                Next
            Finally
                optOutHldr.Remove()
            End Try
            Return rows
        End Function

        ''' <summary>The sending speed profile of the mail server settings, in milliseconds.</summary>
        Private Sub ReadSendingSpeed()
            Dim mailConfigHldr As New MailServerConfigHandler(MELRANIXSession)
            Dim speedHldr As New SendingSpeedHandler(MELRANIXSession)
            Try
                Dim speedID As Long
                mailConfigHldr.GetSendingSpeedID("SMTP", speedID)
                Dim sendID As Integer = CInt(speedID)
                speedHldr.GetSendingSpeedConfig(sendID, m_SendBlockSize, m_SendInterval, m_SendWaitInterval)
                m_SendInterval *= 1000
                m_SendWaitInterval *= 1000
            Finally
                mailConfigHldr.Remove()
                speedHldr.Remove()
            End Try
        End Sub

        ''' <summary>One recipient, as the e-mail handler takes it: the grid row's fields.</summary>
        Private Function RecipientTO(ByVal row As DataRow) As CampaignDtlTO
            Dim v_campaignDtlRO As New CampaignDtlRO
            v_campaignDtlRO.LoadData(row)
            Dim v_campaignDtlTO As New CampaignDtlTO
            v_campaignDtlTO.AddRecord(v_campaignDtlRO)
            Return v_campaignDtlTO
        End Function

        ''' <summary>
        ''' The test e-mail of SendTestEmailForm: the page's message to the address, merged with the
        ''' fields of its grid row when it is a recipient, else with the address alone.
        ''' </summary>
        Friend Function SendTestEmail(ByVal address As String) As Boolean
            Infrastructure.GUI.UIUtility.ApplyDataGridChanges(dgEmail)
            For Each row As DataRow In dtEmail.Rows
                If String.Compare(Formatter.ReplaceNullString(row(CampaignDtlImportRO.FN_EMAIL)).Trim, address, True) = 0 Then Return SendComposedEmail(RecipientTO(row))
            Next
            Dim v_campaignDtlRO As New CampaignDtlRO
            v_campaignDtlRO.FLD_EMAIL = address
            v_campaignDtlRO.FLD_USER_NAME = ""
            Dim v_campaignDtlTO As New CampaignDtlTO
            v_campaignDtlTO.AddRecord(v_campaignDtlRO)
            Return SendComposedEmail(v_campaignDtlTO)
        End Function

        ''' <summary>
        ''' Sends the page's message (subject, body, attachments, sender) to the one recipient,
        ''' merged with its fields when mail merge is on: over SSL when the SMTP setting asks for it,
        ''' else through the SMTP e-mail handler. False when it was not sent. With bounce handling
        ''' it goes out from the bounce address with replies to the reply-to address, else from
        ''' and with replies to the sender address.
        ''' </summary>
        Friend Function SendComposedEmail(ByVal recipient As CampaignDtlTO) As Boolean
            Dim v_campaignRO As New CampaignRO
            With m_frmCampaignHeaderForm
                v_campaignRO.FLD_SENDER_NAME = .TxtSendFromName.Text
                v_campaignRO.FLD_SEND_FROM = IIf(.RdoNeedBounceHandling.Checked, .TxtBounceSendFrom.Text, .TxtSendFrom.Text)
                v_campaignRO.FLD_REPLY_TO = IIf(.RdoNeedBounceHandling.Checked, .TxtReplyTo.Text, .TxtSendFrom.Text)
            End With
            v_campaignRO.FLD_SEND_TYPE = IIf(ChkEnableMailMerge.Checked, "1", "0")
            v_campaignRO.FLD_EMAIL_TYPE = IIf(RadHTML.Checked, "1", "0")
            v_campaignRO.FLD_EMAIL_SUBJECT = TxtSubject.Text
            Dim htmlDocument As New mshtml.HTMLDocument
            htmlDocument.write(HtmlEditorControl.BodyHtml)
            Dim attachments As New ArrayList
            For Each item As ListViewItem In LVAttachment.Items
                attachments.Add(CStr(item.Tag))
            Next

            Try
                Dim emailHldr As New MELRANIXEmailHandler("SMTP")
                Dim sslConnection As String = ""
                Dim sentOverSSL As Boolean = emailHldr.Send(attachments, Nothing, sslConnection, Nothing, v_campaignRO, recipient, htmlDocument, m_CampaignDtlHeaderRO)
                If Val(sslConnection) = 1 Then Return sentOverSSL
                Return emailHldr.SendEmail(v_campaignRO, recipient, Nothing, htmlDocument, m_CampaignDtlHeaderRO, String.Empty, attachments)
            Catch ex As Exception
                ' The SMTP handler has logged the error.
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes the recipient's status (0 Sent, 2 Error) into the campaign's mail list and adds
        ''' one to its success or fail count, in one transaction; the status bar shows the counts.
        ''' </summary>
        Private Sub SaveSendStatus(ByVal email As String, ByVal sent As Boolean)
            Dim v_campaignHandler As New CampaignHandler(MELRANIXSession)
            Dim tran As AppTransaction = v_campaignHandler.Transaction
            tran.BeginTrans()
            v_campaignHandler.Transaction = tran
            Try
                Dim conn As DbConn = tran.GetDbConn()
                conn.PrepareCommand("UPDATE " & CStr(v_campaignHandler.GetTableName(TxtCampaignID.Text)) & " SET status = ? WHERE email = ? AND list_type = ?")
                conn.AddParameter("status", IIf(sent, InfConstant.STR_STATUS_SENT, InfConstant.STR_STATUS_ERROR), DbConn.DataType.DATA_TYPE_STRING)
                conn.AddParameter("email", email, DbConn.DataType.DATA_TYPE_STRING)
                conn.AddParameter("list_type", "1", DbConn.DataType.DATA_TYPE_STRING)
                conn.ExecuteNonQueryWithPCmd()
                conn.ClosePrepareCommand()

                Dim v_campaignRO As New CampaignRO
                v_campaignRO.FLD_CAMPAIGN_ID = TxtCampaignID.Text
                v_campaignRO = v_campaignHandler.FindByPK(v_campaignRO)
                v_campaignRO.Modify()
                If sent Then
                    v_campaignRO.FLD_SUCCESS_COUNT = Formatter.ToDecimal(v_campaignRO.FLD_SUCCESS_COUNT) + 1
                Else
                    v_campaignRO.FLD_FAIL_COUNT = Formatter.ToDecimal(v_campaignRO.FLD_FAIL_COUNT) + 1
                End If
                v_campaignHandler.Save(v_campaignRO)
                tran.CommitTrans()

                m_CampaignRO.FLD_SUCCESS_COUNT = v_campaignRO.FLD_SUCCESS_COUNT
                m_CampaignRO.FLD_FAIL_COUNT = v_campaignRO.FLD_FAIL_COUNT
                StatusPanel2.Text = String.Format(m_MainFormLabel.GetString("SuccessFailStatus"), Formatter.ToDecimal(v_campaignRO.FLD_SUCCESS_COUNT), Formatter.ToDecimal(v_campaignRO.FLD_FAIL_COUNT))
            Catch ex As Exception
                tran.RollbackTrans()
                Throw
            Finally
                v_campaignHandler.Remove()
            End Try
        End Sub
#End Region

    End Class
End Namespace
