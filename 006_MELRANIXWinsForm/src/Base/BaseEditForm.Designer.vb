Namespace Base

    Partial Class BaseEditForm

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BaseEditForm))
            Me.StbStatus = New System.Windows.Forms.StatusBar
            Me.PanFuncMode = New System.Windows.Forms.StatusBarPanel
            Me.ProgramMenu = New System.Windows.Forms.MainMenu
            Me.MnuFunc = New System.Windows.Forms.MenuItem
            Me.MnuAdd = New System.Windows.Forms.MenuItem
            Me.MnuEdit = New System.Windows.Forms.MenuItem
            Me.MnuDelete = New System.Windows.Forms.MenuItem
            Me.MnuSave = New System.Windows.Forms.MenuItem
            Me.MnuCancel = New System.Windows.Forms.MenuItem
            Me.MenuItem1 = New System.Windows.Forms.MenuItem()
            Me.MnuPrint = New System.Windows.Forms.MenuItem
            Me.MnuReturn = New System.Windows.Forms.MenuItem
            Me.MnuFuncDivider = New System.Windows.Forms.MenuItem
            Me.MnuQuit = New System.Windows.Forms.MenuItem
            Me.FuncToolBar = New System.Windows.Forms.ToolBar
            Me.CmdAdd = New System.Windows.Forms.ToolBarButton
            Me.CmdEdit = New System.Windows.Forms.ToolBarButton
            Me.CmdDelete = New System.Windows.Forms.ToolBarButton
            Me.CmdSave = New System.Windows.Forms.ToolBarButton
            Me.CmdCancel = New System.Windows.Forms.ToolBarButton
            Me.CmdPreview = New System.Windows.Forms.ToolBarButton()
            Me.CmdPrint = New System.Windows.Forms.ToolBarButton
            Me.CmdReturn = New System.Windows.Forms.ToolBarButton
            Me.CmdQuit = New System.Windows.Forms.ToolBarButton
            Me.ImgToolbar = New System.Windows.Forms.ImageList(Me.components)
            Me.LblFuncPath = New System.Windows.Forms.Label
            Me.MainMenu1 = New System.Windows.Forms.MainMenu
            Me.PanTitle = New System.Windows.Forms.Panel
            CType(Me.PanFuncMode, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.PanTitle.SuspendLayout()
            Me.SuspendLayout()
            '
            'StbStatus
            '
            Me.StbStatus.Location = New System.Drawing.Point(0, 248)
            Me.StbStatus.Name = "StbStatus"
            Me.StbStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.PanFuncMode})
            Me.StbStatus.ShowPanels = True
            Me.StbStatus.Size = New System.Drawing.Size(292, 25)
            Me.StbStatus.TabIndex = 18
            Me.StbStatus.Text = "StbStatus"
            '
            'PanFuncMode
            '
            Me.PanFuncMode.Text = "PanFuncMode"
            Me.PanFuncMode.Width = 1600
            '
            'ProgramMenu
            '
            Me.ProgramMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuFunc})
            '
            'MnuFunc
            '
            Me.MnuFunc.Index = 0
            Me.MnuFunc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuAdd, Me.MnuEdit, Me.MnuDelete, Me.MnuSave, Me.MnuCancel, Me.MenuItem1, Me.MnuPrint, Me.MnuReturn, Me.MnuFuncDivider, Me.MnuQuit})
            Me.MnuFunc.Text = "LblFunc"
            '
            'MnuAdd
            '
            Me.MnuAdd.Index = 0
            Me.MnuAdd.Text = "LblAddNew"
            '
            'MnuEdit
            '
            Me.MnuEdit.Index = 1
            Me.MnuEdit.Text = "LblEdit"
            '
            'MnuDelete
            '
            Me.MnuDelete.Index = 2
            Me.MnuDelete.Text = "LblDelete"
            '
            'MnuSave
            '
            Me.MnuSave.Index = 3
            Me.MnuSave.Text = "LblSave"
            '
            'MnuCancel
            '
            Me.MnuCancel.Index = 4
            Me.MnuCancel.Text = "LblCancel"
            '
            'MenuItem1
            '
            Me.MenuItem1.Index = 5
            Me.MenuItem1.Text = "LblPreview"
            '
            'MnuPrint
            '
            Me.MnuPrint.Index = 6
            Me.MnuPrint.Text = "LblPrint"
            '
            'MnuReturn
            '
            Me.MnuReturn.Index = 7
            Me.MnuReturn.Text = "LblReturn"
            '
            'MnuFuncDivider
            '
            Me.MnuFuncDivider.Index = 8
            Me.MnuFuncDivider.Text = "-"
            '
            'MnuQuit
            '
            Me.MnuQuit.Index = 9
            Me.MnuQuit.Text = "LblQuit"
            '
            'FuncToolBar
            '
            Me.FuncToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
            Me.FuncToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.CmdAdd, Me.CmdEdit, Me.CmdDelete, Me.CmdSave, Me.CmdCancel, Me.CmdPreview, Me.CmdPrint, Me.CmdReturn, Me.CmdQuit})
            Me.FuncToolBar.ButtonSize = New System.Drawing.Size(16, 16)
            Me.FuncToolBar.DropDownArrows = True
            Me.FuncToolBar.ImageList = Me.ImgToolbar
            Me.FuncToolBar.Location = New System.Drawing.Point(0, 0)
            Me.FuncToolBar.Name = "FuncToolBar"
            Me.FuncToolBar.ShowToolTips = True
            Me.FuncToolBar.Size = New System.Drawing.Size(292, 28)
            Me.FuncToolBar.TabIndex = 19
            '
            'CmdAdd
            '
            Me.CmdAdd.ImageIndex = 0
            Me.CmdAdd.ToolTipText = "LblAdd"
            '
            'CmdEdit
            '
            Me.CmdEdit.ImageIndex = 1
            Me.CmdEdit.ToolTipText = "LblEdit"
            '
            'CmdDelete
            '
            Me.CmdDelete.ImageIndex = 2
            Me.CmdDelete.ToolTipText = "LblDelete"
            '
            'CmdSave
            '
            Me.CmdSave.ImageIndex = 3
            Me.CmdSave.ToolTipText = "LblSave"
            '
            'CmdCancel
            '
            Me.CmdCancel.ImageIndex = 4
            Me.CmdCancel.ToolTipText = "LblCancel"
            '
            'CmdPreview
            '
            Me.CmdPreview.ImageIndex = 5
            Me.CmdPreview.ToolTipText = "LblPreview"
            '
            'CmdPrint
            '
            Me.CmdPrint.ImageIndex = 6
            Me.CmdPrint.ToolTipText = "LblPrint"
            Me.CmdPrint.Visible = False
            '
            'CmdReturn
            '
            Me.CmdReturn.ImageIndex = 7
            Me.CmdReturn.ToolTipText = "LblReturn"
            '
            'CmdQuit
            '
            Me.CmdQuit.ImageIndex = 8
            Me.CmdQuit.ToolTipText = "LblQuit"
            '
            'ImgToolbar
            '
            Me.ImgToolbar.ImageSize = New System.Drawing.Size(16, 16)
            Me.ImgToolbar.ImageStream = CType(resources.GetObject("ImgToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImgToolbar.TransparentColor = System.Drawing.Color.Transparent
            '
            'LblFuncPath
            '
            Me.LblFuncPath.BackColor = System.Drawing.Color.Transparent
            Me.LblFuncPath.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.LblFuncPath.ForeColor = System.Drawing.Color.Blue
            Me.LblFuncPath.Location = New System.Drawing.Point(8, 8)
            Me.LblFuncPath.Name = "LblFuncPath"
            Me.LblFuncPath.Size = New System.Drawing.Size(768, 28)
            Me.LblFuncPath.TabIndex = 20
            Me.LblFuncPath.Text = "LblFuncPath"
            '
            'PanTitle
            '
            Me.PanTitle.Controls.Add(Me.LblFuncPath)
            Me.PanTitle.Dock = System.Windows.Forms.DockStyle.Top
            Me.PanTitle.Location = New System.Drawing.Point(0, 28)
            Me.PanTitle.Name = "PanTitle"
            Me.PanTitle.Size = New System.Drawing.Size(292, 36)
            Me.PanTitle.TabIndex = 21
            '
            'BaseEditForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
            Me.ClientSize = New System.Drawing.Size(292, 273)
            Me.Controls.Add(Me.PanTitle)
            Me.Controls.Add(Me.StbStatus)
            Me.Controls.Add(Me.FuncToolBar)
            Me.Menu = Me.ProgramMenu
            Me.Name = "BaseEditForm"
            Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "BaseEditForm"
            CType(Me.PanFuncMode, System.ComponentModel.ISupportInitialize).EndInit()
            Me.PanTitle.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents ProgramMenu As System.Windows.Forms.MainMenu
        Friend WithEvents LblFuncPath As System.Windows.Forms.Label
        Friend WithEvents PanFuncMode As System.Windows.Forms.StatusBarPanel
        Friend WithEvents CmdAdd As System.Windows.Forms.ToolBarButton
        Friend WithEvents CmdEdit As System.Windows.Forms.ToolBarButton
        Friend WithEvents CmdSave As System.Windows.Forms.ToolBarButton
        Friend WithEvents CmdQuit As System.Windows.Forms.ToolBarButton
        Friend WithEvents CmdCancel As System.Windows.Forms.ToolBarButton
        Friend WithEvents MnuEdit As System.Windows.Forms.MenuItem
        Friend WithEvents MnuDelete As System.Windows.Forms.MenuItem
        Friend WithEvents MnuSave As System.Windows.Forms.MenuItem
        Friend WithEvents MnuCancel As System.Windows.Forms.MenuItem
        Friend WithEvents MnuPrint As System.Windows.Forms.MenuItem
        Friend WithEvents MnuQuit As System.Windows.Forms.MenuItem
        Friend WithEvents FuncToolBar As System.Windows.Forms.ToolBar
        Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
        Friend WithEvents StbStatus As System.Windows.Forms.StatusBar
        Friend WithEvents CmdDelete As System.Windows.Forms.ToolBarButton
        Friend WithEvents CmdReturn As System.Windows.Forms.ToolBarButton
        Friend WithEvents CmdPrint As System.Windows.Forms.ToolBarButton
        Friend WithEvents MnuAdd As System.Windows.Forms.MenuItem
        Friend WithEvents MnuFunc As System.Windows.Forms.MenuItem
        Friend WithEvents MnuFuncDivider As System.Windows.Forms.MenuItem
        Friend WithEvents MnuReturn As System.Windows.Forms.MenuItem
        Friend WithEvents ImgToolbar As System.Windows.Forms.ImageList
        Friend WithEvents PanTitle As System.Windows.Forms.Panel
        Friend WithEvents CmdPreview As System.Windows.Forms.ToolBarButton
        Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem

    End Class
End Namespace
