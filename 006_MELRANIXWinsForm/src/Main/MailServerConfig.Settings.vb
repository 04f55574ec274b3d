Imports Infrastructure
Imports Infrastructure.Web.UI.ScreenMessage
Imports MELRANIX.App.MailServerConfig.Entity
Imports MELRANIX.App.MailServerConfig.Handler
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message

Namespace Main
    ''' <summary>
    ''' Loads, checks and saves the 'SMTP' row of mail_server_config_list (the setting numbers are
    ''' those MailServerConfigHandler's getters read), and tests the servers the tabs name.
    ''' </summary>
    Partial Public Class MailServerConfig

        Private Const SERVER_TYPE As String = "SMTP"
        ' Blank ports read as these (GetSMTPIncomingServerConfig, GetPopB4SendConfig), as do the
        ' POP login delay (s) and POP interval (min).
        Private Const DEFAULT_SMTP_PORT As Integer = 25
        Private Const DEFAULT_POP3_PORT As Integer = 110
        Private Const DEFAULT_POP_WAIT As Integer = 40
        Private Const DEFAULT_POP_INTERVAL As Integer = 15
        ' The subject the e-mail handler's opt-out line carries.
        Private Const DEFAULT_OPT_OUT_SUBJECT As String = "Unsubscribe From Mailing List"

        Private m_MainFormLabel As New System.Resources.ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MailServerConfig).Assembly)
        Private m_SendingEstimation As String

        ''' <summary>
        ''' Set when a save changed the bounce or opt-out mailbox settings, which the mailbox
        ''' service reads.
        ''' </summary>
        Public m_ServiceSettingChanged As Boolean

