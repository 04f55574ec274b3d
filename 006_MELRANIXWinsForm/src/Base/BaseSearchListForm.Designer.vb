Namespace Base
    Partial Public Class BaseSearchListForm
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

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Friend WithEvents CmdClose As System.Windows.Forms.Button
        Friend WithEvents CmdSearch As System.Windows.Forms.Button
        Friend WithEvents PanSearchResultGrid As System.Windows.Forms.Panel
        Friend WithEvents PanCmdClose As System.Windows.Forms.Panel
        Friend WithEvents PanCmdSearch As System.Windows.Forms.Panel
        Public WithEvents DgSearchResult As System.Windows.Forms.DataGrid

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.PanSearchResultGrid = New System.Windows.Forms.Panel
            Me.DgSearchResult = New System.Windows.Forms.DataGrid
            Me.PanCmdClose = New System.Windows.Forms.Panel
            Me.CmdClose = New System.Windows.Forms.Button
            Me.PanCmdSearch = New System.Windows.Forms.Panel
            Me.CmdSearch = New System.Windows.Forms.Button
            Me.PanSearchResultGrid.SuspendLayout()
            CType(Me.DgSearchResult, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.PanCmdClose.SuspendLayout()
            Me.PanCmdSearch.SuspendLayout()
            Me.SuspendLayout()
            '
            'PanSearchResultGrid
            '
            Me.PanSearchResultGrid.Controls.AddRange(New System.Windows.Forms.Control() {Me.DgSearchResult, Me.PanCmdClose})
            Me.PanSearchResultGrid.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.PanSearchResultGrid.DockPadding.Top = 5
            Me.PanSearchResultGrid.Location = New System.Drawing.Point(5, 86)
            Me.PanSearchResultGrid.Name = "PanSearchResultGrid"
            Me.PanSearchResultGrid.Size = New System.Drawing.Size(430, 234)
            Me.PanSearchResultGrid.TabIndex = 3
            '
            'DgSearchResult
            '
            Me.DgSearchResult.AlternatingBackColor = System.Drawing.Color.GhostWhite
            Me.DgSearchResult.BackColor = System.Drawing.Color.GhostWhite
            Me.DgSearchResult.BackgroundColor = System.Drawing.Color.Lavender
            Me.DgSearchResult.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.DgSearchResult.CaptionBackColor = System.Drawing.Color.RoyalBlue
            Me.DgSearchResult.CaptionForeColor = System.Drawing.Color.White
            Me.DgSearchResult.CaptionText = "LblSearchResult"
            Me.DgSearchResult.DataMember = ""
            Me.DgSearchResult.Dock = System.Windows.Forms.DockStyle.Fill
            Me.DgSearchResult.FlatMode = True
            Me.DgSearchResult.Font = New System.Drawing.Font("Tahoma", 8.0!)
            Me.DgSearchResult.ForeColor = System.Drawing.Color.MidnightBlue
            Me.DgSearchResult.GridLineColor = System.Drawing.Color.RoyalBlue
            Me.DgSearchResult.HeaderBackColor = System.Drawing.Color.MidnightBlue
            Me.DgSearchResult.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
            Me.DgSearchResult.HeaderForeColor = System.Drawing.Color.Lavender
            Me.DgSearchResult.LinkColor = System.Drawing.Color.Teal
            Me.DgSearchResult.Location = New System.Drawing.Point(0, 5)
            Me.DgSearchResult.Name = "DgSearchResult"
            Me.DgSearchResult.ParentRowsBackColor = System.Drawing.Color.Lavender
            Me.DgSearchResult.ParentRowsForeColor = System.Drawing.Color.MidnightBlue
            Me.DgSearchResult.ReadOnly = True
            Me.DgSearchResult.SelectionBackColor = System.Drawing.Color.Teal
            Me.DgSearchResult.SelectionForeColor = System.Drawing.Color.PaleGreen
            Me.DgSearchResult.Size = New System.Drawing.Size(430, 195)
            Me.DgSearchResult.TabIndex = 4
            '
            'PanCmdClose
            '
            Me.PanCmdClose.Controls.AddRange(New System.Windows.Forms.Control() {Me.CmdClose})
            Me.PanCmdClose.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.PanCmdClose.DockPadding.All = 5
            Me.PanCmdClose.Location = New System.Drawing.Point(0, 200)
            Me.PanCmdClose.Name = "PanCmdClose"
            Me.PanCmdClose.Size = New System.Drawing.Size(430, 34)
            Me.PanCmdClose.TabIndex = 5
            '
            'CmdClose
            '
            Me.CmdClose.Dock = System.Windows.Forms.DockStyle.Right
            Me.CmdClose.Location = New System.Drawing.Point(343, 5)
            Me.CmdClose.Name = "CmdClose"
            Me.CmdClose.Size = New System.Drawing.Size(82, 24)
            Me.CmdClose.TabIndex = 6
            Me.CmdClose.Text = "LblClose"
            '
            'PanCmdSearch
            '
            Me.PanCmdSearch.Controls.AddRange(New System.Windows.Forms.Control() {Me.CmdSearch})
            Me.PanCmdSearch.Dock = System.Windows.Forms.DockStyle.Right
            Me.PanCmdSearch.DockPadding.Left = 7
            Me.PanCmdSearch.DockPadding.Right = 7
            Me.PanCmdSearch.DockPadding.Top = 5
            Me.PanCmdSearch.Location = New System.Drawing.Point(339, 5)
            Me.PanCmdSearch.Name = "PanCmdSearch"
            Me.PanCmdSearch.Size = New System.Drawing.Size(96, 81)
            Me.PanCmdSearch.TabIndex = 1
            '
            'CmdSearch
            '
            Me.CmdSearch.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.CmdSearch.Location = New System.Drawing.Point(7, 57)
            Me.CmdSearch.Name = "CmdSearch"
            Me.CmdSearch.Size = New System.Drawing.Size(82, 24)
            Me.CmdSearch.TabIndex = 2
            Me.CmdSearch.Text = "LblSearch"
            '
            'BaseSearchListForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(440, 325)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanCmdSearch, Me.PanSearchResultGrid})
            Me.DockPadding.All = 5
            Me.Name = "BaseSearchListForm"
            Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "BaseSearchListForm"
            Me.TopMost = True
            Me.PanSearchResultGrid.ResumeLayout(False)
            CType(Me.DgSearchResult, System.ComponentModel.ISupportInitialize).EndInit()
            Me.PanCmdClose.ResumeLayout(False)
            Me.PanCmdSearch.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
