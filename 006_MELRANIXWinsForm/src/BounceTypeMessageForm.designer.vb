<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class BounceTypeMessageForm
	Inherits MELRANIX.WinsForm.Base.BaseForm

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

	Friend WithEvents CmdClose As System.Windows.Forms.Button
	Friend WithEvents dgBounceType As Dalsadex.WinForms.NDataGrid
	Friend WithEvents XPVisualStyleProvider As Skybound.VisualStyles.VisualStyleProvider
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.dgBounceType = New Dalsadex.WinForms.NDataGrid
        Me.CmdClose = New System.Windows.Forms.Button
        Me.XPVisualStyleProvider = New Skybound.VisualStyles.VisualStyleProvider
        CType(Me.dgBounceType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgBounceType
        '
        Me.dgBounceType.AlternatingBackColor = System.Drawing.Color.GhostWhite
        Me.dgBounceType.BackColor = System.Drawing.Color.GhostWhite
        Me.dgBounceType.BackgroundColor = System.Drawing.Color.Lavender
        Me.dgBounceType.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgBounceType.CaptionBackColor = System.Drawing.Color.RoyalBlue
        Me.dgBounceType.CaptionForeColor = System.Drawing.Color.White
        Me.dgBounceType.CaptionVisible = False
        Me.dgBounceType.DataMember = ""
        Me.dgBounceType.FlatMode = True
        Me.dgBounceType.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.dgBounceType.ForeColor = System.Drawing.Color.MidnightBlue
        Me.dgBounceType.GridLineColor = System.Drawing.Color.RoyalBlue
        Me.dgBounceType.HeaderBackColor = System.Drawing.Color.MidnightBlue
        Me.dgBounceType.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.dgBounceType.HeaderForeColor = System.Drawing.Color.Lavender
        Me.dgBounceType.LinkColor = System.Drawing.Color.Teal
        Me.dgBounceType.Location = New System.Drawing.Point(8, 7)
        Me.dgBounceType.Name = "dgBounceType"
        Me.dgBounceType.ParentRowsBackColor = System.Drawing.Color.Lavender
        Me.dgBounceType.ParentRowsForeColor = System.Drawing.Color.MidnightBlue
        Me.dgBounceType.ReadOnly = True
        Me.dgBounceType.SelectionBackColor = System.Drawing.Color.Teal
        Me.dgBounceType.SelectionForeColor = System.Drawing.Color.PaleGreen
        Me.dgBounceType.Size = New System.Drawing.Size(296, 257)
        Me.dgBounceType.TabIndex = 1
        '
        'CmdClose
        '
        Me.CmdClose.Location = New System.Drawing.Point(232, 272)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(75, 22)
        Me.CmdClose.TabIndex = 2
        Me.CmdClose.Text = "Close"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdClose, True)
        '
        'BounceTypeMessageForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(314, 303)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.dgBounceType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BounceTypeMessageForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "BounceTypeMessageForm"
        CType(Me.dgBounceType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
