Imports MELRANIX.WinsForm.Common

Namespace Main
    ''' <summary>
    ''' Mail server settings (SMTP, POP3 bounce mailbox, opt-out). This part holds the constructor,
    ''' Dispose and the controls the designer part creates; loading and saving the settings are in
    ''' MailServerConfig.Settings.vb.
    ''' </summary>
    Partial Public Class MailServerConfig

        Public Sub New(ByVal session As MELRANIXSession)
            MyBase.New(session)

            'Turn on XP Visual Style
            Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer
        Friend WithEvents TabMailServerConfig As System.Windows.Forms.TabControl
        Friend WithEvents TabPageSmtp As System.Windows.Forms.TabPage
        Friend WithEvents GbxSMTPInfo As System.Windows.Forms.GroupBox
        Friend WithEvents LblEncoding As System.Windows.Forms.Label
        Friend WithEvents CbxEncoding As System.Windows.Forms.ComboBox
        Friend WithEvents LblCharSet As System.Windows.Forms.Label
        Friend WithEvents CbxCharSet As System.Windows.Forms.ComboBox
        Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
        Friend WithEvents CmdSendTestEmail As System.Windows.Forms.Button
        Friend WithEvents CmdPopTestConnection As System.Windows.Forms.Button
        Friend WithEvents NudPopInterval As System.Windows.Forms.NumericUpDown
        Friend WithEvents LblPopInterval As System.Windows.Forms.Label
        Friend WithEvents ChkPopB4Send As System.Windows.Forms.CheckBox
        Friend WithEvents LblAccName As System.Windows.Forms.Label
        Friend WithEvents TxtAccName As System.Windows.Forms.TextBox
        Friend WithEvents CmdDefault As System.Windows.Forms.Button
        Friend WithEvents NudSMTPPortNo As System.Windows.Forms.NumericUpDown
        Friend WithEvents LblSMTPPortNo As System.Windows.Forms.Label
        Friend WithEvents LblPassword As System.Windows.Forms.Label
        Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
        Friend WithEvents ChkNeedAuth As System.Windows.Forms.CheckBox
        Friend WithEvents CmdDetectSmtp As System.Windows.Forms.Button
        Friend WithEvents TxtSmtpAddress As System.Windows.Forms.TextBox
        Friend WithEvents LblPopPassword As System.Windows.Forms.Label
        Friend WithEvents LblPopAccountName As System.Windows.Forms.Label
        Friend WithEvents LblPopServer As System.Windows.Forms.Label
        Friend WithEvents NudPopPortNo As System.Windows.Forms.NumericUpDown
        Friend WithEvents LblPopPortNo As System.Windows.Forms.Label
        Friend WithEvents TxtPopPassword As System.Windows.Forms.TextBox
        Friend WithEvents TxtPopAccountName As System.Windows.Forms.TextBox
        Friend WithEvents TxtPopServer As System.Windows.Forms.TextBox
        Friend WithEvents CmdPopDefault As System.Windows.Forms.Button
        Friend WithEvents NudPopWaitInterval As System.Windows.Forms.NumericUpDown
        Friend WithEvents LblPopWaitInterval As System.Windows.Forms.Label
        Friend WithEvents ChkSSLconnection As System.Windows.Forms.CheckBox
        Friend WithEvents LblSmtpServerAddress As System.Windows.Forms.Label
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents txtOwnSendingSpeed As System.Windows.Forms.TextBox
        Friend WithEvents ChkOwnMailServer As System.Windows.Forms.CheckBox
        Friend WithEvents TrackBar As System.Windows.Forms.TrackBar
        Friend WithEvents LblFasterSpeed As System.Windows.Forms.Label
        Friend WithEvents LblSlowestSpeed As System.Windows.Forms.Label
        Friend WithEvents LblSendingSpeed As System.Windows.Forms.Label
        Friend WithEvents LblSendingEstimationDesc As System.Windows.Forms.Label
        Friend WithEvents TxtBccRate As System.Windows.Forms.TextBox
        Friend WithEvents ChkDefault As System.Windows.Forms.CheckBox
        Friend WithEvents LblBccRate As System.Windows.Forms.Label
        Friend WithEvents LblBccRateDesc As System.Windows.Forms.Label
        Friend WithEvents TabPageBounce As System.Windows.Forms.TabPage
        Friend WithEvents GbxPOP3Info As System.Windows.Forms.GroupBox
        Friend WithEvents RdoNeedBounceHandling As System.Windows.Forms.RadioButton
        Friend WithEvents GbxBouncePOP3 As System.Windows.Forms.GroupBox
        Friend WithEvents LblBounceEmailInfo As System.Windows.Forms.Label
        Friend WithEvents TxtBounceEmailAddress As System.Windows.Forms.TextBox
        Friend WithEvents LblReplyToInfo As System.Windows.Forms.Label
        Friend WithEvents LblReplyToAddress As System.Windows.Forms.Label
        Friend WithEvents TxtReplyToAddress As System.Windows.Forms.TextBox
        Friend WithEvents LblBounceEmailAddress As System.Windows.Forms.Label
        Friend WithEvents CmdBouncePOP3Default As System.Windows.Forms.Button
        Friend WithEvents NudBouncePOP3PortNo As System.Windows.Forms.NumericUpDown
        Friend WithEvents TxtBouncePOP3Pwd As System.Windows.Forms.TextBox
        Friend WithEvents TxtBouncePOP3AccName As System.Windows.Forms.TextBox
        Friend WithEvents TxtBouncePOP3Address As System.Windows.Forms.TextBox
        Friend WithEvents LblBouncePOP3Pwd As System.Windows.Forms.Label
        Friend WithEvents LblBouncePOP3AccName As System.Windows.Forms.Label
        Friend WithEvents LblBouncePOP3Address As System.Windows.Forms.Label
        Friend WithEvents LblBouncePOP3PortNo As System.Windows.Forms.Label
        Friend WithEvents CmdDetectPOP3 As System.Windows.Forms.Button
        Friend WithEvents ChkHardBounceSSl As System.Windows.Forms.CheckBox
        Friend WithEvents GbxFromEmailSetting As System.Windows.Forms.GroupBox
        Friend WithEvents LblPOP3OutgoingTitle As System.Windows.Forms.Label
        Friend WithEvents TxtSendFromAddress As System.Windows.Forms.TextBox
        Friend WithEvents LblFromEmailAddress As System.Windows.Forms.Label
        Friend WithEvents LblFromName As System.Windows.Forms.Label
        Friend WithEvents TxtSendFromName As System.Windows.Forms.TextBox
        Friend WithEvents RdoNoBounceHandling As System.Windows.Forms.RadioButton
        Friend WithEvents TabPageOptOut As System.Windows.Forms.TabPage
        Friend WithEvents GbxOptOutPOP3 As System.Windows.Forms.GroupBox
        Friend WithEvents GbxUnsubscribeTag As System.Windows.Forms.GroupBox
        Friend WithEvents CmdFooterDefault As System.Windows.Forms.Button
        Friend WithEvents TxtOptOutPOP3EmailSubject As System.Windows.Forms.TextBox
        Friend WithEvents LblOptOutEmailSubject As System.Windows.Forms.Label
        Friend WithEvents ChkIncludeFooter As System.Windows.Forms.CheckBox
        Friend WithEvents TxtFooterText As System.Windows.Forms.TextBox
        Friend WithEvents TxtOptOutPOP3LinkDesc As System.Windows.Forms.TextBox
        Friend WithEvents LblUnsubInfo As System.Windows.Forms.Label
        Friend WithEvents GbxOptOutPOP3Info As System.Windows.Forms.GroupBox
        Friend WithEvents ChkOptOutSSl As System.Windows.Forms.CheckBox
        Friend WithEvents LblUnsubHandlingInfo As System.Windows.Forms.Label
        Friend WithEvents CmdOptOutPOP3Default As System.Windows.Forms.Button
        Friend WithEvents CmdDetectOptOutPOP3 As System.Windows.Forms.Button
        Friend WithEvents TxtOptOutEmailAddress As System.Windows.Forms.TextBox
        Friend WithEvents LblOptOutEmailAddress As System.Windows.Forms.Label
        Friend WithEvents TxtOptOutPOP3Pwd As System.Windows.Forms.TextBox
        Friend WithEvents TxtOptOutPOP3AccName As System.Windows.Forms.TextBox
        Friend WithEvents LblOptOutPOP3Pwd As System.Windows.Forms.Label
        Friend WithEvents LblOptOutPOP3AccName As System.Windows.Forms.Label
        Friend WithEvents LblOptOutPOP3PortNo As System.Windows.Forms.Label
        Friend WithEvents NudOptOutPOP3PortNo As System.Windows.Forms.NumericUpDown
        Friend WithEvents TxtOptOutPOP3Address As System.Windows.Forms.TextBox
        Friend WithEvents LblOptOutPOP3Address As System.Windows.Forms.Label
        Friend WithEvents RdoNotRequestOptOut As System.Windows.Forms.RadioButton
        Friend WithEvents RdoRequestOptOut As System.Windows.Forms.RadioButton
        Friend WithEvents LblUnsubscribeMgt As System.Windows.Forms.Label
        Friend WithEvents CmdCancel As System.Windows.Forms.Button
        Friend WithEvents CmdOK As System.Windows.Forms.Button
        Friend WithEvents CmdApply As System.Windows.Forms.Button
        Friend WithEvents XPVisualStyleProvider As Skybound.VisualStyles.VisualStyleProvider


    End Class
End Namespace
