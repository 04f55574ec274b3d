Namespace Main
Partial Class BounceListUpdateForm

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents LblSelect As System.Windows.Forms.Label
    Friend WithEvents CbxAction As System.Windows.Forms.ComboBox
    Friend WithEvents dgBounceList As Dalsadex.WinForms.NDataGrid
    Friend WithEvents LblAction As System.Windows.Forms.Label
    Friend WithEvents XPVisualStyleProvider As Skybound.VisualStyles.VisualStyleProvider
    Friend WithEvents CmdConfirm As System.Windows.Forms.Button
    Friend WithEvents LblRemark As System.Windows.Forms.Label
    Friend WithEvents LblMarkDeadCheckedMsg As System.Windows.Forms.Label
    Friend WithEvents LblMarkDeadUnCheckedMsg As System.Windows.Forms.Label
    Friend WithEvents CbxSelect As System.Windows.Forms.ComboBox
    Friend WithEvents NDataGridTableStyle1 As Dalsadex.WinForms.NDataGridTableStyle
    Friend WithEvents CmdSave As System.Windows.Forms.Button
    Friend WithEvents dgUndetermine As Dalsadex.WinForms.NDataGrid
    Friend WithEvents CmdDelete As System.Windows.Forms.Button
    Friend WithEvents GrpBounceList As System.Windows.Forms.GroupBox
    Friend WithEvents GrpUndetermineBounceList As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BounceListUpdateForm))
        Me.dgBounceList = New Dalsadex.WinForms.NDataGrid
        Me.NDataGridTableStyle1 = New Dalsadex.WinForms.NDataGridTableStyle
        Me.dgUndetermine = New Dalsadex.WinForms.NDataGrid
        Me.CmdClose = New System.Windows.Forms.Button
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.LblSelect = New System.Windows.Forms.Label
        Me.CbxAction = New System.Windows.Forms.ComboBox
        Me.LblAction = New System.Windows.Forms.Label
        Me.XPVisualStyleProvider = New Skybound.VisualStyles.VisualStyleProvider
        Me.CmdConfirm = New System.Windows.Forms.Button
        Me.LblRemark = New System.Windows.Forms.Label
        Me.LblMarkDeadCheckedMsg = New System.Windows.Forms.Label
        Me.LblMarkDeadUnCheckedMsg = New System.Windows.Forms.Label
        Me.GrpBounceList = New System.Windows.Forms.GroupBox
        Me.CbxSelect = New System.Windows.Forms.ComboBox
        Me.GrpUndetermineBounceList = New System.Windows.Forms.GroupBox
        Me.CmdDelete = New System.Windows.Forms.Button
        Me.CmdSave = New System.Windows.Forms.Button
        CType(Me.dgBounceList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgUndetermine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpBounceList.SuspendLayout()
        Me.GrpUndetermineBounceList.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgBounceList
        '
        Me.dgBounceList.AlternatingBackColor = System.Drawing.Color.GhostWhite
        Me.dgBounceList.BackColor = System.Drawing.Color.GhostWhite
        Me.dgBounceList.BackgroundColor = System.Drawing.Color.Lavender
        Me.dgBounceList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgBounceList.CaptionBackColor = System.Drawing.Color.RoyalBlue
        Me.dgBounceList.CaptionForeColor = System.Drawing.Color.White
        Me.dgBounceList.CaptionVisible = False
        Me.dgBounceList.DataMember = ""
        Me.dgBounceList.FlatMode = True
        Me.dgBounceList.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.dgBounceList.ForeColor = System.Drawing.Color.MidnightBlue
        Me.dgBounceList.GridLineColor = System.Drawing.Color.RoyalBlue
        Me.dgBounceList.HeaderBackColor = System.Drawing.Color.MidnightBlue
        Me.dgBounceList.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.dgBounceList.HeaderForeColor = System.Drawing.Color.Lavender
        Me.dgBounceList.LinkColor = System.Drawing.Color.Teal
        Me.dgBounceList.Location = New System.Drawing.Point(16, 52)
        Me.dgBounceList.Name = "dgBounceList"
        Me.dgBounceList.ParentRowsBackColor = System.Drawing.Color.Lavender
        Me.dgBounceList.ParentRowsForeColor = System.Drawing.Color.MidnightBlue
        Me.dgBounceList.SelectionBackColor = System.Drawing.Color.Teal
        Me.dgBounceList.SelectionForeColor = System.Drawing.Color.PaleGreen
        Me.dgBounceList.Size = New System.Drawing.Size(776, 270)
        Me.dgBounceList.TabIndex = 5
        Me.dgBounceList.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {New Dalsadex.WinForms.NDataGridTableStyle})
        '
        'NDataGridTableStyle1
        '
        Me.NDataGridTableStyle1.DataGrid = CType(Me.dgUndetermine, System.Windows.Forms.DataGrid)
        Me.NDataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.NDataGridTableStyle1.MappingName = ""
        '
        'dgUndetermine
        '
        Me.dgUndetermine.AlternatingBackColor = System.Drawing.Color.GhostWhite
        Me.dgUndetermine.BackColor = System.Drawing.Color.GhostWhite
        Me.dgUndetermine.BackgroundColor = System.Drawing.Color.Lavender
        Me.dgUndetermine.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgUndetermine.CaptionBackColor = System.Drawing.Color.RoyalBlue
        Me.dgUndetermine.CaptionForeColor = System.Drawing.Color.White
        Me.dgUndetermine.CaptionVisible = False
        Me.dgUndetermine.DataMember = ""
        Me.dgUndetermine.FlatMode = True
        Me.dgUndetermine.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.dgUndetermine.ForeColor = System.Drawing.Color.MidnightBlue
        Me.dgUndetermine.GridLineColor = System.Drawing.Color.RoyalBlue
        Me.dgUndetermine.HeaderBackColor = System.Drawing.Color.MidnightBlue
        Me.dgUndetermine.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.dgUndetermine.HeaderForeColor = System.Drawing.Color.Lavender
        Me.dgUndetermine.LinkColor = System.Drawing.Color.Teal
        Me.dgUndetermine.Location = New System.Drawing.Point(16, 22)
        Me.dgUndetermine.Name = "dgUndetermine"
        Me.dgUndetermine.ParentRowsBackColor = System.Drawing.Color.Lavender
        Me.dgUndetermine.ParentRowsForeColor = System.Drawing.Color.MidnightBlue
        Me.dgUndetermine.SelectionBackColor = System.Drawing.Color.Teal
        Me.dgUndetermine.SelectionForeColor = System.Drawing.Color.PaleGreen
        Me.dgUndetermine.Size = New System.Drawing.Size(776, 231)
        Me.dgUndetermine.TabIndex = 6
        Me.dgUndetermine.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.NDataGridTableStyle1})
        '
        'CmdClose
        '
        Me.CmdClose.Location = New System.Drawing.Point(728, 668)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.TabIndex = 4
        Me.CmdClose.Text = "Close"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdClose, True)
        '
        'LblSelect
        '
        Me.LblSelect.Location = New System.Drawing.Point(16, 27)
        Me.LblSelect.Name = "LblSelect"
        Me.LblSelect.Size = New System.Drawing.Size(36, 21)
        Me.LblSelect.TabIndex = 11
        Me.LblSelect.Text = "Select"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblSelect, True)
        '
        'CbxAction
        '
        Me.CbxAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxAction.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CbxAction.Items.AddRange(New Object() {"Default", "ASCII", "BIG5", "Unicode", "UTF-7", "UTF-8", "GB2312"})
        Me.CbxAction.Location = New System.Drawing.Point(472, 19)
        Me.CbxAction.Name = "CbxAction"
        Me.CbxAction.Size = New System.Drawing.Size(256, 23)
        Me.CbxAction.TabIndex = 1
        '
        'LblAction
        '
        Me.LblAction.Location = New System.Drawing.Point(425, 27)
        Me.LblAction.Name = "LblAction"
        Me.LblAction.Size = New System.Drawing.Size(36, 22)
        Me.LblAction.TabIndex = 18
        Me.LblAction.Text = "Action"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblAction, True)
        '
        'CmdConfirm
        '
        Me.CmdConfirm.Location = New System.Drawing.Point(752, 19)
        Me.CmdConfirm.Name = "CmdConfirm"
        Me.CmdConfirm.Size = New System.Drawing.Size(40, 23)
        Me.CmdConfirm.TabIndex = 2
        Me.CmdConfirm.Text = "Go"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdConfirm, True)
        '
        'LblRemark
        '
        Me.LblRemark.ForeColor = System.Drawing.Color.Red
        Me.LblRemark.Location = New System.Drawing.Point(80, 632)
        Me.LblRemark.Name = "LblRemark"
        Me.LblRemark.Size = New System.Drawing.Size(80, 16)
        Me.LblRemark.TabIndex = 20
        Me.LblRemark.Text = "LblRemark"
        Me.LblRemark.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblRemark, True)
        '
        'LblMarkDeadCheckedMsg
        '
        Me.LblMarkDeadCheckedMsg.ForeColor = System.Drawing.Color.Red
        Me.LblMarkDeadCheckedMsg.Location = New System.Drawing.Point(168, 632)
        Me.LblMarkDeadCheckedMsg.Name = "LblMarkDeadCheckedMsg"
        Me.LblMarkDeadCheckedMsg.Size = New System.Drawing.Size(584, 16)
        Me.LblMarkDeadCheckedMsg.TabIndex = 21
        Me.LblMarkDeadCheckedMsg.Text = "LblMarkDeadCheckedMsg"
        Me.LblMarkDeadCheckedMsg.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblMarkDeadCheckedMsg, True)
        '
        'LblMarkDeadUnCheckedMsg
        '
        Me.LblMarkDeadUnCheckedMsg.ForeColor = System.Drawing.Color.Red
        Me.LblMarkDeadUnCheckedMsg.Location = New System.Drawing.Point(152, 672)
        Me.LblMarkDeadUnCheckedMsg.Name = "LblMarkDeadUnCheckedMsg"
        Me.LblMarkDeadUnCheckedMsg.Size = New System.Drawing.Size(424, 16)
        Me.LblMarkDeadUnCheckedMsg.TabIndex = 22
        Me.LblMarkDeadUnCheckedMsg.Text = "LblMarkDeadUnCheckedMsg"
        Me.LblMarkDeadUnCheckedMsg.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblMarkDeadUnCheckedMsg, True)
        '
        'GrpBounceList
        '
        Me.GrpBounceList.Controls.Add(Me.CbxAction)
        Me.GrpBounceList.Controls.Add(Me.LblAction)
        Me.GrpBounceList.Controls.Add(Me.dgBounceList)
        Me.GrpBounceList.Controls.Add(Me.CmdConfirm)
        Me.GrpBounceList.Controls.Add(Me.CbxSelect)
        Me.GrpBounceList.Controls.Add(Me.LblSelect)
        Me.GrpBounceList.Location = New System.Drawing.Point(8, 10)
        Me.GrpBounceList.Name = "GrpBounceList"
        Me.GrpBounceList.Size = New System.Drawing.Size(808, 336)
        Me.GrpBounceList.TabIndex = 23
        Me.GrpBounceList.TabStop = False
        Me.GrpBounceList.Text = "Bounce List"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GrpBounceList, True)
        '
        'CbxSelect
        '
        Me.CbxSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxSelect.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CbxSelect.Items.AddRange(New Object() {"Default", "ASCII", "BIG5", "Unicode", "UTF-7", "UTF-8", "GB2312"})
        Me.CbxSelect.Location = New System.Drawing.Point(72, 19)
        Me.CbxSelect.Name = "CbxSelect"
        Me.CbxSelect.Size = New System.Drawing.Size(176, 23)
        Me.CbxSelect.TabIndex = 0
        '
        'GrpUndetermineBounceList
        '
        Me.GrpUndetermineBounceList.Controls.Add(Me.CmdDelete)
        Me.GrpUndetermineBounceList.Controls.Add(Me.dgUndetermine)
        Me.GrpUndetermineBounceList.Controls.Add(Me.CmdSave)
        Me.GrpUndetermineBounceList.Location = New System.Drawing.Point(8, 356)
        Me.GrpUndetermineBounceList.Name = "GrpUndetermineBounceList"
        Me.GrpUndetermineBounceList.Size = New System.Drawing.Size(808, 300)
        Me.GrpUndetermineBounceList.TabIndex = 24
        Me.GrpUndetermineBounceList.TabStop = False
        Me.GrpUndetermineBounceList.Text = "Undetermine Bounce Email"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GrpUndetermineBounceList, True)
        '
        'CmdDelete
        '
        Me.CmdDelete.Location = New System.Drawing.Point(717, 264)
        Me.CmdDelete.Name = "CmdDelete"
        Me.CmdDelete.TabIndex = 7
        Me.CmdDelete.Text = "Delete"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdDelete, True)
        '
        'CmdSave
        '
        Me.CmdSave.Location = New System.Drawing.Point(632, 264)
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.TabIndex = 25
        Me.CmdSave.Text = "Save"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdSave, True)
        '
        'BounceListUpdateForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(826, 703)
        Me.Controls.Add(Me.GrpUndetermineBounceList)
        Me.Controls.Add(Me.GrpBounceList)
        Me.Controls.Add(Me.LblMarkDeadUnCheckedMsg)
        Me.Controls.Add(Me.LblMarkDeadCheckedMsg)
        Me.Controls.Add(Me.LblRemark)
        Me.Controls.Add(Me.CmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BounceListUpdateForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bounced Email Management"
        CType(Me.dgBounceList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgUndetermine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpBounceList.ResumeLayout(False)
        Me.GrpUndetermineBounceList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
