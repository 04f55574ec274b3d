Namespace Main
Partial Class CampaignHeaderForm
    Inherits MELRANIX.WinsForm.Base.BaseForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        Call MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents GrpBoxCampInfo As System.Windows.Forms.GroupBox
    Friend WithEvents TxtReplyTo As System.Windows.Forms.TextBox
    Friend WithEvents TxtCampaignDesc As System.Windows.Forms.TextBox
    Friend WithEvents LblCampaignDesc As System.Windows.Forms.Label
    Friend WithEvents TxtCampaignName As System.Windows.Forms.TextBox
    Friend WithEvents LblCampaignName As System.Windows.Forms.Label
    Friend WithEvents CmdOK As System.Windows.Forms.Button
    Friend WithEvents ChkIgnoreOptOut As System.Windows.Forms.CheckBox
    Friend WithEvents CmdDefault As System.Windows.Forms.Button
    Friend WithEvents LblReplyToInfo As System.Windows.Forms.Label
    Friend WithEvents RdoNoBounceHandling As System.Windows.Forms.RadioButton
    Friend WithEvents RdoNeedBounceHandling As System.Windows.Forms.RadioButton
    Friend WithEvents LblReplyTo As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtBounceSendFrom As System.Windows.Forms.TextBox
    Friend WithEvents TxtSendFromName As System.Windows.Forms.TextBox
    Friend WithEvents TxtSendFrom As System.Windows.Forms.TextBox
    Friend WithEvents LblPOP3OutgoingTitle As System.Windows.Forms.Label
    Friend WithEvents LblBounceEmailInfo As System.Windows.Forms.Label
    Friend WithEvents LblFromName As System.Windows.Forms.Label
    Friend WithEvents GbxFromEmailSetting As System.Windows.Forms.GroupBox
    Friend WithEvents GbxBounceEmailSetting As System.Windows.Forms.GroupBox
    Friend WithEvents LblNoBounceSystemDefault As System.Windows.Forms.Label
    Friend WithEvents LblBounceSystemDefault As System.Windows.Forms.Label
    Friend WithEvents XPVisualStyleProvider As Skybound.VisualStyles.VisualStyleProvider
    Friend WithEvents LblBounceEmailAddress As System.Windows.Forms.Label
    Friend WithEvents LblFromEmailAddress As System.Windows.Forms.Label
    Friend WithEvents CmdClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CampaignHeaderForm))
        Me.GrpBoxCampInfo = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GbxBounceEmailSetting = New System.Windows.Forms.GroupBox()
        Me.LblReplyTo = New System.Windows.Forms.Label()
        Me.TxtReplyTo = New System.Windows.Forms.TextBox()
        Me.LblReplyToInfo = New System.Windows.Forms.Label()
        Me.LblBounceEmailInfo = New System.Windows.Forms.Label()
        Me.TxtBounceSendFrom = New System.Windows.Forms.TextBox()
        Me.LblBounceEmailAddress = New System.Windows.Forms.Label()
        Me.GbxFromEmailSetting = New System.Windows.Forms.GroupBox()
        Me.TxtSendFrom = New System.Windows.Forms.TextBox()
        Me.LblFromEmailAddress = New System.Windows.Forms.Label()
        Me.LblPOP3OutgoingTitle = New System.Windows.Forms.Label()
        Me.LblFromName = New System.Windows.Forms.Label()
        Me.TxtSendFromName = New System.Windows.Forms.TextBox()
        Me.RdoNoBounceHandling = New System.Windows.Forms.RadioButton()
        Me.RdoNeedBounceHandling = New System.Windows.Forms.RadioButton()
        Me.LblBounceSystemDefault = New System.Windows.Forms.Label()
        Me.LblNoBounceSystemDefault = New System.Windows.Forms.Label()
        Me.TxtCampaignDesc = New System.Windows.Forms.TextBox()
        Me.LblCampaignDesc = New System.Windows.Forms.Label()
        Me.TxtCampaignName = New System.Windows.Forms.TextBox()
        Me.LblCampaignName = New System.Windows.Forms.Label()
        Me.CmdDefault = New System.Windows.Forms.Button()
        Me.ChkIgnoreOptOut = New System.Windows.Forms.CheckBox()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.GrpBoxCampInfo.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GbxBounceEmailSetting.SuspendLayout()
        Me.GbxFromEmailSetting.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrpBoxCampInfo
        '
        Me.GrpBoxCampInfo.Controls.Add(Me.GroupBox1)
        Me.GrpBoxCampInfo.Controls.Add(Me.TxtCampaignDesc)
        Me.GrpBoxCampInfo.Controls.Add(Me.LblCampaignDesc)
        Me.GrpBoxCampInfo.Controls.Add(Me.TxtCampaignName)
        Me.GrpBoxCampInfo.Controls.Add(Me.LblCampaignName)
        Me.GrpBoxCampInfo.Controls.Add(Me.CmdDefault)
        Me.GrpBoxCampInfo.Controls.Add(Me.ChkIgnoreOptOut)
        Me.GrpBoxCampInfo.Location = New System.Drawing.Point(8, 8)
        Me.GrpBoxCampInfo.Name = "GrpBoxCampInfo"
        Me.GrpBoxCampInfo.Size = New System.Drawing.Size(536, 424)
        Me.GrpBoxCampInfo.TabIndex = 20
        Me.GrpBoxCampInfo.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GbxBounceEmailSetting)
        Me.GroupBox1.Controls.Add(Me.GbxFromEmailSetting)
        Me.GroupBox1.Controls.Add(Me.LblFromName)
        Me.GroupBox1.Controls.Add(Me.TxtSendFromName)
        Me.GroupBox1.Controls.Add(Me.RdoNoBounceHandling)
        Me.GroupBox1.Controls.Add(Me.RdoNeedBounceHandling)
        Me.GroupBox1.Controls.Add(Me.LblBounceSystemDefault)
        Me.GroupBox1.Controls.Add(Me.LblNoBounceSystemDefault)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(504, 320)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'GbxBounceEmailSetting
        '
        Me.GbxBounceEmailSetting.Controls.Add(Me.LblReplyTo)
        Me.GbxBounceEmailSetting.Controls.Add(Me.TxtReplyTo)
        Me.GbxBounceEmailSetting.Controls.Add(Me.LblReplyToInfo)
        Me.GbxBounceEmailSetting.Controls.Add(Me.LblBounceEmailInfo)
        Me.GbxBounceEmailSetting.Controls.Add(Me.TxtBounceSendFrom)
        Me.GbxBounceEmailSetting.Controls.Add(Me.LblBounceEmailAddress)
        Me.GbxBounceEmailSetting.Location = New System.Drawing.Point(24, 175)
        Me.GbxBounceEmailSetting.Name = "GbxBounceEmailSetting"
        Me.GbxBounceEmailSetting.Size = New System.Drawing.Size(464, 136)
        Me.GbxBounceEmailSetting.TabIndex = 6
        Me.GbxBounceEmailSetting.TabStop = False
        '
        'LblReplyTo
        '
        Me.LblReplyTo.Location = New System.Drawing.Point(16, 80)
        Me.LblReplyTo.Name = "LblReplyTo"
        Me.LblReplyTo.Size = New System.Drawing.Size(224, 15)
        Me.LblReplyTo.TabIndex = 52
        Me.LblReplyTo.Text = "Reply-To Email Address"
        '
        'TxtReplyTo
        '
        Me.TxtReplyTo.Location = New System.Drawing.Point(248, 80)
        Me.TxtReplyTo.MaxLength = 255
        Me.TxtReplyTo.Name = "TxtReplyTo"
        Me.TxtReplyTo.Size = New System.Drawing.Size(200, 20)
        Me.TxtReplyTo.TabIndex = 8
        Me.TxtReplyTo.Text = ""
        '
        'LblReplyToInfo
        '
        Me.LblReplyToInfo.Location = New System.Drawing.Point(18, 107)
        Me.LblReplyToInfo.Name = "LblReplyToInfo"
        Me.LblReplyToInfo.Size = New System.Drawing.Size(422, 16)
        Me.LblReplyToInfo.TabIndex = 53
        Me.LblReplyToInfo.Text = "[ Your normal email address applied when recipients reply to your email ]"
        '
        'LblBounceEmailInfo
        '
        Me.LblBounceEmailInfo.Location = New System.Drawing.Point(16, 48)
        Me.LblBounceEmailInfo.Name = "LblBounceEmailInfo"
        Me.LblBounceEmailInfo.Size = New System.Drawing.Size(424, 23)
        Me.LblBounceEmailInfo.TabIndex = 10
        Me.LblBounceEmailInfo.Text = "[ A new email account is required to handle bounced email ]"
        Me.LblBounceEmailInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtBounceSendFrom
        '
        Me.TxtBounceSendFrom.Location = New System.Drawing.Point(248, 24)
        Me.TxtBounceSendFrom.MaxLength = 255
        Me.TxtBounceSendFrom.Name = "TxtBounceSendFrom"
        Me.TxtBounceSendFrom.Size = New System.Drawing.Size(200, 20)
        Me.TxtBounceSendFrom.TabIndex = 7
        Me.TxtBounceSendFrom.Text = ""
        '
        'LblBounceEmailAddress
        '
        Me.LblBounceEmailAddress.Location = New System.Drawing.Point(16, 24)
        Me.LblBounceEmailAddress.Name = "LblBounceEmailAddress"
        Me.LblBounceEmailAddress.Size = New System.Drawing.Size(224, 17)
        Me.LblBounceEmailAddress.TabIndex = 8
        Me.LblBounceEmailAddress.Text = "Email Address"
        '
        'GbxFromEmailSetting
        '
        Me.GbxFromEmailSetting.Controls.Add(Me.TxtSendFrom)
        Me.GbxFromEmailSetting.Controls.Add(Me.LblFromEmailAddress)
        Me.GbxFromEmailSetting.Controls.Add(Me.LblPOP3OutgoingTitle)
        Me.GbxFromEmailSetting.Location = New System.Drawing.Point(24, 66)
        Me.GbxFromEmailSetting.Name = "GbxFromEmailSetting"
        Me.GbxFromEmailSetting.Size = New System.Drawing.Size(456, 80)
        Me.GbxFromEmailSetting.TabIndex = 4
        Me.GbxFromEmailSetting.TabStop = False
        '
        'TxtSendFrom
        '
        Me.TxtSendFrom.Location = New System.Drawing.Point(120, 22)
        Me.TxtSendFrom.Name = "TxtSendFrom"
        Me.TxtSendFrom.Size = New System.Drawing.Size(200, 20)
        Me.TxtSendFrom.TabIndex = 4
        Me.TxtSendFrom.Text = ""
        '
        'LblFromEmailAddress
        '
        Me.LblFromEmailAddress.Location = New System.Drawing.Point(16, 22)
        Me.LblFromEmailAddress.Name = "LblFromEmailAddress"
        Me.LblFromEmailAddress.Size = New System.Drawing.Size(104, 17)
        Me.LblFromEmailAddress.TabIndex = 8
        Me.LblFromEmailAddress.Text = "Email Address"
        '
        'LblPOP3OutgoingTitle
        '
        Me.LblPOP3OutgoingTitle.Location = New System.Drawing.Point(16, 46)
        Me.LblPOP3OutgoingTitle.Name = "LblPOP3OutgoingTitle"
        Me.LblPOP3OutgoingTitle.Size = New System.Drawing.Size(416, 23)
        Me.LblPOP3OutgoingTitle.TabIndex = 10
        Me.LblPOP3OutgoingTitle.Text = "[ Appear as From Email in outgoing message, use your normal email address ]"
        Me.LblPOP3OutgoingTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblFromName
        '
        Me.LblFromName.Location = New System.Drawing.Point(16, 21)
        Me.LblFromName.Name = "LblFromName"
        Me.LblFromName.Size = New System.Drawing.Size(120, 18)
        Me.LblFromName.TabIndex = 27
        Me.LblFromName.Text = "Name"
        '
        'TxtSendFromName
        '
        Me.TxtSendFromName.Location = New System.Drawing.Point(144, 16)
        Me.TxtSendFromName.Name = "TxtSendFromName"
        Me.TxtSendFromName.Size = New System.Drawing.Size(200, 20)
        Me.TxtSendFromName.TabIndex = 2
        Me.TxtSendFromName.Text = ""
        '
        'RdoNoBounceHandling
        '
        Me.RdoNoBounceHandling.Location = New System.Drawing.Point(16, 48)
        Me.RdoNoBounceHandling.Name = "RdoNoBounceHandling"
        Me.RdoNoBounceHandling.Size = New System.Drawing.Size(360, 24)
        Me.RdoNoBounceHandling.TabIndex = 3
        Me.RdoNoBounceHandling.Text = "Current email address  ( PR-MMM will not handle the bounced email for you )"
        '
        'RdoNeedBounceHandling
        '
        Me.RdoNeedBounceHandling.Location = New System.Drawing.Point(16, 156)
        Me.RdoNeedBounceHandling.Name = "RdoNeedBounceHandling"
        Me.RdoNeedBounceHandling.Size = New System.Drawing.Size(264, 24)
        Me.RdoNeedBounceHandling.TabIndex = 5
        Me.RdoNeedBounceHandling.Text = "Bounced email handled by Pop-Right"
        '
        'LblBounceSystemDefault
        '
        Me.LblBounceSystemDefault.ForeColor = System.Drawing.Color.Blue
        Me.LblBounceSystemDefault.Location = New System.Drawing.Point(381, 161)
        Me.LblBounceSystemDefault.Name = "LblBounceSystemDefault"
        Me.LblBounceSystemDefault.TabIndex = 31
        Me.LblBounceSystemDefault.Text = "System Default"
        '
        'LblNoBounceSystemDefault
        '
        Me.LblNoBounceSystemDefault.ForeColor = System.Drawing.Color.Blue
        Me.LblNoBounceSystemDefault.Location = New System.Drawing.Point(381, 52)
        Me.LblNoBounceSystemDefault.Name = "LblNoBounceSystemDefault"
        Me.LblNoBounceSystemDefault.TabIndex = 30
        Me.LblNoBounceSystemDefault.Text = "System Default"
        '
        'TxtCampaignDesc
        '
        Me.TxtCampaignDesc.Location = New System.Drawing.Point(160, 44)
        Me.TxtCampaignDesc.MaxLength = 255
        Me.TxtCampaignDesc.Name = "TxtCampaignDesc"
        Me.TxtCampaignDesc.Size = New System.Drawing.Size(352, 20)
        Me.TxtCampaignDesc.TabIndex = 1
        Me.TxtCampaignDesc.Text = ""
        '
        'LblCampaignDesc
        '
        Me.LblCampaignDesc.Location = New System.Drawing.Point(16, 44)
        Me.LblCampaignDesc.Name = "LblCampaignDesc"
        Me.LblCampaignDesc.Size = New System.Drawing.Size(140, 16)
        Me.LblCampaignDesc.TabIndex = 15
        Me.LblCampaignDesc.Text = "Description"
        '
        'TxtCampaignName
        '
        Me.TxtCampaignName.Location = New System.Drawing.Point(160, 20)
        Me.TxtCampaignName.MaxLength = 255
        Me.TxtCampaignName.Name = "TxtCampaignName"
        Me.TxtCampaignName.Size = New System.Drawing.Size(352, 20)
        Me.TxtCampaignName.TabIndex = 0
        Me.TxtCampaignName.Text = ""
        '
        'LblCampaignName
        '
        Me.LblCampaignName.Location = New System.Drawing.Point(16, 20)
        Me.LblCampaignName.Name = "LblCampaignName"
        Me.LblCampaignName.Size = New System.Drawing.Size(148, 16)
        Me.LblCampaignName.TabIndex = 13
        Me.LblCampaignName.Text = "Name"
        '
        'CmdDefault
        '
        Me.CmdDefault.Location = New System.Drawing.Point(384, 392)
        Me.CmdDefault.Name = "CmdDefault"
        Me.CmdDefault.Size = New System.Drawing.Size(128, 24)
        Me.CmdDefault.TabIndex = 10
        Me.CmdDefault.Text = "[ Use System Default ]"
        '
        'ChkIgnoreOptOut
        '
        Me.ChkIgnoreOptOut.ForeColor = System.Drawing.Color.Red
        Me.ChkIgnoreOptOut.Location = New System.Drawing.Point(16, 392)
        Me.ChkIgnoreOptOut.Name = "ChkIgnoreOptOut"
        Me.ChkIgnoreOptOut.Size = New System.Drawing.Size(272, 21)
        Me.ChkIgnoreOptOut.TabIndex = 9
        Me.ChkIgnoreOptOut.Text = "Igonre Opt Out"
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(360, 440)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(75, 24)
        Me.CmdOK.TabIndex = 11
        Me.CmdOK.Text = "OK"
        '
        'CmdClose
        '
        Me.CmdClose.Location = New System.Drawing.Point(464, 440)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(75, 24)
        Me.CmdClose.TabIndex = 12
        Me.CmdClose.Text = "Close"
        '
        'CampaignHeaderForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(554, 479)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.GrpBoxCampInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CampaignHeaderForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CampaignHeader"
        Me.GrpBoxCampInfo.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GbxBounceEmailSetting.ResumeLayout(False)
        Me.GbxFromEmailSetting.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
