Namespace Main
Partial Class LicenseInfoForm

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

    Friend WithEvents XPVisualStyleProvider As Skybound.VisualStyles.VisualStyleProvider
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdRequest As System.Windows.Forms.Button
    Friend WithEvents CmdOK As System.Windows.Forms.Button
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents TxtActivationCode As System.Windows.Forms.TextBox
    Friend WithEvents LblActivationCode As System.Windows.Forms.Label
    Friend WithEvents TxtHardwareInfo As System.Windows.Forms.TextBox
    Friend WithEvents LblFax As System.Windows.Forms.Label
    Friend WithEvents TxtFax As System.Windows.Forms.TextBox
    Friend WithEvents TxtLiveSN As System.Windows.Forms.TextBox
    Friend WithEvents LblLiveSN As System.Windows.Forms.Label
    Friend WithEvents LblHardwareInfo As System.Windows.Forms.Label
    Friend WithEvents LblContactPhone As System.Windows.Forms.Label
    Friend WithEvents TxtContactPhone As System.Windows.Forms.TextBox
    Friend WithEvents LblContactEmail As System.Windows.Forms.Label
    Friend WithEvents TxtContactEmail As System.Windows.Forms.TextBox
    Friend WithEvents LblRegistrationName As System.Windows.Forms.Label
    Friend WithEvents TxtRegistrationName As System.Windows.Forms.TextBox
    Friend WithEvents LblDayToExpire As System.Windows.Forms.Label
    Friend WithEvents CmdOnlineValidation As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents LblVersionType As System.Windows.Forms.Label
    Friend WithEvents LblRegInfo As System.Windows.Forms.Label

    'This screen may not use in PopRight project but in MELRANIX project stage1 as "User License Information Management"
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseInfoForm))
        Me.CmdRequest = New System.Windows.Forms.Button
        Me.XPVisualStyleProvider = New Skybound.VisualStyles.VisualStyleProvider
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LblDayToExpire = New System.Windows.Forms.Label
        Me.LblVersionType = New System.Windows.Forms.Label
        Me.LblHardwareInfo = New System.Windows.Forms.Label
        Me.TxtActivationCode = New System.Windows.Forms.TextBox
        Me.LblActivationCode = New System.Windows.Forms.Label
        Me.TxtHardwareInfo = New System.Windows.Forms.TextBox
        Me.LblFax = New System.Windows.Forms.Label
        Me.TxtFax = New System.Windows.Forms.TextBox
        Me.LblContactPhone = New System.Windows.Forms.Label
        Me.TxtContactPhone = New System.Windows.Forms.TextBox
        Me.LblContactEmail = New System.Windows.Forms.Label
        Me.TxtContactEmail = New System.Windows.Forms.TextBox
        Me.LblRegistrationName = New System.Windows.Forms.Label
        Me.TxtRegistrationName = New System.Windows.Forms.TextBox
        Me.TxtLiveSN = New System.Windows.Forms.TextBox
        Me.LblLiveSN = New System.Windows.Forms.Label
        Me.LblRegInfo = New System.Windows.Forms.Label
        Me.CmdOnlineValidation = New System.Windows.Forms.Button
        Me.CmdOK = New System.Windows.Forms.Button
        Me.CmdClose = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdRequest
        '
        Me.CmdRequest.Location = New System.Drawing.Point(334, 213)
        Me.CmdRequest.Name = "CmdRequest"
        Me.CmdRequest.Size = New System.Drawing.Size(168, 24)
        Me.CmdRequest.TabIndex = 8
        Me.CmdRequest.Text = "Request Activation Code"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdRequest, True)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LblDayToExpire)
        Me.GroupBox2.Controls.Add(Me.LblVersionType)
        Me.GroupBox2.Controls.Add(Me.LblHardwareInfo)
        Me.GroupBox2.Controls.Add(Me.TxtActivationCode)
        Me.GroupBox2.Controls.Add(Me.LblActivationCode)
        Me.GroupBox2.Controls.Add(Me.TxtHardwareInfo)
        Me.GroupBox2.Controls.Add(Me.LblFax)
        Me.GroupBox2.Controls.Add(Me.TxtFax)
        Me.GroupBox2.Controls.Add(Me.LblContactPhone)
        Me.GroupBox2.Controls.Add(Me.TxtContactPhone)
        Me.GroupBox2.Controls.Add(Me.LblContactEmail)
        Me.GroupBox2.Controls.Add(Me.TxtContactEmail)
        Me.GroupBox2.Controls.Add(Me.LblRegistrationName)
        Me.GroupBox2.Controls.Add(Me.TxtRegistrationName)
        Me.GroupBox2.Controls.Add(Me.TxtLiveSN)
        Me.GroupBox2.Controls.Add(Me.LblLiveSN)
        Me.GroupBox2.Controls.Add(Me.LblRegInfo)
        Me.GroupBox2.Controls.Add(Me.CmdRequest)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(520, 336)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GroupBox2, True)
        '
        'LblDayToExpire
        '
        Me.LblDayToExpire.ForeColor = System.Drawing.Color.Red
        Me.LblDayToExpire.Location = New System.Drawing.Point(24, 304)
        Me.LblDayToExpire.Name = "LblDayToExpire"
        Me.LblDayToExpire.Size = New System.Drawing.Size(288, 22)
        Me.LblDayToExpire.TabIndex = 19
        Me.LblDayToExpire.Text = "Days to expire"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblDayToExpire, True)
        '
        'LblVersionType
        '
        Me.LblVersionType.ForeColor = System.Drawing.Color.Red
        Me.LblVersionType.Location = New System.Drawing.Point(24, 280)
        Me.LblVersionType.Name = "LblVersionType"
        Me.LblVersionType.Size = New System.Drawing.Size(288, 22)
        Me.LblVersionType.TabIndex = 32
        Me.LblVersionType.Text = "Version Type"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblVersionType, True)
        '
        'LblHardwareInfo
        '
        Me.LblHardwareInfo.Location = New System.Drawing.Point(24, 179)
        Me.LblHardwareInfo.Name = "LblHardwareInfo"
        Me.LblHardwareInfo.Size = New System.Drawing.Size(160, 22)
        Me.LblHardwareInfo.TabIndex = 31
        Me.LblHardwareInfo.Text = "Hardware Information"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblHardwareInfo, True)
        '
        'TxtActivationCode
        '
        Me.TxtActivationCode.Location = New System.Drawing.Point(200, 248)
        Me.TxtActivationCode.MaxLength = 255
        Me.TxtActivationCode.Name = "TxtActivationCode"
        Me.TxtActivationCode.Size = New System.Drawing.Size(304, 20)
        Me.TxtActivationCode.TabIndex = 9
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtActivationCode, True)
        '
        'LblActivationCode
        '
        Me.LblActivationCode.Location = New System.Drawing.Point(24, 248)
        Me.LblActivationCode.Name = "LblActivationCode"
        Me.LblActivationCode.Size = New System.Drawing.Size(160, 22)
        Me.LblActivationCode.TabIndex = 29
        Me.LblActivationCode.Text = "Activation Code"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblActivationCode, True)
        '
        'TxtHardwareInfo
        '
        Me.TxtHardwareInfo.Enabled = False
        Me.TxtHardwareInfo.Location = New System.Drawing.Point(200, 181)
        Me.TxtHardwareInfo.MaxLength = 255
        Me.TxtHardwareInfo.Name = "TxtHardwareInfo"
        Me.TxtHardwareInfo.ReadOnly = True
        Me.TxtHardwareInfo.Size = New System.Drawing.Size(304, 20)
        Me.TxtHardwareInfo.TabIndex = 7
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtHardwareInfo, True)
        '
        'LblFax
        '
        Me.LblFax.Location = New System.Drawing.Point(24, 157)
        Me.LblFax.Name = "LblFax"
        Me.LblFax.Size = New System.Drawing.Size(160, 22)
        Me.LblFax.TabIndex = 27
        Me.LblFax.Text = "Fax Number"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblFax, True)
        '
        'TxtFax
        '
        Me.TxtFax.Location = New System.Drawing.Point(200, 155)
        Me.TxtFax.MaxLength = 255
        Me.TxtFax.Name = "TxtFax"
        Me.TxtFax.Size = New System.Drawing.Size(304, 20)
        Me.TxtFax.TabIndex = 6
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtFax, True)
        '
        'LblContactPhone
        '
        Me.LblContactPhone.Location = New System.Drawing.Point(24, 133)
        Me.LblContactPhone.Name = "LblContactPhone"
        Me.LblContactPhone.Size = New System.Drawing.Size(160, 22)
        Me.LblContactPhone.TabIndex = 25
        Me.LblContactPhone.Text = "Contact Phone Number"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblContactPhone, True)
        '
        'TxtContactPhone
        '
        Me.TxtContactPhone.Location = New System.Drawing.Point(200, 131)
        Me.TxtContactPhone.MaxLength = 255
        Me.TxtContactPhone.Name = "TxtContactPhone"
        Me.TxtContactPhone.Size = New System.Drawing.Size(304, 20)
        Me.TxtContactPhone.TabIndex = 5
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtContactPhone, True)
        '
        'LblContactEmail
        '
        Me.LblContactEmail.Location = New System.Drawing.Point(24, 109)
        Me.LblContactEmail.Name = "LblContactEmail"
        Me.LblContactEmail.Size = New System.Drawing.Size(160, 22)
        Me.LblContactEmail.TabIndex = 23
        Me.LblContactEmail.Text = "Contact Email address"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblContactEmail, True)
        '
        'TxtContactEmail
        '
        Me.TxtContactEmail.Location = New System.Drawing.Point(200, 107)
        Me.TxtContactEmail.MaxLength = 255
        Me.TxtContactEmail.Name = "TxtContactEmail"
        Me.TxtContactEmail.Size = New System.Drawing.Size(304, 20)
        Me.TxtContactEmail.TabIndex = 4
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtContactEmail, True)
        '
        'LblRegistrationName
        '
        Me.LblRegistrationName.Location = New System.Drawing.Point(24, 83)
        Me.LblRegistrationName.Name = "LblRegistrationName"
        Me.LblRegistrationName.Size = New System.Drawing.Size(176, 22)
        Me.LblRegistrationName.TabIndex = 21
        Me.LblRegistrationName.Text = "Company Name/Individual Name"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblRegistrationName, True)
        '
        'TxtRegistrationName
        '
        Me.TxtRegistrationName.Location = New System.Drawing.Point(200, 83)
        Me.TxtRegistrationName.MaxLength = 255
        Me.TxtRegistrationName.Name = "TxtRegistrationName"
        Me.TxtRegistrationName.Size = New System.Drawing.Size(304, 20)
        Me.TxtRegistrationName.TabIndex = 3
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtRegistrationName, True)
        '
        'TxtLiveSN
        '
        Me.TxtLiveSN.Location = New System.Drawing.Point(200, 59)
        Me.TxtLiveSN.MaxLength = 255
        Me.TxtLiveSN.Name = "TxtLiveSN"
        Me.TxtLiveSN.Size = New System.Drawing.Size(304, 20)
        Me.TxtLiveSN.TabIndex = 2
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtLiveSN, True)
        '
        'LblLiveSN
        '
        Me.LblLiveSN.Location = New System.Drawing.Point(25, 56)
        Me.LblLiveSN.Name = "LblLiveSN"
        Me.LblLiveSN.Size = New System.Drawing.Size(104, 22)
        Me.LblLiveSN.TabIndex = 17
        Me.LblLiveSN.Text = "Serial Number"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblLiveSN, True)
        '
        'LblRegInfo
        '
        Me.LblRegInfo.ForeColor = System.Drawing.Color.Red
        Me.LblRegInfo.Location = New System.Drawing.Point(24, 24)
        Me.LblRegInfo.Name = "LblRegInfo"
        Me.LblRegInfo.Size = New System.Drawing.Size(368, 24)
        Me.LblRegInfo.TabIndex = 16
        Me.LblRegInfo.Text = "Registration Information"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblRegInfo, True)
        '
        'CmdOnlineValidation
        '
        Me.CmdOnlineValidation.Location = New System.Drawing.Point(8, 352)
        Me.CmdOnlineValidation.Name = "CmdOnlineValidation"
        Me.CmdOnlineValidation.Size = New System.Drawing.Size(194, 24)
        Me.CmdOnlineValidation.TabIndex = 10
        Me.CmdOnlineValidation.Text = "Subscription Online Validation"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdOnlineValidation, True)
        '
        'CmdOK
        '
        Me.CmdOK.Location = New System.Drawing.Point(360, 352)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.Size = New System.Drawing.Size(80, 24)
        Me.CmdOK.TabIndex = 11
        Me.CmdOK.Text = "OK"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdOK, True)
        '
        'CmdClose
        '
        Me.CmdClose.Location = New System.Drawing.Point(448, 352)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(80, 24)
        Me.CmdClose.TabIndex = 12
        Me.CmdClose.Text = "Close"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdClose, True)
        '
        'LicenseInfoForm
        '
        Me.ClientSize = New System.Drawing.Size(538, 384)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.CmdOnlineValidation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "LicenseInfoForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License Information Management"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
