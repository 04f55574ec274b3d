Namespace Main
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpenHtmlForm
    Inherits MELRANIX.WinsForm.Base.BaseForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents HtmlEditorControl As Microsoft.ConsultingServices.HtmlEditor.HtmlEditorControl
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
    Friend WithEvents LblCharSet As System.Windows.Forms.Label
    Friend WithEvents LblPreview As System.Windows.Forms.Label
    Friend WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents CbxCharSet As System.Windows.Forms.ComboBox
    Friend WithEvents XPVisualStyleProvider As Skybound.VisualStyles.VisualStyleProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.HtmlEditorControl = New Microsoft.ConsultingServices.HtmlEditor.HtmlEditorControl
        Me.CbxCharSet = New System.Windows.Forms.ComboBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.CmdOk = New System.Windows.Forms.Button
        Me.LblCharSet = New System.Windows.Forms.Label
        Me.LblPreview = New System.Windows.Forms.Label
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.XPVisualStyleProvider = New Skybound.VisualStyles.VisualStyleProvider
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.SuspendLayout()
        '
        'HtmlEditorControl
        '
        Me.HtmlEditorControl.InnerText = Nothing
        Me.HtmlEditorControl.Location = New System.Drawing.Point(16, 46)
        Me.HtmlEditorControl.Name = "HtmlEditorControl"
        Me.HtmlEditorControl.NavigateAction = CType(0, Microsoft.ConsultingServices.HtmlEditor.NavigateActionOption)
        Me.HtmlEditorControl.ReadOnly = True
        Me.HtmlEditorControl.ScrollBars = CType(2, Microsoft.ConsultingServices.HtmlEditor.DisplayScrollBarOption)
        Me.HtmlEditorControl.Size = New System.Drawing.Size(528, 268)
        Me.HtmlEditorControl.TabIndex = 4
        Me.HtmlEditorControl.ToolbarDock = System.Windows.Forms.DockStyle.None
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.HtmlEditorControl, True)
        '
        'CbxCharSet
        '
        Me.CbxCharSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxCharSet.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CbxCharSet.Items.AddRange(New Object() {"Default", "ASCII", "BIG5", "GB2312", "Unicode", "UTF-7", "UTF-8"})
        Me.CbxCharSet.Location = New System.Drawing.Point(344, 9)
        Me.CbxCharSet.Name = "CbxCharSet"
        Me.CbxCharSet.Size = New System.Drawing.Size(200, 23)
        Me.CbxCharSet.TabIndex = 1
        '
        'CmdOk
        '
        Me.CmdOk.Location = New System.Drawing.Point(384, 323)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.Size = New System.Drawing.Size(72, 24)
        Me.CmdOk.TabIndex = 2
        Me.CmdOk.Text = "OK"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdOk, True)
        '
        'LblCharSet
        '
        Me.LblCharSet.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCharSet.Location = New System.Drawing.Point(248, 15)
        Me.LblCharSet.Name = "LblCharSet"
        Me.LblCharSet.Size = New System.Drawing.Size(88, 19)
        Me.LblCharSet.TabIndex = 11
        Me.LblCharSet.Text = "Character Set:"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblCharSet, True)
        '
        'LblPreview
        '
        Me.LblPreview.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPreview.Location = New System.Drawing.Point(16, 13)
        Me.LblPreview.Name = "LblPreview"
        Me.LblPreview.Size = New System.Drawing.Size(128, 19)
        Me.LblPreview.TabIndex = 12
        Me.LblPreview.Text = "Preview"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblPreview, True)
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(472, 323)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.CmdCancel.TabIndex = 3
        Me.CmdCancel.Text = "Cancel"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdCancel, True)
        '
        'OpenHtmlForm
        '
        Me.ClientSize = New System.Drawing.Size(560, 358)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.LblPreview)
        Me.Controls.Add(Me.LblCharSet)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.CbxCharSet)
        Me.Controls.Add(Me.HtmlEditorControl)
        Me.Font = New System.Drawing.Font("新細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OpenHtmlForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "OpenHtmlForm"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
