Namespace Main
Partial Class BackupRestoreForm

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

    Friend WithEvents LblShowCreatedTime As System.Windows.Forms.Label
    Friend WithEvents CmdBackup As System.Windows.Forms.Button
    Friend WithEvents CmdRestore As System.Windows.Forms.Button
    Friend WithEvents LblLastCreateDateTime As System.Windows.Forms.Label
    Friend WithEvents LblBackUpFileName As System.Windows.Forms.Label
    Friend WithEvents XPVisualStyleProvider As Skybound.VisualStyles.VisualStyleProvider
    Friend WithEvents LblShowBackupName As System.Windows.Forms.Label
    Friend WithEvents CmdCompact As System.Windows.Forms.Button
    Friend WithEvents LblDBSize As System.Windows.Forms.Label
    Friend WithEvents LblShowDBSize As System.Windows.Forms.Label
    Friend WithEvents CmdClose As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BackupRestoreForm))
        Me.CmdBackup = New System.Windows.Forms.Button
        Me.CmdRestore = New System.Windows.Forms.Button
        Me.LblLastCreateDateTime = New System.Windows.Forms.Label
        Me.LblBackUpFileName = New System.Windows.Forms.Label
        Me.LblShowCreatedTime = New System.Windows.Forms.Label
        Me.LblShowBackupName = New System.Windows.Forms.Label
        Me.XPVisualStyleProvider = New Skybound.VisualStyles.VisualStyleProvider
        Me.CmdCompact = New System.Windows.Forms.Button
        Me.LblDBSize = New System.Windows.Forms.Label
        Me.LblShowDBSize = New System.Windows.Forms.Label
        Me.CmdClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CmdBackup
        '
        Me.CmdBackup.Location = New System.Drawing.Point(104, 96)
        Me.CmdBackup.Name = "CmdBackup"
        Me.CmdBackup.Size = New System.Drawing.Size(75, 24)
        Me.CmdBackup.TabIndex = 1
        Me.CmdBackup.Text = "Backup"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdBackup, True)
        '
        'CmdRestore
        '
        Me.CmdRestore.Location = New System.Drawing.Point(192, 96)
        Me.CmdRestore.Name = "CmdRestore"
        Me.CmdRestore.Size = New System.Drawing.Size(75, 24)
        Me.CmdRestore.TabIndex = 2
        Me.CmdRestore.Text = "Restore"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdRestore, True)
        '
        'LblLastCreateDateTime
        '
        Me.LblLastCreateDateTime.Location = New System.Drawing.Point(16, 14)
        Me.LblLastCreateDateTime.Name = "LblLastCreateDateTime"
        Me.LblLastCreateDateTime.Size = New System.Drawing.Size(208, 20)
        Me.LblLastCreateDateTime.TabIndex = 2
        Me.LblLastCreateDateTime.Text = "Last created time"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblLastCreateDateTime, True)
        '
        'LblBackUpFileName
        '
        Me.LblBackUpFileName.Location = New System.Drawing.Point(16, 40)
        Me.LblBackUpFileName.Name = "LblBackUpFileName"
        Me.LblBackUpFileName.Size = New System.Drawing.Size(208, 20)
        Me.LblBackUpFileName.TabIndex = 3
        Me.LblBackUpFileName.Text = "Back up file name"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblBackUpFileName, True)
        '
        'LblShowCreatedTime
        '
        Me.LblShowCreatedTime.Location = New System.Drawing.Point(252, 16)
        Me.LblShowCreatedTime.Name = "LblShowCreatedTime"
        Me.LblShowCreatedTime.Size = New System.Drawing.Size(136, 21)
        Me.LblShowCreatedTime.TabIndex = 4
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblShowCreatedTime, True)
        '
        'LblShowBackupName
        '
        Me.LblShowBackupName.Location = New System.Drawing.Point(252, 40)
        Me.LblShowBackupName.Name = "LblShowBackupName"
        Me.LblShowBackupName.Size = New System.Drawing.Size(136, 21)
        Me.LblShowBackupName.TabIndex = 5
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblShowBackupName, True)
        '
        'CmdCompact
        '
        Me.CmdCompact.Location = New System.Drawing.Point(16, 96)
        Me.CmdCompact.Name = "CmdCompact"
        Me.CmdCompact.Size = New System.Drawing.Size(75, 24)
        Me.CmdCompact.TabIndex = 0
        Me.CmdCompact.Text = "Compact"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdCompact, True)
        '
        'LblDBSize
        '
        Me.LblDBSize.Location = New System.Drawing.Point(16, 68)
        Me.LblDBSize.Name = "LblDBSize"
        Me.LblDBSize.Size = New System.Drawing.Size(208, 20)
        Me.LblDBSize.TabIndex = 7
        Me.LblDBSize.Text = "PR-MMM DB Size"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblDBSize, True)
        '
        'LblShowDBSize
        '
        Me.LblShowDBSize.Location = New System.Drawing.Point(252, 68)
        Me.LblShowDBSize.Name = "LblShowDBSize"
        Me.LblShowDBSize.Size = New System.Drawing.Size(136, 20)
        Me.LblShowDBSize.TabIndex = 8
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblShowDBSize, True)
        '
        'CmdClose
        '
        Me.CmdClose.Location = New System.Drawing.Point(318, 96)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(75, 24)
        Me.CmdClose.TabIndex = 9
        Me.CmdClose.Text = "Close"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdClose, True)
        '
        'BackupRestoreForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(402, 131)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.LblShowDBSize)
        Me.Controls.Add(Me.LblDBSize)
        Me.Controls.Add(Me.CmdCompact)
        Me.Controls.Add(Me.LblShowBackupName)
        Me.Controls.Add(Me.LblShowCreatedTime)
        Me.Controls.Add(Me.LblBackUpFileName)
        Me.Controls.Add(Me.LblLastCreateDateTime)
        Me.Controls.Add(Me.CmdRestore)
        Me.Controls.Add(Me.CmdBackup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "BackupRestoreForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Backup And Restore"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
