Namespace Common

	Partial Class ProgressWindow

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If Not (components Is Nothing) Then
					components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub

		Friend WithEvents PbrProgress As System.Windows.Forms.ProgressBar
		Friend WithEvents LblProgress As System.Windows.Forms.Label
		Friend WithEvents LblSuccessFail As System.Windows.Forms.Label
        Friend WithEvents CmdOK As System.Windows.Forms.Button
        Friend WithEvents CmdStop As System.Windows.Forms.Button
        Friend WithEvents CmdResume As System.Windows.Forms.Button
        Friend WithEvents CmdParse As System.Windows.Forms.Button
        Friend WithEvents CmdHide As System.Windows.Forms.Button
        Friend WithEvents ToolTip As System.Windows.Forms.ToolTip

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer. 
        'Do not modify it using the code editor.
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Me.components = New System.ComponentModel.Container
			Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ProgressWindow))
			Me.PbrProgress = New System.Windows.Forms.ProgressBar
			Me.LblProgress = New System.Windows.Forms.Label
			Me.CmdOK = New System.Windows.Forms.Button
			Me.LblSuccessFail = New System.Windows.Forms.Label
            Me.CmdStop = New System.Windows.Forms.Button
            Me.CmdParse = New System.Windows.Forms.Button
            Me.CmdResume = New System.Windows.Forms.Button
            Me.CmdHide = New System.Windows.Forms.Button
			Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
			Me.SuspendLayout()
			'
			'PbrProgress
			'
			Me.PbrProgress.Location = New System.Drawing.Point(16, 24)
			Me.PbrProgress.Name = "PbrProgress"
			Me.PbrProgress.Size = New System.Drawing.Size(560, 23)
			Me.PbrProgress.TabIndex = 0
			'
			'LblProgress
			'
			Me.LblProgress.Location = New System.Drawing.Point(16, 8)
			Me.LblProgress.Name = "LblProgress"
			Me.LblProgress.Size = New System.Drawing.Size(384, 16)
			Me.LblProgress.TabIndex = 1
			Me.LblProgress.Text = "LblProgress"
			'
			'CmdOK
			'
            Me.CmdOK.Image = CType(resources.GetObject("CmdOK.Image"), System.Drawing.Image)
            Me.CmdOK.Location = New System.Drawing.Point(504, 88)
			Me.CmdOK.Name = "CmdOK"
			Me.CmdOK.Size = New System.Drawing.Size(75, 64)
			Me.CmdOK.TabIndex = 2
			'
			'LblSuccessFail
			'
			Me.LblSuccessFail.Location = New System.Drawing.Point(16, 63)
			Me.LblSuccessFail.Name = "LblSuccessFail"
			Me.LblSuccessFail.Size = New System.Drawing.Size(560, 17)
			Me.LblSuccessFail.TabIndex = 3
			Me.LblSuccessFail.Text = "LblSuccessFail"
			'
            'cmdStop
			'
            Me.CmdStop.Image = CType(resources.GetObject("CmdStop.Image"), System.Drawing.Image)
            Me.CmdStop.Location = New System.Drawing.Point(504, 88)
            Me.CmdStop.Name = "CmdStop"
            Me.CmdStop.Size = New System.Drawing.Size(75, 64)
            Me.CmdStop.TabIndex = 4
            '
            'cmdParse
            '
            Me.CmdParse.Image = CType(resources.GetObject("CmdParse.Image"), System.Drawing.Image)
            Me.CmdParse.Location = New System.Drawing.Point(424, 88)
            Me.CmdParse.Name = "CmdParse"
            Me.CmdParse.Size = New System.Drawing.Size(75, 64)
            Me.CmdParse.TabIndex = 5
            '
            'cmdResume
            '
            Me.CmdResume.Image = CType(resources.GetObject("CmdResume.Image"), System.Drawing.Image)
            Me.CmdResume.Location = New System.Drawing.Point(424, 88)
            Me.CmdResume.Name = "CmdResume"
            Me.CmdResume.Size = New System.Drawing.Size(75, 64)
            Me.CmdResume.TabIndex = 6
            '
            'CmdHide
            '
            Me.CmdHide.Image = CType(resources.GetObject("CmdHide.Image"), System.Drawing.Image)
            Me.CmdHide.Location = New System.Drawing.Point(344, 88)
            Me.CmdHide.Name = "CmdHide"
            Me.CmdHide.Size = New System.Drawing.Size(75, 64)
            Me.CmdHide.TabIndex = 3
            '
			'ProgressWindow
			'
			Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
			Me.ClientSize = New System.Drawing.Size(586, 160)
            Me.Controls.Add(Me.CmdHide)
			Me.Controls.Add(Me.LblSuccessFail)
			Me.Controls.Add(Me.LblProgress)
			Me.Controls.Add(Me.PbrProgress)
            Me.Controls.Add(Me.CmdStop)
            Me.Controls.Add(Me.CmdOK)
            Me.Controls.Add(Me.CmdParse)
            Me.Controls.Add(Me.CmdResume)
			Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
			Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
			Me.MaximizeBox = False
			Me.Name = "ProgressWindow"
			Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
			Me.Text = "ProgressWin"
			Me.ResumeLayout(False)
		End Sub

	End Class

End Namespace