#Region "Load"
        Protected Overrides Sub InitLabels()
            Me.Text = m_MainFormLabel.GetString("CmdConfiguration")
            For Each ctrl As Control In New Control() {RdoNeedBounceHandling, RdoNoBounceHandling, LblPOP3OutgoingTitle, LblBounceEmailInfo, LblReplyToInfo, LblBounceEmailAddress, LblEncoding}
                ctrl.Text = m_MainFormLabel.GetString(ctrl.Name)
            Next
            LblCharSet.Text = m_CommonLabel.GetString("LblCharSet")
            LblFromEmailAddress.Text = m_CommonLabel.GetString("LblEmailAddress")
            CmdOK.Text = m_CommonLabel.GetString("LblOk")
            CmdCancel.Text = m_CommonLabel.GetString("LblCancel")
            CmdApply.Text = m_CommonLabel.GetString("CmdApply")
            For Each cmd As Button In New Button() {CmdDefault, CmdPopDefault, CmdBouncePOP3Default, CmdOptOutPOP3Default, CmdFooterDefault}
                cmd.Text = m_CommonLabel.GetString("CmdDefault")
            Next
            m_SendingEstimation = LblSendingEstimationDesc.Text
        End Sub

        Private Sub MailServerConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Try
                LoadConfig()
            Catch ex As Exception
                MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        Private Sub LoadConfig()
            CbxCharSet.Items.AddRange(New Object() {"Default", "ASCII", "Big5", "GB2312", "Unicode", "UTF-7", "UTF-8"})
            CbxEncoding.Items.AddRange(New Object() {"Quoated Printable", "Base64"})
            Dim config As MailServerConfigRO = Nothing
            Dim handler As New MailServerConfigHandler(MELRANIXSession)
            Try
                If Not handler.GetSMTPServerConfig(SERVER_TYPE, config) Then config = New MailServerConfigRO
            Finally
                handler.Remove()
            End Try

            With config
                TxtSmtpAddress.Text = Formatter.ReplaceNullString(.FLD_SETTING_1)
                NudSMTPPortNo.Value = ReadNumber(.FLD_SETTING_10, DEFAULT_SMTP_PORT)
                ChkNeedAuth.Checked = IsOn(.FLD_SETTING_33)
                TxtAccName.Text = Formatter.ReplaceNullString(.FLD_SETTING_2)
                TxtPassword.Text = Formatter.ReplaceNullString(.FLD_SETTING_3)
                ChkSSLconnection.Checked = IsOn(.FLD_CONNECTSSL)
                ChkPopB4Send.Checked = IsOn(.FLD_SETTING_26)
                TxtPopServer.Text = Formatter.ReplaceNullString(.FLD_SETTING_27)
                TxtPopAccountName.Text = Formatter.ReplaceNullString(.FLD_SETTING_28)
                TxtPopPassword.Text = Formatter.ReplaceNullString(.FLD_SETTING_29)
                NudPopPortNo.Value = ReadNumber(.FLD_SETTING_30, DEFAULT_POP3_PORT)
                NudPopWaitInterval.Value = ReadNumber(.FLD_SETTING_31, DEFAULT_POP_WAIT)
                NudPopInterval.Value = ReadNumber(.FLD_SETTING_32, DEFAULT_POP_INTERVAL)
                TxtBccRate.Text = Formatter.ReplaceNullString(.FLD_SETTING_15)
                ' Blank or unknown names read as the first item, as GetCharSetItem / GetEncodingItem do.
                CbxCharSet.SelectedIndex = Math.Max(CbxCharSet.Items.IndexOf(Formatter.ReplaceNullString(.FLD_SETTING_34)), 0)
                CbxEncoding.SelectedIndex = Math.Max(CbxEncoding.Items.IndexOf(Formatter.ReplaceNullString(.FLD_SETTING_35)), 0)

                RdoNeedBounceHandling.Checked = IsOn(.FLD_SETTING_18)
                RdoNoBounceHandling.Checked = Not RdoNeedBounceHandling.Checked
                TxtSendFromName.Text = Formatter.ReplaceNullString(.FLD_SETTING_16)
                TxtSendFromAddress.Text = Formatter.ReplaceNullString(.FLD_SETTING_17)
                TxtBounceEmailAddress.Text = Formatter.ReplaceNullString(.FLD_SETTING_19)
                TxtReplyToAddress.Text = Formatter.ReplaceNullString(.FLD_SETTING_20)
                TxtBouncePOP3Address.Text = Formatter.ReplaceNullString(.FLD_SETTING_4)
                TxtBouncePOP3AccName.Text = Formatter.ReplaceNullString(.FLD_SETTING_5)
                TxtBouncePOP3Pwd.Text = Formatter.ReplaceNullString(.FLD_SETTING_6)
                NudBouncePOP3PortNo.Value = ReadNumber(.FLD_SETTING_11, DEFAULT_POP3_PORT)
                ChkHardBounceSSl.Checked = IsOn(.FLD_HARDBOUNCESSL)

                RdoRequestOptOut.Checked = IsOn(.FLD_SETTING_21)
                RdoNotRequestOptOut.Checked = Not RdoRequestOptOut.Checked
                TxtOptOutEmailAddress.Text = Formatter.ReplaceNullString(.FLD_SETTING_13)
                TxtOptOutPOP3Address.Text = Formatter.ReplaceNullString(.FLD_SETTING_7)
                TxtOptOutPOP3AccName.Text = Formatter.ReplaceNullString(.FLD_SETTING_8)
                TxtOptOutPOP3Pwd.Text = Formatter.ReplaceNullString(.FLD_SETTING_9)
                NudOptOutPOP3PortNo.Value = ReadNumber(.FLD_SETTING_12, DEFAULT_POP3_PORT)
                ChkOptOutSSl.Checked = IsOn(.FLD_OUPOUTSSL)
                TxtOptOutPOP3LinkDesc.Text = Formatter.ReplaceNullString(.FLD_SETTING_22)
                TxtOptOutPOP3EmailSubject.Text = Formatter.ReplaceNullString(.FLD_SETTING_23)
                ChkIncludeFooter.Checked = IsOn(.FLD_SETTING_24)
                TxtFooterText.Text = Formatter.ReplaceNullString(.FLD_SETTING_25)
            End With

            ' A blank sending speed is the default profile of send_speed.
            Dim speedHandler As New SendingSpeedHandler(MELRANIXSession)
            Try
                If Formatter.ReplaceNullString(config.FLD_SETTING_14).Trim = "" Then
                    TrackBar.Value = speedHandler.GetDefaultSendingSpeedConfig()
                Else
                    TrackBar.Value = Formatter.ParseIntObj(config.FLD_SETTING_14)
                End If
            Finally
                speedHandler.Remove()
            End Try
            ShowSendingEstimation()
            EnableDependentControls()
        End Sub

        Private Shared Function IsOn(ByVal flag As String) As Boolean
            Return String.Compare(flag, "1", True) = 0
        End Function

        Private Shared Function ReadNumber(ByVal value As String, ByVal defaultValue As Integer) As Decimal
            If Formatter.ReplaceNullString(value).Trim = "" Then Return defaultValue
            Return Formatter.ParseIntObj(value)
        End Function

        ''' <summary>
        ''' The approximate mails per hour and day of the chosen send_speed profile: a block of
        ''' block_size mails send_interval seconds apart, then block_interval seconds of wait.
        ''' </summary>
        Private Sub ShowSendingEstimation()
            Dim speedId As Integer = TrackBar.Value
            Dim blockSize, sendInterval, blockInterval As Long
            Dim speedHandler As New SendingSpeedHandler(MELRANIXSession)
            Try
                speedHandler.GetSendingSpeedConfig(speedId, blockSize, sendInterval, blockInterval)
            Finally
                speedHandler.Remove()
            End Try
            Dim perHour As Long = CLng(Math.Floor(3600 * blockSize / Math.Max(blockSize * sendInterval + blockInterval, 1)))
            LblSendingEstimationDesc.Text = String.Format(m_SendingEstimation, perHour, perHour * 24)
        End Sub

        Private Sub TrackBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar.ValueChanged
            If m_SendingEstimation IsNot Nothing Then ShowSendingEstimation()
        End Sub
