Namespace Common
Partial Class AboutForm

#Region "Windows Form Designer generated Code"

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents Lnkwww As System.Windows.Forms.LinkLabel
    Friend WithEvents LblSystemName As System.Windows.Forms.Label
    Friend WithEvents LblVersion As System.Windows.Forms.Label
    Friend WithEvents LblSN As System.Windows.Forms.Label
    Friend WithEvents LblActivationCode As System.Windows.Forms.Label
    Friend WithEvents LblCopyRight As System.Windows.Forms.Label
    Friend WithEvents TxtInfo As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AboutForm))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.CmdClose = New System.Windows.Forms.Button
        Me.Lnkwww = New System.Windows.Forms.LinkLabel
        Me.LblSystemName = New System.Windows.Forms.Label
        Me.LblVersion = New System.Windows.Forms.Label
        Me.LblSN = New System.Windows.Forms.Label
        Me.LblActivationCode = New System.Windows.Forms.Label
        Me.LblCopyRight = New System.Windows.Forms.Label
        Me.TxtInfo = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(5, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(99, 84)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'CmdClose
        '
        Me.CmdClose.Location = New System.Drawing.Point(376, 336)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(75, 24)
        Me.CmdClose.TabIndex = 4
        Me.CmdClose.Text = "LblClose"
        '
        'Lnkwww
        '
        Me.Lnkwww.Location = New System.Drawing.Point(16, 342)
        Me.Lnkwww.Name = "Lnkwww"
        Me.Lnkwww.Size = New System.Drawing.Size(280, 18)
        Me.Lnkwww.TabIndex = 11
        Me.Lnkwww.TabStop = True
        Me.Lnkwww.Text = "http://www.productsite.example"
        '
        'LblSystemName
        '
        Me.LblSystemName.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSystemName.Location = New System.Drawing.Point(104, 21)
        Me.LblSystemName.Name = "LblSystemName"
        Me.LblSystemName.Size = New System.Drawing.Size(352, 30)
        Me.LblSystemName.TabIndex = 12
        Me.LblSystemName.Text = "LblSystemName"
        '
        'LblVersion
        '
        Me.LblVersion.Location = New System.Drawing.Point(104, 61)
        Me.LblVersion.Name = "LblVersion"
        Me.LblVersion.Size = New System.Drawing.Size(352, 16)
        Me.LblVersion.TabIndex = 14
        Me.LblVersion.Text = "LblVersion"
        '
        'LblSN
        '
        Me.LblSN.Location = New System.Drawing.Point(104, 84)
        Me.LblSN.Name = "LblSN"
        Me.LblSN.Size = New System.Drawing.Size(352, 16)
        Me.LblSN.TabIndex = 15
        Me.LblSN.Text = "LblSN"
        '
        'LblActivationCode
        '
        Me.LblActivationCode.Location = New System.Drawing.Point(104, 105)
        Me.LblActivationCode.Name = "LblActivationCode"
        Me.LblActivationCode.Size = New System.Drawing.Size(352, 43)
        Me.LblActivationCode.TabIndex = 17
        Me.LblActivationCode.Text = "LblActivationCode"
        '
        'LblCopyRight
        '
        Me.LblCopyRight.Location = New System.Drawing.Point(16, 323)
        Me.LblCopyRight.Name = "LblCopyRight"
        Me.LblCopyRight.Size = New System.Drawing.Size(344, 16)
        Me.LblCopyRight.TabIndex = 18
        Me.LblCopyRight.Text = "LblCopyRight"
        '
        'TxtInfo
        '
        Me.TxtInfo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtInfo.Location = New System.Drawing.Point(104, 157)
        Me.TxtInfo.Multiline = True
        Me.TxtInfo.Name = "TxtInfo"
        Me.TxtInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtInfo.Size = New System.Drawing.Size(352, 148)
        Me.TxtInfo.TabIndex = 19
        Me.TxtInfo.Text = "TxtInfo"
        '
        'AboutForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.ClientSize = New System.Drawing.Size(466, 368)
        Me.Controls.Add(Me.TxtInfo)
        Me.Controls.Add(Me.LblCopyRight)
        Me.Controls.Add(Me.LblActivationCode)
        Me.Controls.Add(Me.LblSN)
        Me.Controls.Add(Me.LblVersion)
        Me.Controls.Add(Me.LblSystemName)
        Me.Controls.Add(Me.Lnkwww)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "AboutForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AboutForm"
        Me.ResumeLayout(False)
    End Sub

#End Region

End Class
End Namespace
