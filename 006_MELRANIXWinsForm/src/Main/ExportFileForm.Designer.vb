Namespace Main

Partial Class ExportFileForm

#Region " Windows Form Designer generated code "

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

    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TxtFilePath As System.Windows.Forms.TextBox
    Friend WithEvents CmdOpen As System.Windows.Forms.Button
    Friend WithEvents CmdExportFileExit As System.Windows.Forms.Button
    Friend WithEvents CmdExportFileOK As System.Windows.Forms.Button
    Friend WithEvents LblPath As System.Windows.Forms.Label
    Friend WithEvents LblFileFormat As System.Windows.Forms.Label
    Friend WithEvents RadCSV As System.Windows.Forms.RadioButton
    Friend WithEvents RadTAB As System.Windows.Forms.RadioButton
    Friend WithEvents TxtDelimiter As System.Windows.Forms.TextBox
    Friend WithEvents RadDelim As System.Windows.Forms.RadioButton
    Friend WithEvents RadExcel As System.Windows.Forms.RadioButton
    Friend WithEvents XPVisualStyleProvider As Skybound.VisualStyles.VisualStyleProvider
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ExportFileForm))
        Me.RadCSV = New System.Windows.Forms.RadioButton
        Me.RadTAB = New System.Windows.Forms.RadioButton
        Me.LblFileFormat = New System.Windows.Forms.Label
        Me.LblPath = New System.Windows.Forms.Label
        Me.TxtFilePath = New System.Windows.Forms.TextBox
        Me.CmdOpen = New System.Windows.Forms.Button
        Me.CmdExportFileOK = New System.Windows.Forms.Button
        Me.CmdExportFileExit = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.TxtDelimiter = New System.Windows.Forms.TextBox
        Me.RadDelim = New System.Windows.Forms.RadioButton
        Me.RadExcel = New System.Windows.Forms.RadioButton
        Me.XPVisualStyleProvider = New Skybound.VisualStyles.VisualStyleProvider
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadCSV
        '
        Me.RadCSV.Location = New System.Drawing.Point(24, 111)
        Me.RadCSV.Name = "RadCSV"
        Me.RadCSV.Size = New System.Drawing.Size(104, 18)
        Me.RadCSV.TabIndex = 3
        Me.RadCSV.Text = "CSV"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadCSV, True)
        '
        'RadTAB
        '
        Me.RadTAB.Location = New System.Drawing.Point(24, 138)
        Me.RadTAB.Name = "RadTAB"
        Me.RadTAB.Size = New System.Drawing.Size(104, 25)
        Me.RadTAB.TabIndex = 4
        Me.RadTAB.Text = "Tab Seperate"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadTAB, True)
        '
        'LblFileFormat
        '
        Me.LblFileFormat.Font = New System.Drawing.Font("PMingLiU", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFileFormat.Location = New System.Drawing.Point(24, 29)
        Me.LblFileFormat.Name = "LblFileFormat"
        Me.LblFileFormat.Size = New System.Drawing.Size(168, 23)
        Me.LblFileFormat.TabIndex = 1
        Me.LblFileFormat.Text = "File Format:"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblFileFormat, True)
        '
        'LblPath
        '
        Me.LblPath.Location = New System.Drawing.Point(223, 180)
        Me.LblPath.Name = "LblPath"
        Me.LblPath.Size = New System.Drawing.Size(66, 17)
        Me.LblPath.TabIndex = 3
        Me.LblPath.Text = "Path:"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblPath, True)
        '
        'TxtFilePath
        '
        Me.TxtFilePath.Location = New System.Drawing.Point(296, 175)
        Me.TxtFilePath.Name = "TxtFilePath"
        Me.TxtFilePath.Size = New System.Drawing.Size(328, 22)
        Me.TxtFilePath.TabIndex = 7
        Me.TxtFilePath.Text = ""
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtFilePath, True)
        '
        'CmdOpen
        '
        Me.CmdOpen.Location = New System.Drawing.Point(632, 175)
        Me.CmdOpen.Name = "CmdOpen"
        Me.CmdOpen.Size = New System.Drawing.Size(30, 23)
        Me.CmdOpen.TabIndex = 8
        Me.CmdOpen.Text = "..."
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdOpen, True)
        '
        'CmdExportFileOK
        '
        Me.CmdExportFileOK.Location = New System.Drawing.Point(480, 222)
        Me.CmdExportFileOK.Name = "CmdExportFileOK"
        Me.CmdExportFileOK.Size = New System.Drawing.Size(96, 27)
        Me.CmdExportFileOK.TabIndex = 9
        Me.CmdExportFileOK.Text = "Export"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdExportFileOK, True)
        '
        'CmdExportFileExit
        '
        Me.CmdExportFileExit.Location = New System.Drawing.Point(592, 222)
        Me.CmdExportFileExit.Name = "CmdExportFileExit"
        Me.CmdExportFileExit.Size = New System.Drawing.Size(75, 27)
        Me.CmdExportFileExit.TabIndex = 10
        Me.CmdExportFileExit.Text = "Exit"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdExportFileExit, True)
        '
        'TxtDelimiter
        '
        Me.TxtDelimiter.Enabled = False
        Me.TxtDelimiter.Location = New System.Drawing.Point(128, 175)
        Me.TxtDelimiter.MaxLength = 1
        Me.TxtDelimiter.Name = "TxtDelimiter"
        Me.TxtDelimiter.Size = New System.Drawing.Size(16, 22)
        Me.TxtDelimiter.TabIndex = 6
        Me.TxtDelimiter.Text = ""
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtDelimiter, True)
        '
        'RadDelim
        '
        Me.RadDelim.Location = New System.Drawing.Point(24, 175)
        Me.RadDelim.Name = "RadDelim"
        Me.RadDelim.Size = New System.Drawing.Size(104, 23)
        Me.RadDelim.TabIndex = 5
        Me.RadDelim.Text = "Delimiter"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadDelim, True)
        '
        'RadExcel
        '
        Me.RadExcel.Checked = True
        Me.RadExcel.Location = New System.Drawing.Point(24, 75)
        Me.RadExcel.Name = "RadExcel"
        Me.RadExcel.TabIndex = 2
        Me.RadExcel.TabStop = True
        Me.RadExcel.Text = "Excel"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadExcel, True)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CmdOpen)
        Me.GroupBox1.Controls.Add(Me.RadTAB)
        Me.GroupBox1.Controls.Add(Me.CmdExportFileOK)
        Me.GroupBox1.Controls.Add(Me.CmdExportFileExit)
        Me.GroupBox1.Controls.Add(Me.RadCSV)
        Me.GroupBox1.Controls.Add(Me.TxtDelimiter)
        Me.GroupBox1.Controls.Add(Me.LblFileFormat)
        Me.GroupBox1.Controls.Add(Me.RadDelim)
        Me.GroupBox1.Controls.Add(Me.RadExcel)
        Me.GroupBox1.Controls.Add(Me.LblPath)
        Me.GroupBox1.Controls.Add(Me.TxtFilePath)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(680, 277)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GroupBox1, True)
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.CheckPathExists = False
        Me.SaveFileDialog1.OverwritePrompt = False
        '
        'ExportFileForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.ClientSize = New System.Drawing.Size(710, 292)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("PMingLiU", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExportFileForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export File"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