#End Region

#Region "Dependent fields"
        Private Sub EnableDependentControls()
            TxtAccName.Enabled = ChkNeedAuth.Checked
            TxtPassword.Enabled = ChkNeedAuth.Checked
            For Each ctrl As Control In New Control() {TxtPopServer, TxtPopAccountName, TxtPopPassword, NudPopPortNo, NudPopWaitInterval, NudPopInterval, CmdPopDefault, CmdPopTestConnection}
                ctrl.Enabled = ChkPopB4Send.Checked
            Next
            ' As on the campaign header: with bounce handling the mails go out from the bounce
            ' address, without it from the normal address.
            GbxBouncePOP3.Enabled = RdoNeedBounceHandling.Checked
            GbxFromEmailSetting.Enabled = Not RdoNeedBounceHandling.Checked
            GbxOptOutPOP3Info.Enabled = RdoRequestOptOut.Checked
            TxtFooterText.Enabled = ChkIncludeFooter.Checked
        End Sub

        Private Sub DependentSwitch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkNeedAuth.CheckedChanged, _
                ChkPopB4Send.CheckedChanged, RdoNeedBounceHandling.CheckedChanged, RdoRequestOptOut.CheckedChanged, ChkIncludeFooter.CheckedChanged
            EnableDependentControls()
        End Sub
#End Region

#Region "Defaults"
        Private Sub CmdDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDefault.Click
            NudSMTPPortNo.Value = DEFAULT_SMTP_PORT
        End Sub

        Private Sub CmdPopDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPopDefault.Click
            NudPopPortNo.Value = DEFAULT_POP3_PORT
            NudPopWaitInterval.Value = DEFAULT_POP_WAIT
            NudPopInterval.Value = DEFAULT_POP_INTERVAL
        End Sub

        Private Sub CmdBouncePOP3Default_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdBouncePOP3Default.Click
            NudBouncePOP3PortNo.Value = DEFAULT_POP3_PORT
        End Sub

        Private Sub CmdOptOutPOP3Default_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOptOutPOP3Default.Click
            NudOptOutPOP3PortNo.Value = DEFAULT_POP3_PORT
        End Sub

        Private Sub CmdFooterDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFooterDefault.Click
            TxtOptOutPOP3EmailSubject.Text = DEFAULT_OPT_OUT_SUBJECT
            ChkIncludeFooter.Checked = True
            TxtFooterText.Text = m_MainFormLabel.GetString("OptOutFooter")
        End Sub
