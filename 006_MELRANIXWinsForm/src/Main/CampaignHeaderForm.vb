' Edits a campaign's header: name, description, sender and reply-to addresses, an opt-out override
' and whether bounce handling is used. On load it fills captions from resources, decides from the
' SMTP mail server configuration whether bounce handling may be chosen, then snapshots every
' editable control into its Tag. Apply takes a fresh snapshot and closes, while Close restores
' controls from the snapshot, so edits since the last snapshot are discarded. The two radio
' buttons decide which of the bounce and sender group boxes is enabled, and Default pulls
' addresses from the system mail configuration.
Imports MELRANIX.WinsForm.Common.Message
Imports System.ComponentModel

Namespace Main
Public Class CampaignHeaderForm

    Public Sub New(ByVal session As MELRANIX.WinsForm.Common.MELRANIXSession)
        MyBase.New(session)
        Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Captions come from the MainLabel resource set in the assembly that holds MainForm; LoadLabel
    ''' reads them by key.
    ''' </summary>
    Private m_MainFormLabel As New System.Resources.ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MELRANIX.WinsForm.Main.MainForm).Assembly)

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        ' Taking the snapshot before closing makes the applied values the ones a later
        ' RestoreValues returns to.
        StoreValues()
        Me.Close()
    End Sub

    Private Sub CmdDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDefault.Click
        ' Only the four address boxes change, and they are not snapshotted until Apply, so Close
        ' still reverts them.
        LoadDefault()
    End Sub

    '--> Load default setting from system setting
    Private Sub LoadDefault()
        ' The strings start as Nothing, and the text boxes below are assigned even after a failed
        ' lookup, so a failure can leave fields empty.
        Dim replyTo, bounceSendFrom, SendFromName, SendFrom As String
        Dim mailConfig As App.MailServerConfig.Handler.MailServerConfigHandler
        mailConfig = New App.MailServerConfig.Handler.MailServerConfigHandler(m_MELRANIXSession)
        Try
            ' Update no-bounce email address
            mailConfig.GetNoBounceEmailConfig("SMTP", SendFromName, SendFrom)
            ' Update bounce email address
            mailConfig.GetBounceEmailConfig("SMTP", replyTo, bounceSendFrom)
        Catch ex As Exception
            Call MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
        Finally
            ' In Finally so the handler is released whether or not a lookup throws.
            mailConfig.Remove()
        End Try
        TxtReplyTo.Text = replyTo
        TxtSendFrom.Text = SendFrom
        TxtSendFromName.Text = SendFromName
        TxtBounceSendFrom.Text = bounceSendFrom
    End Sub

    ''' <summary>
    ''' Order matters: SetSystemDefault may force the no-bounce option, and StoreValues must run
    ''' after it so the first snapshot holds that forced state.
    ''' </summary>
    Private Sub CampaignHeaderForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            LoadLabel()
            SetSystemDefault()
            StoreValues()
        Catch ex As Exception
            Call MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
        End Try
    End Sub

    '--> Set system default
    Private Sub SetSystemDefault()
        ' Bounce handling is offered only when the SMTP setting is "1"; otherwise the bounce
        ' option is disabled, the no-bounce option is forced on and its system default label is
        ' shown.
        If IsConfigBounceHandling() Then
            RdoNeedBounceHandling.Enabled = True
            RdoNoBounceHandling.Enabled = True
            LblNoBounceSystemDefault.Visible = False
            LblBounceSystemDefault.Visible = True
        Else
            RdoNeedBounceHandling.Enabled = False
            RdoNoBounceHandling.Enabled = True
            RdoNoBounceHandling.Checked = True
            LblBounceSystemDefault.Visible = False
            LblNoBounceSystemDefault.Visible = True
        End If

        ' CheckedChanged fires only when a value changes, so the group boxes are set here to match
        ' whatever is checked now.
        If RdoNeedBounceHandling.Checked Then
            EnableBounceControls(True)
        Else
            EnableBounceControls(False)
        End If
    End Sub

    '--> Check initial setting
    Private Function IsConfigBounceHandling() As Boolean
        Dim mailConfig As App.MailServerConfig.Handler.MailServerConfigHandler
        mailConfig = New App.MailServerConfig.Handler.MailServerConfigHandler(MELRANIXSession)

        Dim MailServerConfigRO As App.MailServerConfig.Entity.MailServerConfigRO
        Dim status As Boolean = False

        ' The key carries only the server type; the handler is released right after the lookup,
        ' and a missing record counts as no bounce handling.
        MailServerConfigRO = mailConfig.FindByPK(GetMailConfigPrimaryKey("SMTP"))
        mailConfig.Remove()
        If Not MailServerConfigRO Is Nothing Then
            ' Case-insensitive compare, so only the exact text "1" enables bounce handling.
            If String.Compare(MailServerConfigRO.FLD_SETTING_18, "1", True) = 0 Then
                status = True
            End If
        End If

        Return status
    End Function

    Protected Function GetMailConfigPrimaryKey(ByVal serverType As String) As App.MailServerConfig.Entity.MailServerConfigRO
        Dim PK As New App.MailServerConfig.Entity.MailServerConfigRO
        ' Trimmed so padded input such as " SMTP " still matches the stored type.
        PK.FLD_SERVER_TYPE = Trim(serverType)
        Return PK
    End Function

    '--> Load label from resources file
    Private Sub LoadLabel()
        LblCampaignDesc.Text = m_MainFormLabel.GetString("LblCampaignDesc")
        LblCampaignName.Text = m_MainFormLabel.GetString("LblCampaignName")
        LblFromName.Text = m_MainFormLabel.GetString("LblSenderName")
        LblReplyTo.Text = m_MainFormLabel.GetString("LblReplyTo")
        GrpBoxCampInfo.Text = m_MainFormLabel.GetString("GrpBoxCampInfo")
        ChkIgnoreOptOut.Text = m_MainFormLabel.GetString("LblIgnoreOptOut")
        RdoNoBounceHandling.Text = m_MainFormLabel.GetString("RdoNoBounceHandling")
        RdoNeedBounceHandling.Text = m_MainFormLabel.GetString("RdoNeedBounceHandling")
        LblPOP3OutgoingTitle.Text = m_MainFormLabel.GetString("LblPOP3OutgoingTitle")
        LblBounceEmailInfo.Text = m_MainFormLabel.GetString("LblBounceEmailInfo")
        LblReplyToInfo.Text = m_MainFormLabel.GetString("LblReplyToInfo")
        LblBounceEmailAddress.Text = m_MainFormLabel.GetString("LblBounceEmailAddress")
        ' The remaining captions come from m_CommonLabel, and both system default labels share the
        ' same text.
        LblFromEmailAddress.Text = m_CommonLabel.GetString("LblEmailAddress")
        LblNoBounceSystemDefault.Text = m_CommonLabel.GetString("LblSystemDefault")
        LblBounceSystemDefault.Text = m_CommonLabel.GetString("LblSystemDefault")
        CmdClose.Text = m_CommonLabel.GetString("LblClose")
        CmdOK.Text = m_CommonLabel.GetString("CmdApply")
        CmdDefault.Text = m_CommonLabel.GetString("CmdDefault")

    End Sub

    Private Sub RdoNoBounceHandling_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdoNoBounceHandling.CheckedChanged
        ' Switching the selection fires both radio handlers; each enables the bounce box only when
        ' the bounce option is checked, so they agree.
        If RdoNoBounceHandling.Checked Then
            EnableBounceControls(False)
        Else
            EnableBounceControls(True)
        End If
    End Sub

    Private Sub EnableBounceControls(ByVal status As Boolean)
        ' The boxes are kept exclusive: True enables bounce settings and disables the sender
        ' settings, False the reverse.
        GbxBounceEmailSetting.Enabled = status
        GbxFromEmailSetting.Enabled = Not status
    End Sub

    Private Sub RdoNeedBounceHandling_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdoNeedBounceHandling.CheckedChanged
        If RdoNeedBounceHandling.Checked Then
            EnableBounceControls(True)
        Else
            EnableBounceControls(False)
        End If
    End Sub

    ''' <summary>
    ''' The parameter is untyped, so members are late bound; text boxes keep Text, check boxes and
    ''' radio buttons keep Checked, and other controls are ignored.
    ''' </summary>
    Private Sub StoreToTag(ByRef _control)
        If TypeOf _control Is TextBox Then
            _control.Tag = _control.Text
        ElseIf TypeOf _control Is CheckBox Or TypeOf _control Is RadioButton Then
            _control.Tag = _control.checked
        End If
    End Sub

    Private Sub RestoreFromTag(ByRef _control)
        If TypeOf _control Is TextBox Then
            ' Relies on StoreToTag having run first, which the Load handler ensures.
            _control.Text = _control.Tag
        ElseIf TypeOf _control Is CheckBox Or TypeOf _control Is RadioButton Then
            _control.checked = _control.Tag
        End If
    End Sub

    '--> Save setting of textbox to tag to support Cancel or Close button
    Public Sub StoreValues()
        StoreToTag(TxtBounceSendFrom)
        StoreToTag(TxtCampaignDesc)
        StoreToTag(TxtCampaignName)
        StoreToTag(TxtReplyTo)
        StoreToTag(TxtSendFrom)
        StoreToTag(TxtSendFromName)
        ' Both radio buttons are stored so restoring reproduces the exact selection.
        StoreToTag(RdoNeedBounceHandling)
        StoreToTag(RdoNoBounceHandling)
        StoreToTag(ChkIgnoreOptOut)
    End Sub

    '--> Restore value from tag
    Public Sub RestoreValues()
        RestoreFromTag(TxtBounceSendFrom)
        RestoreFromTag(TxtCampaignDesc)
        RestoreFromTag(TxtCampaignName)
        RestoreFromTag(TxtReplyTo)
        RestoreFromTag(TxtSendFrom)
        RestoreFromTag(TxtSendFromName)
        RestoreFromTag(RdoNeedBounceHandling)
        RestoreFromTag(RdoNoBounceHandling)
        RestoreFromTag(ChkIgnoreOptOut)
    End Sub

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        ' Returns every control to the last snapshot, taken at load or at the last Apply, before
        ' closing.
        RestoreValues()
        Close()
    End Sub

End Class
End Namespace
