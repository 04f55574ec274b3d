Namespace Main
Partial Class MailServerConfig
    Inherits MELRANIX.WinsForm.Base.BaseForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MailServerConfig))
        Me.TabMailServerConfig = New System.Windows.Forms.TabControl()
        Me.TabPageSmtp = New System.Windows.Forms.TabPage()
        Me.GbxSMTPInfo = New System.Windows.Forms.GroupBox()
        Me.LblEncoding = New System.Windows.Forms.Label()
        Me.CbxEncoding = New System.Windows.Forms.ComboBox()
        Me.LblCharSet = New System.Windows.Forms.Label()
        Me.CbxCharSet = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CmdSendTestEmail = New System.Windows.Forms.Button()
        Me.CmdPopTestConnection = New System.Windows.Forms.Button()
        Me.NudPopInterval = New System.Windows.Forms.NumericUpDown()
        Me.LblPopInterval = New System.Windows.Forms.Label()
        Me.ChkPopB4Send = New System.Windows.Forms.CheckBox()
        Me.LblAccName = New System.Windows.Forms.Label()
        Me.TxtAccName = New System.Windows.Forms.TextBox()
        Me.CmdDefault = New System.Windows.Forms.Button()
        Me.NudSMTPPortNo = New System.Windows.Forms.NumericUpDown()
        Me.LblSMTPPortNo = New System.Windows.Forms.Label()
        Me.LblPassword = New System.Windows.Forms.Label()
        Me.TxtPassword = New System.Windows.Forms.TextBox()
        Me.ChkNeedAuth = New System.Windows.Forms.CheckBox()
        Me.CmdDetectSmtp = New System.Windows.Forms.Button()
        Me.TxtSmtpAddress = New System.Windows.Forms.TextBox()
        Me.LblPopPassword = New System.Windows.Forms.Label()
        Me.LblPopAccountName = New System.Windows.Forms.Label()
        Me.LblPopServer = New System.Windows.Forms.Label()
        Me.NudPopPortNo = New System.Windows.Forms.NumericUpDown()
        Me.LblPopPortNo = New System.Windows.Forms.Label()
        Me.TxtPopPassword = New System.Windows.Forms.TextBox()
        Me.TxtPopAccountName = New System.Windows.Forms.TextBox()
        Me.TxtPopServer = New System.Windows.Forms.TextBox()
        Me.CmdPopDefault = New System.Windows.Forms.Button()
        Me.NudPopWaitInterval = New System.Windows.Forms.NumericUpDown()
        Me.LblPopWaitInterval = New System.Windows.Forms.Label()
        Me.ChkSSLconnection = New System.Windows.Forms.CheckBox()
        Me.LblSmtpServerAddress = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtOwnSendingSpeed = New System.Windows.Forms.TextBox()
        Me.ChkOwnMailServer = New System.Windows.Forms.CheckBox()
        Me.TrackBar = New System.Windows.Forms.TrackBar()
        Me.LblFasterSpeed = New System.Windows.Forms.Label()
        Me.LblSlowestSpeed = New System.Windows.Forms.Label()
        Me.LblSendingSpeed = New System.Windows.Forms.Label()
        Me.LblSendingEstimationDesc = New System.Windows.Forms.Label()
        Me.TxtBccRate = New System.Windows.Forms.TextBox()
        Me.ChkDefault = New System.Windows.Forms.CheckBox()
        Me.LblBccRate = New System.Windows.Forms.Label()
        Me.LblBccRateDesc = New System.Windows.Forms.Label()
        Me.TabPageBounce = New System.Windows.Forms.TabPage()
        Me.GbxPOP3Info = New System.Windows.Forms.GroupBox()
        Me.RdoNeedBounceHandling = New System.Windows.Forms.RadioButton()
        Me.GbxBouncePOP3 = New System.Windows.Forms.GroupBox()
        Me.LblBounceEmailInfo = New System.Windows.Forms.Label()
        Me.TxtBounceEmailAddress = New System.Windows.Forms.TextBox()
        Me.LblReplyToInfo = New System.Windows.Forms.Label()
        Me.LblReplyToAddress = New System.Windows.Forms.Label()
        Me.TxtReplyToAddress = New System.Windows.Forms.TextBox()
        Me.LblBounceEmailAddress = New System.Windows.Forms.Label()
        Me.CmdBouncePOP3Default = New System.Windows.Forms.Button()
        Me.NudBouncePOP3PortNo = New System.Windows.Forms.NumericUpDown()
        Me.TxtBouncePOP3Pwd = New System.Windows.Forms.TextBox()
        Me.TxtBouncePOP3AccName = New System.Windows.Forms.TextBox()
        Me.TxtBouncePOP3Address = New System.Windows.Forms.TextBox()
        Me.LblBouncePOP3Pwd = New System.Windows.Forms.Label()
        Me.LblBouncePOP3AccName = New System.Windows.Forms.Label()
        Me.LblBouncePOP3Address = New System.Windows.Forms.Label()
        Me.LblBouncePOP3PortNo = New System.Windows.Forms.Label()
        Me.CmdDetectPOP3 = New System.Windows.Forms.Button()
        Me.ChkHardBounceSSl = New System.Windows.Forms.CheckBox()
        Me.GbxFromEmailSetting = New System.Windows.Forms.GroupBox()
        Me.LblPOP3OutgoingTitle = New System.Windows.Forms.Label()
        Me.TxtSendFromAddress = New System.Windows.Forms.TextBox()
        Me.LblFromEmailAddress = New System.Windows.Forms.Label()
        Me.LblFromName = New System.Windows.Forms.Label()
        Me.TxtSendFromName = New System.Windows.Forms.TextBox()
        Me.RdoNoBounceHandling = New System.Windows.Forms.RadioButton()
        Me.TabPageOptOut = New System.Windows.Forms.TabPage()
        Me.GbxOptOutPOP3 = New System.Windows.Forms.GroupBox()
        Me.GbxUnsubscribeTag = New System.Windows.Forms.GroupBox()
        Me.CmdFooterDefault = New System.Windows.Forms.Button()
        Me.TxtOptOutPOP3EmailSubject = New System.Windows.Forms.TextBox()
        Me.LblOptOutEmailSubject = New System.Windows.Forms.Label()
        Me.ChkIncludeFooter = New System.Windows.Forms.CheckBox()
        Me.TxtFooterText = New System.Windows.Forms.TextBox()
        Me.TxtOptOutPOP3LinkDesc = New System.Windows.Forms.TextBox()
        Me.LblUnsubInfo = New System.Windows.Forms.Label()
        Me.GbxOptOutPOP3Info = New System.Windows.Forms.GroupBox()
        Me.ChkOptOutSSl = New System.Windows.Forms.CheckBox()
        Me.LblUnsubHandlingInfo = New System.Windows.Forms.Label()
        Me.CmdOptOutPOP3Default = New System.Windows.Forms.Button()
        Me.CmdDetectOptOutPOP3 = New System.Windows.Forms.Button()
        Me.TxtOptOutEmailAddress = New System.Windows.Forms.TextBox()
        Me.LblOptOutEmailAddress = New System.Windows.Forms.Label()
        Me.TxtOptOutPOP3Pwd = New System.Windows.Forms.TextBox()
        Me.TxtOptOutPOP3AccName = New System.Windows.Forms.TextBox()
        Me.LblOptOutPOP3Pwd = New System.Windows.Forms.Label()
        Me.LblOptOutPOP3AccName = New System.Windows.Forms.Label()
        Me.LblOptOutPOP3PortNo = New System.Windows.Forms.Label()
        Me.NudOptOutPOP3PortNo = New System.Windows.Forms.NumericUpDown()
        Me.TxtOptOutPOP3Address = New System.Windows.Forms.TextBox()
        Me.LblOptOutPOP3Address = New System.Windows.Forms.Label()
        Me.RdoNotRequestOptOut = New System.Windows.Forms.RadioButton()
        Me.RdoRequestOptOut = New System.Windows.Forms.RadioButton()
        Me.LblUnsubscribeMgt = New System.Windows.Forms.Label()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdApply = New System.Windows.Forms.Button()
        Me.XPVisualStyleProvider = New Skybound.VisualStyles.VisualStyleProvider()
        Me.TabMailServerConfig.SuspendLayout()
        Me.TabPageSmtp.SuspendLayout()
        Me.GbxSMTPInfo.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NudPopInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudSMTPPortNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudPopPortNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudPopWaitInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageBounce.SuspendLayout()
        Me.GbxPOP3Info.SuspendLayout()
        Me.GbxBouncePOP3.SuspendLayout()
        CType(Me.NudBouncePOP3PortNo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GbxFromEmailSetting.SuspendLayout()
        Me.TabPageOptOut.SuspendLayout()
        Me.GbxOptOutPOP3.SuspendLayout()
        Me.GbxUnsubscribeTag.SuspendLayout()
        Me.GbxOptOutPOP3Info.SuspendLayout()
        CType(Me.NudOptOutPOP3PortNo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabMailServerConfig
        '
        Me.TabMailServerConfig.Controls.Add(Me.TabPageSmtp)
        Me.TabMailServerConfig.Controls.Add(Me.TabPageBounce)
        Me.TabMailServerConfig.Controls.Add(Me.TabPageOptOut)
        Me.TabMailServerConfig.Location = New System.Drawing.Point(12, 6)
        Me.TabMailServerConfig.Name = "TabMailServerConfig"
        Me.TabMailServerConfig.SelectedIndex = 0
        Me.TabMailServerConfig.Size = New System.Drawing.Size(512, 498)
        Me.TabMailServerConfig.TabIndex = 0
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TabMailServerConfig, True)
        '
        'TabPageSmtp
        '
        Me.TabPageSmtp.Controls.Add(Me.GbxSMTPInfo)
        Me.TabPageSmtp.Controls.Add(Me.ChkDefault)
        Me.TabPageSmtp.Controls.Add(Me.LblBccRate)
        Me.TabPageSmtp.Controls.Add(Me.LblBccRateDesc)
        Me.TabPageSmtp.Location = New System.Drawing.Point(4, 21)
        Me.TabPageSmtp.Name = "TabPageSmtp"
        Me.TabPageSmtp.Size = New System.Drawing.Size(504, 473)
        Me.TabPageSmtp.TabIndex = 0
        Me.TabPageSmtp.Text = "SMTP"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TabPageSmtp, True)
        '
        'GbxSMTPInfo
        '
        Me.GbxSMTPInfo.Controls.Add(Me.LblEncoding)
        Me.GbxSMTPInfo.Controls.Add(Me.CbxEncoding)
        Me.GbxSMTPInfo.Controls.Add(Me.LblCharSet)
        Me.GbxSMTPInfo.Controls.Add(Me.CbxCharSet)
        Me.GbxSMTPInfo.Controls.Add(Me.GroupBox2)
        Me.GbxSMTPInfo.Controls.Add(Me.GroupBox1)
        Me.GbxSMTPInfo.Controls.Add(Me.TxtBccRate)
        Me.GbxSMTPInfo.Location = New System.Drawing.Point(8, 8)
        Me.GbxSMTPInfo.Name = "GbxSMTPInfo"
        Me.GbxSMTPInfo.Size = New System.Drawing.Size(488, 440)
        Me.GbxSMTPInfo.TabIndex = 18
        Me.GbxSMTPInfo.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GbxSMTPInfo, True)
        '
        'LblEncoding
        '
        Me.LblEncoding.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblEncoding.Location = New System.Drawing.Point(208, 400)
        Me.LblEncoding.Name = "LblEncoding"
        Me.LblEncoding.Size = New System.Drawing.Size(112, 19)
        Me.LblEncoding.TabIndex = 52
        Me.LblEncoding.Text = "LblEncoding"
        Me.LblEncoding.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblEncoding, True)
        '
        'CbxEncoding
        '
        Me.CbxEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxEncoding.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CbxEncoding.Location = New System.Drawing.Point(328, 400)
        Me.CbxEncoding.Name = "CbxEncoding"
        Me.CbxEncoding.Size = New System.Drawing.Size(136, 23)
        Me.CbxEncoding.TabIndex = 21
        '
        'LblCharSet
        '
        Me.LblCharSet.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCharSet.Location = New System.Drawing.Point(8, 400)
        Me.LblCharSet.Name = "LblCharSet"
        Me.LblCharSet.Size = New System.Drawing.Size(80, 19)
        Me.LblCharSet.TabIndex = 48
        Me.LblCharSet.Text = "LblCharSet"
        Me.LblCharSet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblCharSet, True)
        '
        'CbxCharSet
        '
        Me.CbxCharSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxCharSet.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CbxCharSet.Location = New System.Drawing.Point(88, 400)
        Me.CbxCharSet.Name = "CbxCharSet"
        Me.CbxCharSet.Size = New System.Drawing.Size(112, 23)
        Me.CbxCharSet.TabIndex = 20
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CmdSendTestEmail)
        Me.GroupBox2.Controls.Add(Me.CmdPopTestConnection)
        Me.GroupBox2.Controls.Add(Me.NudPopInterval)
        Me.GroupBox2.Controls.Add(Me.LblPopInterval)
        Me.GroupBox2.Controls.Add(Me.ChkPopB4Send)
        Me.GroupBox2.Controls.Add(Me.LblAccName)
        Me.GroupBox2.Controls.Add(Me.TxtAccName)
        Me.GroupBox2.Controls.Add(Me.CmdDefault)
        Me.GroupBox2.Controls.Add(Me.NudSMTPPortNo)
        Me.GroupBox2.Controls.Add(Me.LblSMTPPortNo)
        Me.GroupBox2.Controls.Add(Me.LblPassword)
        Me.GroupBox2.Controls.Add(Me.TxtPassword)
        Me.GroupBox2.Controls.Add(Me.ChkNeedAuth)
        Me.GroupBox2.Controls.Add(Me.CmdDetectSmtp)
        Me.GroupBox2.Controls.Add(Me.TxtSmtpAddress)
        Me.GroupBox2.Controls.Add(Me.LblPopPassword)
        Me.GroupBox2.Controls.Add(Me.LblPopAccountName)
        Me.GroupBox2.Controls.Add(Me.LblPopServer)
        Me.GroupBox2.Controls.Add(Me.NudPopPortNo)
        Me.GroupBox2.Controls.Add(Me.LblPopPortNo)
        Me.GroupBox2.Controls.Add(Me.TxtPopPassword)
        Me.GroupBox2.Controls.Add(Me.TxtPopAccountName)
        Me.GroupBox2.Controls.Add(Me.TxtPopServer)
        Me.GroupBox2.Controls.Add(Me.CmdPopDefault)
        Me.GroupBox2.Controls.Add(Me.NudPopWaitInterval)
        Me.GroupBox2.Controls.Add(Me.LblPopWaitInterval)
        Me.GroupBox2.Controls.Add(Me.ChkSSLconnection)
        Me.GroupBox2.Controls.Add(Me.LblSmtpServerAddress)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(472, 254)
        Me.GroupBox2.TabIndex = 45
        Me.GroupBox2.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GroupBox2, True)
        '
        'CmdSendTestEmail
        '
        Me.CmdSendTestEmail.Location = New System.Drawing.Point(361, 218)
        Me.CmdSendTestEmail.Name = "CmdSendTestEmail"
        Me.CmdSendTestEmail.Size = New System.Drawing.Size(104, 25)
        Me.CmdSendTestEmail.TabIndex = 16
        Me.CmdSendTestEmail.Text = "Send Test Email"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdSendTestEmail, True)
        '
        'CmdPopTestConnection
        '
        Me.CmdPopTestConnection.Location = New System.Drawing.Point(255, 218)
        Me.CmdPopTestConnection.Name = "CmdPopTestConnection"
        Me.CmdPopTestConnection.Size = New System.Drawing.Size(104, 25)
        Me.CmdPopTestConnection.TabIndex = 15
        Me.CmdPopTestConnection.Text = "Test Connection"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdPopTestConnection, True)
        '
        'NudPopInterval
        '
        Me.NudPopInterval.Location = New System.Drawing.Point(416, 192)
        Me.NudPopInterval.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.NudPopInterval.Name = "NudPopInterval"
        Me.NudPopInterval.Size = New System.Drawing.Size(48, 22)
        Me.NudPopInterval.TabIndex = 31
        Me.NudPopInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NudPopInterval.Value = New Decimal(New Integer() {30, 0, 0, 0})
        Me.NudPopInterval.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.NudPopInterval, True)
        '
        'LblPopInterval
        '
        Me.LblPopInterval.Location = New System.Drawing.Point(322, 195)
        Me.LblPopInterval.Name = "LblPopInterval"
        Me.LblPopInterval.Size = New System.Drawing.Size(120, 23)
        Me.LblPopInterval.TabIndex = 29
        Me.LblPopInterval.Text = "Pop Interval (mins)"
        Me.LblPopInterval.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblPopInterval, True)
        '
        'ChkPopB4Send
        '
        Me.ChkPopB4Send.Location = New System.Drawing.Point(8, 120)
        Me.ChkPopB4Send.Name = "ChkPopB4Send"
        Me.ChkPopB4Send.Size = New System.Drawing.Size(351, 23)
        Me.ChkPopB4Send.TabIndex = 8
        Me.ChkPopB4Send.Text = "Pop Before Send"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.ChkPopB4Send, True)
        '
        'LblAccName
        '
        Me.LblAccName.Location = New System.Drawing.Point(37, 74)
        Me.LblAccName.Name = "LblAccName"
        Me.LblAccName.Size = New System.Drawing.Size(80, 16)
        Me.LblAccName.TabIndex = 8
        Me.LblAccName.Text = "Account Name"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblAccName, True)
        '
        'TxtAccName
        '
        Me.TxtAccName.Location = New System.Drawing.Point(136, 66)
        Me.TxtAccName.MaxLength = 100
        Me.TxtAccName.Name = "TxtAccName"
        Me.TxtAccName.Size = New System.Drawing.Size(184, 22)
        Me.TxtAccName.TabIndex = 3
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtAccName, True)
        '
        'CmdDefault
        '
        Me.CmdDefault.Location = New System.Drawing.Point(390, 64)
        Me.CmdDefault.Name = "CmdDefault"
        Me.CmdDefault.Size = New System.Drawing.Size(75, 25)
        Me.CmdDefault.TabIndex = 6
        Me.CmdDefault.Text = "Default"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdDefault, True)
        '
        'NudSMTPPortNo
        '
        Me.NudSMTPPortNo.Location = New System.Drawing.Point(416, 40)
        Me.NudSMTPPortNo.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.NudSMTPPortNo.Name = "NudSMTPPortNo"
        Me.NudSMTPPortNo.Size = New System.Drawing.Size(48, 22)
        Me.NudSMTPPortNo.TabIndex = 5
        Me.NudSMTPPortNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NudSMTPPortNo.Value = New Decimal(New Integer() {25, 0, 0, 0})
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.NudSMTPPortNo, True)
        '
        'LblSMTPPortNo
        '
        Me.LblSMTPPortNo.Location = New System.Drawing.Point(360, 44)
        Me.LblSMTPPortNo.Name = "LblSMTPPortNo"
        Me.LblSMTPPortNo.Size = New System.Drawing.Size(48, 18)
        Me.LblSMTPPortNo.TabIndex = 24
        Me.LblSMTPPortNo.Text = "Port No"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblSMTPPortNo, True)
        '
        'LblPassword
        '
        Me.LblPassword.Location = New System.Drawing.Point(37, 95)
        Me.LblPassword.Name = "LblPassword"
        Me.LblPassword.Size = New System.Drawing.Size(56, 17)
        Me.LblPassword.TabIndex = 7
        Me.LblPassword.Text = "Password"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblPassword, True)
        '
        'TxtPassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(136, 90)
        Me.TxtPassword.MaxLength = 100
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPassword.Size = New System.Drawing.Size(184, 22)
        Me.TxtPassword.TabIndex = 4
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtPassword, True)
        '
        'ChkNeedAuth
        '
        Me.ChkNeedAuth.Location = New System.Drawing.Point(8, 47)
        Me.ChkNeedAuth.Name = "ChkNeedAuth"
        Me.ChkNeedAuth.Size = New System.Drawing.Size(192, 23)
        Me.ChkNeedAuth.TabIndex = 2
        Me.ChkNeedAuth.Text = "Need Authentication"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.ChkNeedAuth, True)
        '
        'CmdDetectSmtp
        '
        Me.CmdDetectSmtp.Location = New System.Drawing.Point(361, 96)
        Me.CmdDetectSmtp.Name = "CmdDetectSmtp"
        Me.CmdDetectSmtp.Size = New System.Drawing.Size(104, 25)
        Me.CmdDetectSmtp.TabIndex = 7
        Me.CmdDetectSmtp.Text = "Test Connection"
        Me.CmdDetectSmtp.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdDetectSmtp, True)
        '
        'TxtSmtpAddress
        '
        Me.TxtSmtpAddress.Location = New System.Drawing.Point(134, 23)
        Me.TxtSmtpAddress.MaxLength = 100
        Me.TxtSmtpAddress.Name = "TxtSmtpAddress"
        Me.TxtSmtpAddress.Size = New System.Drawing.Size(184, 22)
        Me.TxtSmtpAddress.TabIndex = 1
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtSmtpAddress, True)
        '
        'LblPopPassword
        '
        Me.LblPopPassword.Location = New System.Drawing.Point(37, 196)
        Me.LblPopPassword.Name = "LblPopPassword"
        Me.LblPopPassword.Size = New System.Drawing.Size(72, 23)
        Me.LblPopPassword.TabIndex = 2
        Me.LblPopPassword.Text = "Password"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblPopPassword, True)
        '
        'LblPopAccountName
        '
        Me.LblPopAccountName.Location = New System.Drawing.Point(37, 171)
        Me.LblPopAccountName.Name = "LblPopAccountName"
        Me.LblPopAccountName.Size = New System.Drawing.Size(80, 23)
        Me.LblPopAccountName.TabIndex = 1
        Me.LblPopAccountName.Text = "Account Name"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblPopAccountName, True)
        '
        'LblPopServer
        '
        Me.LblPopServer.Location = New System.Drawing.Point(5, 146)
        Me.LblPopServer.Name = "LblPopServer"
        Me.LblPopServer.Size = New System.Drawing.Size(143, 22)
        Me.LblPopServer.TabIndex = 0
        Me.LblPopServer.Text = "POP Server"
        Me.LblPopServer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblPopServer, True)
        '
        'NudPopPortNo
        '
        Me.NudPopPortNo.Location = New System.Drawing.Point(416, 142)
        Me.NudPopPortNo.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.NudPopPortNo.Name = "NudPopPortNo"
        Me.NudPopPortNo.Size = New System.Drawing.Size(48, 22)
        Me.NudPopPortNo.TabIndex = 12
        Me.NudPopPortNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NudPopPortNo.Value = New Decimal(New Integer() {110, 0, 0, 0})
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.NudPopPortNo, True)
        '
        'LblPopPortNo
        '
        Me.LblPopPortNo.Location = New System.Drawing.Point(360, 145)
        Me.LblPopPortNo.Name = "LblPopPortNo"
        Me.LblPopPortNo.Size = New System.Drawing.Size(48, 19)
        Me.LblPopPortNo.TabIndex = 6
        Me.LblPopPortNo.Text = "Port No"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblPopPortNo, True)
        '
        'TxtPopPassword
        '
        Me.TxtPopPassword.Location = New System.Drawing.Point(154, 192)
        Me.TxtPopPassword.Name = "TxtPopPassword"
        Me.TxtPopPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPopPassword.Size = New System.Drawing.Size(166, 22)
        Me.TxtPopPassword.TabIndex = 11
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtPopPassword, True)
        '
        'TxtPopAccountName
        '
        Me.TxtPopAccountName.Location = New System.Drawing.Point(154, 168)
        Me.TxtPopAccountName.Name = "TxtPopAccountName"
        Me.TxtPopAccountName.Size = New System.Drawing.Size(166, 22)
        Me.TxtPopAccountName.TabIndex = 10
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtPopAccountName, True)
        '
        'TxtPopServer
        '
        Me.TxtPopServer.Location = New System.Drawing.Point(154, 144)
        Me.TxtPopServer.Name = "TxtPopServer"
        Me.TxtPopServer.Size = New System.Drawing.Size(166, 22)
        Me.TxtPopServer.TabIndex = 9
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtPopServer, True)
        '
        'CmdPopDefault
        '
        Me.CmdPopDefault.Location = New System.Drawing.Point(390, 166)
        Me.CmdPopDefault.Name = "CmdPopDefault"
        Me.CmdPopDefault.Size = New System.Drawing.Size(75, 25)
        Me.CmdPopDefault.TabIndex = 13
        Me.CmdPopDefault.Text = "Default"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdPopDefault, True)
        '
        'NudPopWaitInterval
        '
        Me.NudPopWaitInterval.Location = New System.Drawing.Point(416, 166)
        Me.NudPopWaitInterval.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.NudPopWaitInterval.Name = "NudPopWaitInterval"
        Me.NudPopWaitInterval.Size = New System.Drawing.Size(48, 22)
        Me.NudPopWaitInterval.TabIndex = 30
        Me.NudPopWaitInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NudPopWaitInterval.Value = New Decimal(New Integer() {40, 0, 0, 0})
        Me.NudPopWaitInterval.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.NudPopWaitInterval, True)
        '
        'LblPopWaitInterval
        '
        Me.LblPopWaitInterval.Location = New System.Drawing.Point(288, 168)
        Me.LblPopWaitInterval.Name = "LblPopWaitInterval"
        Me.LblPopWaitInterval.Size = New System.Drawing.Size(120, 24)
        Me.LblPopWaitInterval.TabIndex = 28
        Me.LblPopWaitInterval.Text = "Pop Wait Interval (sec)"
        Me.LblPopWaitInterval.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblPopWaitInterval, True)
        '
        'ChkSSLconnection
        '
        Me.ChkSSLconnection.Location = New System.Drawing.Point(8, 217)
        Me.ChkSSLconnection.Name = "ChkSSLconnection"
        Me.ChkSSLconnection.Size = New System.Drawing.Size(272, 25)
        Me.ChkSSLconnection.TabIndex = 14
        Me.ChkSSLconnection.Text = "My Server Requires a Secure Connection (SSL)"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.ChkSSLconnection, True)
        '
        'LblSmtpServerAddress
        '
        Me.LblSmtpServerAddress.Location = New System.Drawing.Point(6, 10)
        Me.LblSmtpServerAddress.Name = "LblSmtpServerAddress"
        Me.LblSmtpServerAddress.Size = New System.Drawing.Size(111, 37)
        Me.LblSmtpServerAddress.TabIndex = 0
        Me.LblSmtpServerAddress.Text = "SMTP Server"
        Me.LblSmtpServerAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblSmtpServerAddress, True)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtOwnSendingSpeed)
        Me.GroupBox1.Controls.Add(Me.ChkOwnMailServer)
        Me.GroupBox1.Controls.Add(Me.TrackBar)
        Me.GroupBox1.Controls.Add(Me.LblFasterSpeed)
        Me.GroupBox1.Controls.Add(Me.LblSlowestSpeed)
        Me.GroupBox1.Controls.Add(Me.LblSendingSpeed)
        Me.GroupBox1.Controls.Add(Me.LblSendingEstimationDesc)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 264)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(472, 128)
        Me.GroupBox1.TabIndex = 46
        Me.GroupBox1.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GroupBox1, True)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(417, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 12)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "per day"
        Me.Label1.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.Label1, True)
        '
        'txtOwnSendingSpeed
        '
        Me.txtOwnSendingSpeed.Enabled = False
        Me.txtOwnSendingSpeed.Location = New System.Drawing.Point(290, 80)
        Me.txtOwnSendingSpeed.Name = "txtOwnSendingSpeed"
        Me.txtOwnSendingSpeed.Size = New System.Drawing.Size(121, 22)
        Me.txtOwnSendingSpeed.TabIndex = 19
        Me.txtOwnSendingSpeed.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.txtOwnSendingSpeed, True)
        '
        'ChkOwnMailServer
        '
        Me.ChkOwnMailServer.AutoSize = True
        Me.ChkOwnMailServer.Enabled = False
        Me.ChkOwnMailServer.Location = New System.Drawing.Point(8, 86)
        Me.ChkOwnMailServer.Name = "ChkOwnMailServer"
        Me.ChkOwnMailServer.Size = New System.Drawing.Size(140, 16)
        Me.ChkOwnMailServer.TabIndex = 18
        Me.ChkOwnMailServer.Text = "Use My own Mail Server"
        Me.ChkOwnMailServer.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ChkOwnMailServer.UseVisualStyleBackColor = True
        Me.ChkOwnMailServer.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.ChkOwnMailServer, True)
        '
        'TrackBar
        '
        Me.TrackBar.LargeChange = 1
        Me.TrackBar.Location = New System.Drawing.Point(80, 40)
        Me.TrackBar.Maximum = 8
        Me.TrackBar.Name = "TrackBar"
        Me.TrackBar.Size = New System.Drawing.Size(320, 45)
        Me.TrackBar.TabIndex = 17
        Me.TrackBar.Value = 5
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TrackBar, True)
        '
        'LblFasterSpeed
        '
        Me.LblFasterSpeed.Location = New System.Drawing.Point(416, 48)
        Me.LblFasterSpeed.Name = "LblFasterSpeed"
        Me.LblFasterSpeed.Size = New System.Drawing.Size(38, 18)
        Me.LblFasterSpeed.TabIndex = 43
        Me.LblFasterSpeed.Text = "Fastest"
        Me.LblFasterSpeed.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblFasterSpeed, True)
        '
        'LblSlowestSpeed
        '
        Me.LblSlowestSpeed.Location = New System.Drawing.Point(16, 48)
        Me.LblSlowestSpeed.Name = "LblSlowestSpeed"
        Me.LblSlowestSpeed.Size = New System.Drawing.Size(48, 18)
        Me.LblSlowestSpeed.TabIndex = 42
        Me.LblSlowestSpeed.Text = "Slowest"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblSlowestSpeed, True)
        '
        'LblSendingSpeed
        '
        Me.LblSendingSpeed.Location = New System.Drawing.Point(8, 16)
        Me.LblSendingSpeed.Name = "LblSendingSpeed"
        Me.LblSendingSpeed.Size = New System.Drawing.Size(120, 18)
        Me.LblSendingSpeed.TabIndex = 44
        Me.LblSendingSpeed.Text = "Sending Speed"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblSendingSpeed, True)
        '
        'LblSendingEstimationDesc
        '
        Me.LblSendingEstimationDesc.Location = New System.Drawing.Point(137, 105)
        Me.LblSendingEstimationDesc.Name = "LblSendingEstimationDesc"
        Me.LblSendingEstimationDesc.Size = New System.Drawing.Size(320, 17)
        Me.LblSendingEstimationDesc.TabIndex = 40
        Me.LblSendingEstimationDesc.Text = "[ Approximate {0} email(s) per hour, {1} email(s) per day ]"
        Me.LblSendingEstimationDesc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblSendingEstimationDesc, True)
        '
        'TxtBccRate
        '
        Me.TxtBccRate.Location = New System.Drawing.Point(368, 400)
        Me.TxtBccRate.Name = "TxtBccRate"
        Me.TxtBccRate.Size = New System.Drawing.Size(112, 22)
        Me.TxtBccRate.TabIndex = 50
        Me.TxtBccRate.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtBccRate, True)
        '
        'ChkDefault
        '
        Me.ChkDefault.Checked = True
        Me.ChkDefault.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkDefault.Enabled = False
        Me.ChkDefault.Location = New System.Drawing.Point(8, 288)
        Me.ChkDefault.Name = "ChkDefault"
        Me.ChkDefault.Size = New System.Drawing.Size(80, 23)
        Me.ChkDefault.TabIndex = 17
        Me.ChkDefault.Text = "Default"
        Me.ChkDefault.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.ChkDefault, True)
        '
        'LblBccRate
        '
        Me.LblBccRate.Location = New System.Drawing.Point(24, 416)
        Me.LblBccRate.Name = "LblBccRate"
        Me.LblBccRate.Size = New System.Drawing.Size(152, 18)
        Me.LblBccRate.TabIndex = 36
        Me.LblBccRate.Text = "No. of recipient / message"
        Me.LblBccRate.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblBccRate, True)
        '
        'LblBccRateDesc
        '
        Me.LblBccRateDesc.Location = New System.Drawing.Point(280, 416)
        Me.LblBccRateDesc.Name = "LblBccRateDesc"
        Me.LblBccRateDesc.Size = New System.Drawing.Size(200, 17)
        Me.LblBccRateDesc.TabIndex = 40
        Me.LblBccRateDesc.Text = "(when no mail merge feature)"
        Me.LblBccRateDesc.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblBccRateDesc, True)
        '
        'TabPageBounce
        '
        Me.TabPageBounce.Controls.Add(Me.GbxPOP3Info)
        Me.TabPageBounce.Location = New System.Drawing.Point(4, 21)
        Me.TabPageBounce.Name = "TabPageBounce"
        Me.TabPageBounce.Size = New System.Drawing.Size(504, 473)
        Me.TabPageBounce.TabIndex = 2
        Me.TabPageBounce.Text = "POP3 Management"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TabPageBounce, True)
        '
        'GbxPOP3Info
        '
        Me.GbxPOP3Info.Controls.Add(Me.RdoNeedBounceHandling)
        Me.GbxPOP3Info.Controls.Add(Me.GbxBouncePOP3)
        Me.GbxPOP3Info.Controls.Add(Me.GbxFromEmailSetting)
        Me.GbxPOP3Info.Controls.Add(Me.LblFromName)
        Me.GbxPOP3Info.Controls.Add(Me.TxtSendFromName)
        Me.GbxPOP3Info.Controls.Add(Me.RdoNoBounceHandling)
        Me.GbxPOP3Info.Location = New System.Drawing.Point(8, 8)
        Me.GbxPOP3Info.Name = "GbxPOP3Info"
        Me.GbxPOP3Info.Size = New System.Drawing.Size(488, 440)
        Me.GbxPOP3Info.TabIndex = 27
        Me.GbxPOP3Info.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GbxPOP3Info, True)
        '
        'RdoNeedBounceHandling
        '
        Me.RdoNeedBounceHandling.Location = New System.Drawing.Point(16, 154)
        Me.RdoNeedBounceHandling.Name = "RdoNeedBounceHandling"
        Me.RdoNeedBounceHandling.Size = New System.Drawing.Size(460, 24)
        Me.RdoNeedBounceHandling.TabIndex = 4
        Me.RdoNeedBounceHandling.Text = "Bounced email handled by Pop-Right"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RdoNeedBounceHandling, True)
        '
        'GbxBouncePOP3
        '
        Me.GbxBouncePOP3.Controls.Add(Me.LblBounceEmailInfo)
        Me.GbxBouncePOP3.Controls.Add(Me.TxtBounceEmailAddress)
        Me.GbxBouncePOP3.Controls.Add(Me.LblReplyToInfo)
        Me.GbxBouncePOP3.Controls.Add(Me.LblReplyToAddress)
        Me.GbxBouncePOP3.Controls.Add(Me.TxtReplyToAddress)
        Me.GbxBouncePOP3.Controls.Add(Me.LblBounceEmailAddress)
        Me.GbxBouncePOP3.Controls.Add(Me.CmdBouncePOP3Default)
        Me.GbxBouncePOP3.Controls.Add(Me.NudBouncePOP3PortNo)
        Me.GbxBouncePOP3.Controls.Add(Me.TxtBouncePOP3Pwd)
        Me.GbxBouncePOP3.Controls.Add(Me.TxtBouncePOP3AccName)
        Me.GbxBouncePOP3.Controls.Add(Me.TxtBouncePOP3Address)
        Me.GbxBouncePOP3.Controls.Add(Me.LblBouncePOP3Pwd)
        Me.GbxBouncePOP3.Controls.Add(Me.LblBouncePOP3AccName)
        Me.GbxBouncePOP3.Controls.Add(Me.LblBouncePOP3Address)
        Me.GbxBouncePOP3.Controls.Add(Me.LblBouncePOP3PortNo)
        Me.GbxBouncePOP3.Controls.Add(Me.CmdDetectPOP3)
        Me.GbxBouncePOP3.Controls.Add(Me.ChkHardBounceSSl)
        Me.GbxBouncePOP3.Enabled = False
        Me.GbxBouncePOP3.Location = New System.Drawing.Point(24, 176)
        Me.GbxBouncePOP3.Name = "GbxBouncePOP3"
        Me.GbxBouncePOP3.Size = New System.Drawing.Size(456, 248)
        Me.GbxBouncePOP3.TabIndex = 14
        Me.GbxBouncePOP3.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GbxBouncePOP3, True)
        '
        'LblBounceEmailInfo
        '
        Me.LblBounceEmailInfo.Location = New System.Drawing.Point(16, 50)
        Me.LblBounceEmailInfo.Name = "LblBounceEmailInfo"
        Me.LblBounceEmailInfo.Size = New System.Drawing.Size(432, 16)
        Me.LblBounceEmailInfo.TabIndex = 54
        Me.LblBounceEmailInfo.Text = "[ A new email account is required to handle bounced email ]"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblBounceEmailInfo, True)
        '
        'TxtBounceEmailAddress
        '
        Me.TxtBounceEmailAddress.Location = New System.Drawing.Point(216, 20)
        Me.TxtBounceEmailAddress.MaxLength = 100
        Me.TxtBounceEmailAddress.Name = "TxtBounceEmailAddress"
        Me.TxtBounceEmailAddress.Size = New System.Drawing.Size(200, 22)
        Me.TxtBounceEmailAddress.TabIndex = 5
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtBounceEmailAddress, True)
        '
        'LblReplyToInfo
        '
        Me.LblReplyToInfo.Location = New System.Drawing.Point(16, 224)
        Me.LblReplyToInfo.Name = "LblReplyToInfo"
        Me.LblReplyToInfo.Size = New System.Drawing.Size(432, 16)
        Me.LblReplyToInfo.TabIndex = 53
        Me.LblReplyToInfo.Text = "[ Your normal email address applied when recipients reply to your email ]"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblReplyToInfo, True)
        '
        'LblReplyToAddress
        '
        Me.LblReplyToAddress.Location = New System.Drawing.Point(16, 200)
        Me.LblReplyToAddress.Name = "LblReplyToAddress"
        Me.LblReplyToAddress.Size = New System.Drawing.Size(128, 15)
        Me.LblReplyToAddress.TabIndex = 52
        Me.LblReplyToAddress.Text = "Reply-To Email Address"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblReplyToAddress, True)
        '
        'TxtReplyToAddress
        '
        Me.TxtReplyToAddress.Location = New System.Drawing.Point(152, 192)
        Me.TxtReplyToAddress.MaxLength = 100
        Me.TxtReplyToAddress.Name = "TxtReplyToAddress"
        Me.TxtReplyToAddress.Size = New System.Drawing.Size(200, 22)
        Me.TxtReplyToAddress.TabIndex = 13
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtReplyToAddress, True)
        '
        'LblBounceEmailAddress
        '
        Me.LblBounceEmailAddress.Location = New System.Drawing.Point(16, 25)
        Me.LblBounceEmailAddress.Name = "LblBounceEmailAddress"
        Me.LblBounceEmailAddress.Size = New System.Drawing.Size(192, 16)
        Me.LblBounceEmailAddress.TabIndex = 50
        Me.LblBounceEmailAddress.Text = "Email Address to handle bounced email"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblBounceEmailAddress, True)
        '
        'CmdBouncePOP3Default
        '
        Me.CmdBouncePOP3Default.Location = New System.Drawing.Point(265, 159)
        Me.CmdBouncePOP3Default.Name = "CmdBouncePOP3Default"
        Me.CmdBouncePOP3Default.Size = New System.Drawing.Size(75, 25)
        Me.CmdBouncePOP3Default.TabIndex = 11
        Me.CmdBouncePOP3Default.Text = "Default"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdBouncePOP3Default, True)
        '
        'NudBouncePOP3PortNo
        '
        Me.NudBouncePOP3PortNo.Location = New System.Drawing.Point(400, 79)
        Me.NudBouncePOP3PortNo.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.NudBouncePOP3PortNo.Name = "NudBouncePOP3PortNo"
        Me.NudBouncePOP3PortNo.Size = New System.Drawing.Size(48, 22)
        Me.NudBouncePOP3PortNo.TabIndex = 9
        Me.NudBouncePOP3PortNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NudBouncePOP3PortNo.Value = New Decimal(New Integer() {110, 0, 0, 0})
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.NudBouncePOP3PortNo, True)
        '
        'TxtBouncePOP3Pwd
        '
        Me.TxtBouncePOP3Pwd.Location = New System.Drawing.Point(114, 128)
        Me.TxtBouncePOP3Pwd.MaxLength = 100
        Me.TxtBouncePOP3Pwd.Name = "TxtBouncePOP3Pwd"
        Me.TxtBouncePOP3Pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtBouncePOP3Pwd.Size = New System.Drawing.Size(170, 22)
        Me.TxtBouncePOP3Pwd.TabIndex = 8
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtBouncePOP3Pwd, True)
        '
        'TxtBouncePOP3AccName
        '
        Me.TxtBouncePOP3AccName.Location = New System.Drawing.Point(114, 102)
        Me.TxtBouncePOP3AccName.MaxLength = 100
        Me.TxtBouncePOP3AccName.Name = "TxtBouncePOP3AccName"
        Me.TxtBouncePOP3AccName.Size = New System.Drawing.Size(170, 22)
        Me.TxtBouncePOP3AccName.TabIndex = 7
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtBouncePOP3AccName, True)
        '
        'TxtBouncePOP3Address
        '
        Me.TxtBouncePOP3Address.Location = New System.Drawing.Point(114, 76)
        Me.TxtBouncePOP3Address.MaxLength = 100
        Me.TxtBouncePOP3Address.Name = "TxtBouncePOP3Address"
        Me.TxtBouncePOP3Address.Size = New System.Drawing.Size(170, 22)
        Me.TxtBouncePOP3Address.TabIndex = 6
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtBouncePOP3Address, True)
        '
        'LblBouncePOP3Pwd
        '
        Me.LblBouncePOP3Pwd.Location = New System.Drawing.Point(16, 127)
        Me.LblBouncePOP3Pwd.Name = "LblBouncePOP3Pwd"
        Me.LblBouncePOP3Pwd.Size = New System.Drawing.Size(100, 16)
        Me.LblBouncePOP3Pwd.TabIndex = 12
        Me.LblBouncePOP3Pwd.Text = "Password"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblBouncePOP3Pwd, True)
        '
        'LblBouncePOP3AccName
        '
        Me.LblBouncePOP3AccName.Location = New System.Drawing.Point(16, 103)
        Me.LblBouncePOP3AccName.Name = "LblBouncePOP3AccName"
        Me.LblBouncePOP3AccName.Size = New System.Drawing.Size(100, 15)
        Me.LblBouncePOP3AccName.TabIndex = 11
        Me.LblBouncePOP3AccName.Text = "Account Name"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblBouncePOP3AccName, True)
        '
        'LblBouncePOP3Address
        '
        Me.LblBouncePOP3Address.Location = New System.Drawing.Point(16, 79)
        Me.LblBouncePOP3Address.Name = "LblBouncePOP3Address"
        Me.LblBouncePOP3Address.Size = New System.Drawing.Size(136, 16)
        Me.LblBouncePOP3Address.TabIndex = 10
        Me.LblBouncePOP3Address.Text = "POP3 Server"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblBouncePOP3Address, True)
        '
        'LblBouncePOP3PortNo
        '
        Me.LblBouncePOP3PortNo.Location = New System.Drawing.Point(350, 82)
        Me.LblBouncePOP3PortNo.Name = "LblBouncePOP3PortNo"
        Me.LblBouncePOP3PortNo.Size = New System.Drawing.Size(48, 18)
        Me.LblBouncePOP3PortNo.TabIndex = 26
        Me.LblBouncePOP3PortNo.Text = "Port No"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblBouncePOP3PortNo, True)
        '
        'CmdDetectPOP3
        '
        Me.CmdDetectPOP3.Location = New System.Drawing.Point(344, 159)
        Me.CmdDetectPOP3.Name = "CmdDetectPOP3"
        Me.CmdDetectPOP3.Size = New System.Drawing.Size(104, 25)
        Me.CmdDetectPOP3.TabIndex = 12
        Me.CmdDetectPOP3.Text = "Test Connection"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdDetectPOP3, True)
        '
        'ChkHardBounceSSl
        '
        Me.ChkHardBounceSSl.Location = New System.Drawing.Point(17, 153)
        Me.ChkHardBounceSSl.Name = "ChkHardBounceSSl"
        Me.ChkHardBounceSSl.Size = New System.Drawing.Size(291, 21)
        Me.ChkHardBounceSSl.TabIndex = 10
        Me.ChkHardBounceSSl.Text = "This Server Requires a Secure Connection (SSL)"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.ChkHardBounceSSl, True)
        '
        'GbxFromEmailSetting
        '
        Me.GbxFromEmailSetting.Controls.Add(Me.LblPOP3OutgoingTitle)
        Me.GbxFromEmailSetting.Controls.Add(Me.TxtSendFromAddress)
        Me.GbxFromEmailSetting.Controls.Add(Me.LblFromEmailAddress)
        Me.GbxFromEmailSetting.Location = New System.Drawing.Point(24, 66)
        Me.GbxFromEmailSetting.Name = "GbxFromEmailSetting"
        Me.GbxFromEmailSetting.Size = New System.Drawing.Size(456, 72)
        Me.GbxFromEmailSetting.TabIndex = 11
        Me.GbxFromEmailSetting.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GbxFromEmailSetting, True)
        '
        'LblPOP3OutgoingTitle
        '
        Me.LblPOP3OutgoingTitle.Location = New System.Drawing.Point(16, 42)
        Me.LblPOP3OutgoingTitle.Name = "LblPOP3OutgoingTitle"
        Me.LblPOP3OutgoingTitle.Size = New System.Drawing.Size(416, 23)
        Me.LblPOP3OutgoingTitle.TabIndex = 10
        Me.LblPOP3OutgoingTitle.Text = "[ Appear as From Email in outgoing message, use your normal email address ]"
        Me.LblPOP3OutgoingTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblPOP3OutgoingTitle, True)
        '
        'TxtSendFromAddress
        '
        Me.TxtSendFromAddress.Location = New System.Drawing.Point(120, 18)
        Me.TxtSendFromAddress.Name = "TxtSendFromAddress"
        Me.TxtSendFromAddress.Size = New System.Drawing.Size(200, 22)
        Me.TxtSendFromAddress.TabIndex = 3
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtSendFromAddress, True)
        '
        'LblFromEmailAddress
        '
        Me.LblFromEmailAddress.Location = New System.Drawing.Point(16, 24)
        Me.LblFromEmailAddress.Name = "LblFromEmailAddress"
        Me.LblFromEmailAddress.Size = New System.Drawing.Size(100, 17)
        Me.LblFromEmailAddress.TabIndex = 8
        Me.LblFromEmailAddress.Text = "Email Address"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblFromEmailAddress, True)
        '
        'LblFromName
        '
        Me.LblFromName.Location = New System.Drawing.Point(16, 21)
        Me.LblFromName.Name = "LblFromName"
        Me.LblFromName.Size = New System.Drawing.Size(120, 18)
        Me.LblFromName.TabIndex = 27
        Me.LblFromName.Text = "Sender Name"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblFromName, True)
        '
        'TxtSendFromName
        '
        Me.TxtSendFromName.Location = New System.Drawing.Point(144, 16)
        Me.TxtSendFromName.Name = "TxtSendFromName"
        Me.TxtSendFromName.Size = New System.Drawing.Size(200, 22)
        Me.TxtSendFromName.TabIndex = 1
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtSendFromName, True)
        '
        'RdoNoBounceHandling
        '
        Me.RdoNoBounceHandling.Checked = True
        Me.RdoNoBounceHandling.Location = New System.Drawing.Point(16, 48)
        Me.RdoNoBounceHandling.Name = "RdoNoBounceHandling"
        Me.RdoNoBounceHandling.Size = New System.Drawing.Size(460, 24)
        Me.RdoNoBounceHandling.TabIndex = 2
        Me.RdoNoBounceHandling.TabStop = True
        Me.RdoNoBounceHandling.Text = "Current email address  ( PR-MMM will not handle the bounced email for you )"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RdoNoBounceHandling, True)
        '
        'TabPageOptOut
        '
        Me.TabPageOptOut.Controls.Add(Me.GbxOptOutPOP3)
        Me.TabPageOptOut.Location = New System.Drawing.Point(4, 21)
        Me.TabPageOptOut.Name = "TabPageOptOut"
        Me.TabPageOptOut.Size = New System.Drawing.Size(504, 473)
        Me.TabPageOptOut.TabIndex = 3
        Me.TabPageOptOut.Text = "Opt-Out (Unsubscribe) Management"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TabPageOptOut, True)
        '
        'GbxOptOutPOP3
        '
        Me.GbxOptOutPOP3.Controls.Add(Me.GbxUnsubscribeTag)
        Me.GbxOptOutPOP3.Controls.Add(Me.GbxOptOutPOP3Info)
        Me.GbxOptOutPOP3.Controls.Add(Me.RdoNotRequestOptOut)
        Me.GbxOptOutPOP3.Controls.Add(Me.RdoRequestOptOut)
        Me.GbxOptOutPOP3.Controls.Add(Me.LblUnsubscribeMgt)
        Me.GbxOptOutPOP3.Location = New System.Drawing.Point(8, 8)
        Me.GbxOptOutPOP3.Name = "GbxOptOutPOP3"
        Me.GbxOptOutPOP3.Size = New System.Drawing.Size(488, 456)
        Me.GbxOptOutPOP3.TabIndex = 21
        Me.GbxOptOutPOP3.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GbxOptOutPOP3, True)
        '
        'GbxUnsubscribeTag
        '
        Me.GbxUnsubscribeTag.Controls.Add(Me.CmdFooterDefault)
        Me.GbxUnsubscribeTag.Controls.Add(Me.TxtOptOutPOP3EmailSubject)
        Me.GbxUnsubscribeTag.Controls.Add(Me.LblOptOutEmailSubject)
        Me.GbxUnsubscribeTag.Controls.Add(Me.ChkIncludeFooter)
        Me.GbxUnsubscribeTag.Controls.Add(Me.TxtFooterText)
        Me.GbxUnsubscribeTag.Controls.Add(Me.TxtOptOutPOP3LinkDesc)
        Me.GbxUnsubscribeTag.Controls.Add(Me.LblUnsubInfo)
        Me.GbxUnsubscribeTag.Location = New System.Drawing.Point(8, 220)
        Me.GbxUnsubscribeTag.Name = "GbxUnsubscribeTag"
        Me.GbxUnsubscribeTag.Size = New System.Drawing.Size(472, 224)
        Me.GbxUnsubscribeTag.TabIndex = 33
        Me.GbxUnsubscribeTag.TabStop = False
        Me.GbxUnsubscribeTag.Text = "Unsubscribe Tag"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GbxUnsubscribeTag, True)
        '
        'CmdFooterDefault
        '
        Me.CmdFooterDefault.Location = New System.Drawing.Point(374, 70)
        Me.CmdFooterDefault.Name = "CmdFooterDefault"
        Me.CmdFooterDefault.Size = New System.Drawing.Size(88, 25)
        Me.CmdFooterDefault.TabIndex = 37
        Me.CmdFooterDefault.Text = "Default"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdFooterDefault, True)
        '
        'TxtOptOutPOP3EmailSubject
        '
        Me.TxtOptOutPOP3EmailSubject.Enabled = False
        Me.TxtOptOutPOP3EmailSubject.Location = New System.Drawing.Point(128, 45)
        Me.TxtOptOutPOP3EmailSubject.MaxLength = 100
        Me.TxtOptOutPOP3EmailSubject.Name = "TxtOptOutPOP3EmailSubject"
        Me.TxtOptOutPOP3EmailSubject.Size = New System.Drawing.Size(224, 22)
        Me.TxtOptOutPOP3EmailSubject.TabIndex = 35
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtOptOutPOP3EmailSubject, True)
        '
        'LblOptOutEmailSubject
        '
        Me.LblOptOutEmailSubject.Location = New System.Drawing.Point(8, 48)
        Me.LblOptOutEmailSubject.Name = "LblOptOutEmailSubject"
        Me.LblOptOutEmailSubject.Size = New System.Drawing.Size(120, 24)
        Me.LblOptOutEmailSubject.TabIndex = 11
        Me.LblOptOutEmailSubject.Text = "Email Subject"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblOptOutEmailSubject, True)
        '
        'ChkIncludeFooter
        '
        Me.ChkIncludeFooter.Checked = True
        Me.ChkIncludeFooter.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkIncludeFooter.Location = New System.Drawing.Point(11, 70)
        Me.ChkIncludeFooter.Name = "ChkIncludeFooter"
        Me.ChkIncludeFooter.Size = New System.Drawing.Size(104, 24)
        Me.ChkIncludeFooter.TabIndex = 36
        Me.ChkIncludeFooter.Text = "Include Footer"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.ChkIncludeFooter, True)
        '
        'TxtFooterText
        '
        Me.TxtFooterText.Location = New System.Drawing.Point(10, 102)
        Me.TxtFooterText.Multiline = True
        Me.TxtFooterText.Name = "TxtFooterText"
        Me.TxtFooterText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtFooterText.Size = New System.Drawing.Size(454, 112)
        Me.TxtFooterText.TabIndex = 38
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtFooterText, True)
        '
        'TxtOptOutPOP3LinkDesc
        '
        Me.TxtOptOutPOP3LinkDesc.Location = New System.Drawing.Point(128, 21)
        Me.TxtOptOutPOP3LinkDesc.MaxLength = 100
        Me.TxtOptOutPOP3LinkDesc.Name = "TxtOptOutPOP3LinkDesc"
        Me.TxtOptOutPOP3LinkDesc.Size = New System.Drawing.Size(224, 22)
        Me.TxtOptOutPOP3LinkDesc.TabIndex = 34
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtOptOutPOP3LinkDesc, True)
        '
        'LblUnsubInfo
        '
        Me.LblUnsubInfo.Location = New System.Drawing.Point(8, 24)
        Me.LblUnsubInfo.Name = "LblUnsubInfo"
        Me.LblUnsubInfo.Size = New System.Drawing.Size(144, 23)
        Me.LblUnsubInfo.TabIndex = 0
        Me.LblUnsubInfo.Text = "Link Description "
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblUnsubInfo, True)
        '
        'GbxOptOutPOP3Info
        '
        Me.GbxOptOutPOP3Info.Controls.Add(Me.ChkOptOutSSl)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.LblUnsubHandlingInfo)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.CmdOptOutPOP3Default)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.CmdDetectOptOutPOP3)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.TxtOptOutEmailAddress)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.LblOptOutEmailAddress)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.TxtOptOutPOP3Pwd)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.TxtOptOutPOP3AccName)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.LblOptOutPOP3Pwd)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.LblOptOutPOP3AccName)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.LblOptOutPOP3PortNo)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.NudOptOutPOP3PortNo)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.TxtOptOutPOP3Address)
        Me.GbxOptOutPOP3Info.Controls.Add(Me.LblOptOutPOP3Address)
        Me.GbxOptOutPOP3Info.Enabled = False
        Me.GbxOptOutPOP3Info.Location = New System.Drawing.Point(8, 44)
        Me.GbxOptOutPOP3Info.Name = "GbxOptOutPOP3Info"
        Me.GbxOptOutPOP3Info.Size = New System.Drawing.Size(472, 168)
        Me.GbxOptOutPOP3Info.TabIndex = 25
        Me.GbxOptOutPOP3Info.TabStop = False
        Me.GbxOptOutPOP3Info.Text = "Opt-Out Information"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GbxOptOutPOP3Info, True)
        '
        'ChkOptOutSSl
        '
        Me.ChkOptOutSSl.Location = New System.Drawing.Point(361, 58)
        Me.ChkOptOutSSl.Name = "ChkOptOutSSl"
        Me.ChkOptOutSSl.Size = New System.Drawing.Size(66, 21)
        Me.ChkOptOutSSl.TabIndex = 30
        Me.ChkOptOutSSl.Text = "(SSL)"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.ChkOptOutSSl, True)
        '
        'LblUnsubHandlingInfo
        '
        Me.LblUnsubHandlingInfo.Location = New System.Drawing.Point(8, 28)
        Me.LblUnsubHandlingInfo.Name = "LblUnsubHandlingInfo"
        Me.LblUnsubHandlingInfo.Size = New System.Drawing.Size(547, 25)
        Me.LblUnsubHandlingInfo.TabIndex = 49
        Me.LblUnsubHandlingInfo.Text = "[ Optional : Unsubscribe email account is used to handle unsubscribe (Opt-out) re" & _
            "quests. ]"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblUnsubHandlingInfo, True)
        '
        'CmdOptOutPOP3Default
        '
        Me.CmdOptOutPOP3Default.Location = New System.Drawing.Point(277, 131)
        Me.CmdOptOutPOP3Default.Name = "CmdOptOutPOP3Default"
        Me.CmdOptOutPOP3Default.Size = New System.Drawing.Size(75, 25)
        Me.CmdOptOutPOP3Default.TabIndex = 32
        Me.CmdOptOutPOP3Default.Text = "Default"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdOptOutPOP3Default, True)
        '
        'CmdDetectOptOutPOP3
        '
        Me.CmdDetectOptOutPOP3.Location = New System.Drawing.Point(360, 131)
        Me.CmdDetectOptOutPOP3.Name = "CmdDetectOptOutPOP3"
        Me.CmdDetectOptOutPOP3.Size = New System.Drawing.Size(104, 25)
        Me.CmdDetectOptOutPOP3.TabIndex = 33
        Me.CmdDetectOptOutPOP3.Text = "Test Connection"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdDetectOptOutPOP3, True)
        '
        'TxtOptOutEmailAddress
        '
        Me.TxtOptOutEmailAddress.Location = New System.Drawing.Point(128, 57)
        Me.TxtOptOutEmailAddress.MaxLength = 100
        Me.TxtOptOutEmailAddress.Name = "TxtOptOutEmailAddress"
        Me.TxtOptOutEmailAddress.Size = New System.Drawing.Size(208, 22)
        Me.TxtOptOutEmailAddress.TabIndex = 26
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtOptOutEmailAddress, True)
        '
        'LblOptOutEmailAddress
        '
        Me.LblOptOutEmailAddress.Location = New System.Drawing.Point(8, 60)
        Me.LblOptOutEmailAddress.Name = "LblOptOutEmailAddress"
        Me.LblOptOutEmailAddress.Size = New System.Drawing.Size(120, 15)
        Me.LblOptOutEmailAddress.TabIndex = 30
        Me.LblOptOutEmailAddress.Text = "Opt-Out Email Address"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblOptOutEmailAddress, True)
        '
        'TxtOptOutPOP3Pwd
        '
        Me.TxtOptOutPOP3Pwd.Location = New System.Drawing.Point(128, 132)
        Me.TxtOptOutPOP3Pwd.MaxLength = 100
        Me.TxtOptOutPOP3Pwd.Name = "TxtOptOutPOP3Pwd"
        Me.TxtOptOutPOP3Pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtOptOutPOP3Pwd.Size = New System.Drawing.Size(144, 22)
        Me.TxtOptOutPOP3Pwd.TabIndex = 29
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtOptOutPOP3Pwd, True)
        '
        'TxtOptOutPOP3AccName
        '
        Me.TxtOptOutPOP3AccName.Location = New System.Drawing.Point(128, 108)
        Me.TxtOptOutPOP3AccName.MaxLength = 100
        Me.TxtOptOutPOP3AccName.Name = "TxtOptOutPOP3AccName"
        Me.TxtOptOutPOP3AccName.Size = New System.Drawing.Size(144, 22)
        Me.TxtOptOutPOP3AccName.TabIndex = 28
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtOptOutPOP3AccName, True)
        '
        'LblOptOutPOP3Pwd
        '
        Me.LblOptOutPOP3Pwd.Location = New System.Drawing.Point(8, 133)
        Me.LblOptOutPOP3Pwd.Name = "LblOptOutPOP3Pwd"
        Me.LblOptOutPOP3Pwd.Size = New System.Drawing.Size(100, 17)
        Me.LblOptOutPOP3Pwd.TabIndex = 12
        Me.LblOptOutPOP3Pwd.Text = "Password"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblOptOutPOP3Pwd, True)
        '
        'LblOptOutPOP3AccName
        '
        Me.LblOptOutPOP3AccName.Location = New System.Drawing.Point(8, 110)
        Me.LblOptOutPOP3AccName.Name = "LblOptOutPOP3AccName"
        Me.LblOptOutPOP3AccName.Size = New System.Drawing.Size(104, 18)
        Me.LblOptOutPOP3AccName.TabIndex = 11
        Me.LblOptOutPOP3AccName.Text = "Account Name"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblOptOutPOP3AccName, True)
        '
        'LblOptOutPOP3PortNo
        '
        Me.LblOptOutPOP3PortNo.Location = New System.Drawing.Point(360, 88)
        Me.LblOptOutPOP3PortNo.Name = "LblOptOutPOP3PortNo"
        Me.LblOptOutPOP3PortNo.Size = New System.Drawing.Size(48, 18)
        Me.LblOptOutPOP3PortNo.TabIndex = 45
        Me.LblOptOutPOP3PortNo.Text = "Port No"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblOptOutPOP3PortNo, True)
        '
        'NudOptOutPOP3PortNo
        '
        Me.NudOptOutPOP3PortNo.Location = New System.Drawing.Point(414, 85)
        Me.NudOptOutPOP3PortNo.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.NudOptOutPOP3PortNo.Name = "NudOptOutPOP3PortNo"
        Me.NudOptOutPOP3PortNo.Size = New System.Drawing.Size(48, 22)
        Me.NudOptOutPOP3PortNo.TabIndex = 31
        Me.NudOptOutPOP3PortNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NudOptOutPOP3PortNo.Value = New Decimal(New Integer() {110, 0, 0, 0})
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.NudOptOutPOP3PortNo, True)
        '
        'TxtOptOutPOP3Address
        '
        Me.TxtOptOutPOP3Address.Location = New System.Drawing.Point(128, 84)
        Me.TxtOptOutPOP3Address.MaxLength = 100
        Me.TxtOptOutPOP3Address.Name = "TxtOptOutPOP3Address"
        Me.TxtOptOutPOP3Address.Size = New System.Drawing.Size(144, 22)
        Me.TxtOptOutPOP3Address.TabIndex = 27
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtOptOutPOP3Address, True)
        '
        'LblOptOutPOP3Address
        '
        Me.LblOptOutPOP3Address.Location = New System.Drawing.Point(8, 87)
        Me.LblOptOutPOP3Address.Name = "LblOptOutPOP3Address"
        Me.LblOptOutPOP3Address.Size = New System.Drawing.Size(120, 16)
        Me.LblOptOutPOP3Address.TabIndex = 44
        Me.LblOptOutPOP3Address.Text = "POP3 Server"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblOptOutPOP3Address, True)
        '
        'RdoNotRequestOptOut
        '
        Me.RdoNotRequestOptOut.Checked = True
        Me.RdoNotRequestOptOut.Location = New System.Drawing.Point(386, 18)
        Me.RdoNotRequestOptOut.Name = "RdoNotRequestOptOut"
        Me.RdoNotRequestOptOut.Size = New System.Drawing.Size(64, 25)
        Me.RdoNotRequestOptOut.TabIndex = 24
        Me.RdoNotRequestOptOut.TabStop = True
        Me.RdoNotRequestOptOut.Text = "No"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RdoNotRequestOptOut, True)
        '
        'RdoRequestOptOut
        '
        Me.RdoRequestOptOut.Location = New System.Drawing.Point(338, 18)
        Me.RdoRequestOptOut.Name = "RdoRequestOptOut"
        Me.RdoRequestOptOut.Size = New System.Drawing.Size(64, 25)
        Me.RdoRequestOptOut.TabIndex = 23
        Me.RdoRequestOptOut.Text = "Yes"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RdoRequestOptOut, True)
        '
        'LblUnsubscribeMgt
        '
        Me.LblUnsubscribeMgt.Location = New System.Drawing.Point(8, 16)
        Me.LblUnsubscribeMgt.Name = "LblUnsubscribeMgt"
        Me.LblUnsubscribeMgt.Size = New System.Drawing.Size(320, 24)
        Me.LblUnsubscribeMgt.TabIndex = 35
        Me.LblUnsubscribeMgt.Text = "Email Account for handling Unsubscribe request : [Yes / No ]"
        Me.LblUnsubscribeMgt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblUnsubscribeMgt, True)
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(360, 512)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.CmdCancel.TabIndex = 24
        Me.CmdCancel.Text = "Cancel"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdCancel, True)
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(272, 512)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(75, 25)
        Me.CmdOK.TabIndex = 23
        Me.CmdOK.Text = "OK"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdOK, True)
        '
        'CmdApply
        '
        Me.CmdApply.Location = New System.Drawing.Point(448, 512)
        Me.CmdApply.Name = "CmdApply"
        Me.CmdApply.Size = New System.Drawing.Size(75, 25)
        Me.CmdApply.TabIndex = 25
        Me.CmdApply.Text = "Apply"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdApply, True)
        '
        'MailServerConfig
        '
        Me.ClientSize = New System.Drawing.Size(532, 551)
        Me.Controls.Add(Me.CmdApply)
        Me.Controls.Add(Me.TabMailServerConfig)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOK)
        Me.Font = New System.Drawing.Font("PMingLiU", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MailServerConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MailServerConfig"
        Me.TabMailServerConfig.ResumeLayout(False)
        Me.TabPageSmtp.ResumeLayout(False)
        Me.GbxSMTPInfo.ResumeLayout(False)
        Me.GbxSMTPInfo.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NudPopInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudSMTPPortNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudPopPortNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudPopWaitInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.TrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageBounce.ResumeLayout(False)
        Me.GbxPOP3Info.ResumeLayout(False)
        Me.GbxPOP3Info.PerformLayout()
        Me.GbxBouncePOP3.ResumeLayout(False)
        Me.GbxBouncePOP3.PerformLayout()
        CType(Me.NudBouncePOP3PortNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GbxFromEmailSetting.ResumeLayout(False)
        Me.GbxFromEmailSetting.PerformLayout()
        Me.TabPageOptOut.ResumeLayout(False)
        Me.GbxOptOutPOP3.ResumeLayout(False)
        Me.GbxUnsubscribeTag.ResumeLayout(False)
        Me.GbxUnsubscribeTag.PerformLayout()
        Me.GbxOptOutPOP3Info.ResumeLayout(False)
        Me.GbxOptOutPOP3Info.PerformLayout()
        CType(Me.NudOptOutPOP3PortNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