#End Region

#Region "OK, Apply, Cancel"
        Private Sub CmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOK.Click
            If SaveConfig() Then Me.Close()
        End Sub

        Private Sub CmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdApply.Click
            SaveConfig()
        End Sub

        Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
            Me.Close()
        End Sub

        ''' <summary>
        ''' The fields each switch turns on must be filled: the SMTP server always, the account
        ''' with authentication or POP before send, the mailbox and its addresses with bounce or
        ''' opt-out handling, the From address without bounce handling.
        ''' </summary>
        Private Function IsInputValid() As Boolean
            Dim msgList As New MessageList
            Validator.ChkEmpty(TxtSmtpAddress, LblSmtpServerAddress.Text, msgList)
            If ChkNeedAuth.Checked Then Validator.ChkEmpty(TxtAccName, LblAccName.Text, msgList)
            If ChkPopB4Send.Checked Then
                Validator.ChkEmpty(TxtPopServer, LblPopServer.Text, msgList)
                Validator.ChkEmpty(TxtPopAccountName, LblPopAccountName.Text, msgList)
            End If
            If RdoNeedBounceHandling.Checked Then
                Validator.chkEmail(TxtBounceEmailAddress.Text, LblBounceEmailAddress.Text, True, msgList)
                Validator.chkEmail(TxtReplyToAddress.Text, LblReplyToAddress.Text, True, msgList)
                Validator.ChkEmpty(TxtBouncePOP3Address, LblBouncePOP3Address.Text, msgList)
                Validator.ChkEmpty(TxtBouncePOP3AccName, LblBouncePOP3AccName.Text, msgList)
            Else
                Validator.chkEmail(TxtSendFromAddress.Text, LblFromEmailAddress.Text, True, msgList)
            End If
            If RdoRequestOptOut.Checked Then
                Validator.chkEmail(TxtOptOutEmailAddress.Text, LblOptOutEmailAddress.Text, True, msgList)
                Validator.ChkEmpty(TxtOptOutPOP3Address, LblOptOutPOP3Address.Text, msgList)
                Validator.ChkEmpty(TxtOptOutPOP3AccName, LblOptOutPOP3AccName.Text, msgList)
                Validator.ChkEmpty(TxtOptOutPOP3LinkDesc, LblUnsubInfo.Text, msgList)
            End If
            If msgList.IsEmpty Then Return True
            MessageHelper.ShowMsg(ScreenMessageType.Error, msgList)
            Return False
        End Function

        Private Function SaveConfig() As Boolean
            If Not IsInputValid() Then Return False
            Dim handler As New MailServerConfigHandler(MELRANIXSession)
            Try
                Dim config As MailServerConfigRO = Nothing
                Dim exists As Boolean = handler.GetSMTPServerConfig(SERVER_TYPE, config)
                If Not exists Then
                    config = New MailServerConfigRO
                    config.FLD_SERVER_TYPE = SERVER_TYPE
                End If
                Dim serviceSettings As String = GetServiceSettings(config)
                With config
                    .FLD_SETTING_1 = TxtSmtpAddress.Text.Trim
                    .FLD_SETTING_10 = NudSMTPPortNo.Value.ToString
                    .FLD_SETTING_33 = Flag(ChkNeedAuth.Checked)
                    .FLD_SETTING_2 = TxtAccName.Text.Trim
                    .FLD_SETTING_3 = TxtPassword.Text
                    .FLD_CONNECTSSL = Flag(ChkSSLconnection.Checked)
                    .FLD_SETTING_26 = Flag(ChkPopB4Send.Checked)
                    .FLD_SETTING_27 = TxtPopServer.Text.Trim
                    .FLD_SETTING_28 = TxtPopAccountName.Text.Trim
                    .FLD_SETTING_29 = TxtPopPassword.Text
                    .FLD_SETTING_30 = NudPopPortNo.Value.ToString
                    .FLD_SETTING_31 = NudPopWaitInterval.Value.ToString
                    .FLD_SETTING_32 = NudPopInterval.Value.ToString
                    .FLD_SETTING_14 = TrackBar.Value.ToString
                    .FLD_SETTING_15 = TxtBccRate.Text.Trim
                    .FLD_SETTING_34 = CStr(CbxCharSet.SelectedItem)
                    .FLD_SETTING_35 = CStr(CbxEncoding.SelectedItem)

                    .FLD_SETTING_18 = Flag(RdoNeedBounceHandling.Checked)
                    .FLD_SETTING_16 = TxtSendFromName.Text.Trim
                    .FLD_SETTING_17 = TxtSendFromAddress.Text.Trim
                    .FLD_SETTING_19 = TxtBounceEmailAddress.Text.Trim
                    .FLD_SETTING_20 = TxtReplyToAddress.Text.Trim
                    .FLD_SETTING_4 = TxtBouncePOP3Address.Text.Trim
                    .FLD_SETTING_5 = TxtBouncePOP3AccName.Text.Trim
                    .FLD_SETTING_6 = TxtBouncePOP3Pwd.Text
                    .FLD_SETTING_11 = NudBouncePOP3PortNo.Value.ToString
                    .FLD_HARDBOUNCESSL = Flag(ChkHardBounceSSl.Checked)

                    .FLD_SETTING_21 = Flag(RdoRequestOptOut.Checked)
                    .FLD_SETTING_13 = TxtOptOutEmailAddress.Text.Trim
                    .FLD_SETTING_7 = TxtOptOutPOP3Address.Text.Trim
                    .FLD_SETTING_8 = TxtOptOutPOP3AccName.Text.Trim
                    .FLD_SETTING_9 = TxtOptOutPOP3Pwd.Text
                    .FLD_SETTING_12 = NudOptOutPOP3PortNo.Value.ToString
                    .FLD_OUPOUTSSL = Flag(ChkOptOutSSl.Checked)
                    .FLD_SETTING_22 = TxtOptOutPOP3LinkDesc.Text.Trim
                    .FLD_SETTING_23 = TxtOptOutPOP3EmailSubject.Text.Trim
                    .FLD_SETTING_24 = Flag(ChkIncludeFooter.Checked)
                    .FLD_SETTING_25 = TxtFooterText.Text
                End With
                If exists Then config.Modify()
                handler.Save(config)
                If serviceSettings <> GetServiceSettings(config) Then m_ServiceSettingChanged = True
                Return True
            Catch ex As Exception
                MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
                Return False
            Finally
                handler.Remove()
            End Try
        End Function

        Private Shared Function Flag(ByVal checked As Boolean) As String
            Return IIf(checked, "1", "0")
        End Function

        ''' <summary>The settings the mailbox service reads (GetBouncePOP3Config, GetOptOutPOP3Config).</summary>
        Private Shared Function GetServiceSettings(ByVal config As MailServerConfigRO) As String
            With config
                Return String.Join(vbLf, New String() {.FLD_SETTING_18, .FLD_SETTING_4, .FLD_SETTING_5, .FLD_SETTING_6, .FLD_SETTING_11, .FLD_HARDBOUNCESSL, _
                    .FLD_SETTING_21, .FLD_SETTING_7, .FLD_SETTING_8, .FLD_SETTING_9, .FLD_SETTING_12, .FLD_OUPOUTSSL})
            End With
        End Function
#End Region

    End Class
End Namespace
