Imports Infrastructure.Application

Namespace Main
Partial Public Class MainForm
    Inherits MELRANIX.WinsForm.Base.BaseForm
    Implements MELRANIX.WinsForm.Common.ISearchListParent
    Implements ICallableApplication
#Region "Windows Form Designer generated code "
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
    Friend WithEvents GrpBoxMailRecList As System.Windows.Forms.GroupBox
    Friend WithEvents CmdDeleteRow As System.Windows.Forms.Button
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DataGridTextBoxColumn1 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn2 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn3 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn4 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents CmdSendTest As System.Windows.Forms.Button
    Friend WithEvents LblSubject As System.Windows.Forms.Label
    Friend WithEvents CmdLoadHTML As System.Windows.Forms.Button
    Friend WithEvents MenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuNewCampaign As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLoadCampaign As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSaveCampaign As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuImport As System.Windows.Forms.MenuItem
    Friend WithEvents MenuImportMail As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuImportOptOut As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSend As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLang As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLangEN As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLangCHT As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents CmdNewCampaign As System.Windows.Forms.ToolBarButton
    Friend WithEvents CmdSaveCampaign As System.Windows.Forms.ToolBarButton
    Friend WithEvents CmdSep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents CmdSep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents CmdSend As System.Windows.Forms.ToolBarButton
    Friend WithEvents CmdImportMailList As System.Windows.Forms.ToolBarButton
    Friend WithEvents CmdExportMailList As System.Windows.Forms.ToolBarButton
    Friend WithEvents CmdExportMailListTemplate As System.Windows.Forms.ToolBarButton
    Friend WithEvents DataTable1 As System.Data.DataTable
    Friend WithEvents DataColumn1 As System.Data.DataColumn
    Friend WithEvents DataColumn2 As System.Data.DataColumn
    Friend WithEvents DataColumn3 As System.Data.DataColumn
    Friend WithEvents DataColumn4 As System.Data.DataColumn
    Friend WithEvents DataTable2 As System.Data.DataTable
    Friend WithEvents DataColumn5 As System.Data.DataColumn
    Friend WithEvents DataColumn6 As System.Data.DataColumn
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Dim AppReader As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader()
        Me.GroupMain = New System.Windows.Forms.GroupBox
        Me.GrpBoxMailRecList = New System.Windows.Forms.GroupBox
        Me.LblTotRecipient = New System.Windows.Forms.Label
        Me.LblTotalRecipientMsg = New System.Windows.Forms.Label
        Me.CmdDeleteRow = New System.Windows.Forms.Button
        Me.dgEmail = New Dalsadex.WinForms.NDataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.DataGridTextBoxColumn1 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DataGridTextBoxColumn2 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DataGridTextBoxColumn3 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DataGridTextBoxColumn4 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.LblTotalSubscribed = New System.Windows.Forms.Label
        Me.LblTotalSubscribedMsg = New System.Windows.Forms.Label
        Me.LblTotalHardBounce = New System.Windows.Forms.Label
        Me.LblTotalHardBounceMsg = New System.Windows.Forms.Label
        Me.GrpEmail = New System.Windows.Forms.GroupBox
        Me.HtmlEditorControl = New Microsoft.ConsultingServices.HtmlEditor.HtmlEditorControl
        Me.LblInsertMailMerge = New System.Windows.Forms.Label
        Me.ChkEnableMailMerge = New System.Windows.Forms.CheckBox
        Me.CmdSendTest = New System.Windows.Forms.Button
        Me.TxtSubject = New System.Windows.Forms.TextBox
        Me.LblSubject = New System.Windows.Forms.Label
        Me.CmdLoadHTML = New System.Windows.Forms.Button
        Me.RadPlain = New System.Windows.Forms.RadioButton
        Me.RadHTML = New System.Windows.Forms.RadioButton
        Me.CmdOpen = New System.Windows.Forms.Button
        Me.LVAttachment = New System.Windows.Forms.ListView
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadIgnore = New System.Windows.Forms.RadioButton
        Me.RadDontSend = New System.Windows.Forms.RadioButton
        Me.LblAttachment = New System.Windows.Forms.Label
        Me.MailMergeContextMenu = New System.Windows.Forms.ContextMenu
        Me.TbrImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuFile = New System.Windows.Forms.MenuItem
        Me.MenuNewCampaign = New System.Windows.Forms.MenuItem
        Me.MenuLoadCampaign = New System.Windows.Forms.MenuItem
        Me.MenuSaveCampaign = New System.Windows.Forms.MenuItem
        Me.MenuSaveAs = New System.Windows.Forms.MenuItem
        Me.MenuRemoveCampaign = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuExit = New System.Windows.Forms.MenuItem
        Me.MenuImport = New System.Windows.Forms.MenuItem
        Me.MenuImportMail = New System.Windows.Forms.MenuItem
        Me.MenuExportMail = New System.Windows.Forms.MenuItem
        Me.MenuExportMailTemp = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuImportOptOut = New System.Windows.Forms.MenuItem
        Me.MenuExportOptOut = New System.Windows.Forms.MenuItem
        Me.MenuExportOptOutTemp = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuRename = New System.Windows.Forms.MenuItem
        Me.MenuCampaign = New System.Windows.Forms.MenuItem
        Me.MenuProperty = New System.Windows.Forms.MenuItem
        Me.MenuSubjectMailMerge = New System.Windows.Forms.MenuItem
        Me.MenuContentMailMerge = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuSend = New System.Windows.Forms.MenuItem
        Me.MenuResetAllToNotSent = New System.Windows.Forms.MenuItem
        Me.MenuResetSentToNotSent = New System.Windows.Forms.MenuItem
        Me.MenuResetErrorToNotSent = New System.Windows.Forms.MenuItem
        Me.MenuResetIgnoreToNotSent = New System.Windows.Forms.MenuItem
        Me.MenuConfiguration = New System.Windows.Forms.MenuItem
        Me.MenuSMTPConfigure = New System.Windows.Forms.MenuItem
        Me.MenuPOP3Management = New System.Windows.Forms.MenuItem
        Me.MenuOptOutSetting = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuBounceManagement = New System.Windows.Forms.MenuItem
        Me.MenuOptOutManagement = New System.Windows.Forms.MenuItem
        Me.MenuLang = New System.Windows.Forms.MenuItem
        Me.MenuLangEN = New System.Windows.Forms.MenuItem
        Me.MenuLangCHT = New System.Windows.Forms.MenuItem
        Me.MenuLangCHS = New System.Windows.Forms.MenuItem
        Me.MenuHelp = New System.Windows.Forms.MenuItem
        Me.MenuLicenseInfo = New System.Windows.Forms.MenuItem
        Me.MenuAbout = New System.Windows.Forms.MenuItem
        Me.MenuHelpPage = New System.Windows.Forms.MenuItem
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.CmdNewCampaign = New System.Windows.Forms.ToolBarButton
        Me.CmdOpenCampaign = New System.Windows.Forms.ToolBarButton
        Me.CmdSaveCampaign = New System.Windows.Forms.ToolBarButton
        Me.CmdSep1 = New System.Windows.Forms.ToolBarButton
        Me.CmdSep2 = New System.Windows.Forms.ToolBarButton
        Me.CmdSend = New System.Windows.Forms.ToolBarButton
        Me.CmdSynMailListSubscriptionStatus = New System.Windows.Forms.ToolBarButton
        Me.CmdSep3 = New System.Windows.Forms.ToolBarButton
        Me.CmdSep4 = New System.Windows.Forms.ToolBarButton
        Me.CmdImportMailList = New System.Windows.Forms.ToolBarButton
        Me.CmdExportMailList = New System.Windows.Forms.ToolBarButton
        Me.CmdExportMailListTemplate = New System.Windows.Forms.ToolBarButton
        Me.CmdRename = New System.Windows.Forms.ToolBarButton
        Me.CmdSep5 = New System.Windows.Forms.ToolBarButton
        Me.CmdSep6 = New System.Windows.Forms.ToolBarButton
        Me.CmdConfiguration = New System.Windows.Forms.ToolBarButton
        Me.CmdBounceManagement = New System.Windows.Forms.ToolBarButton
        Me.CmdOptOutEmailList = New System.Windows.Forms.ToolBarButton
        Me.CmdSep7 = New System.Windows.Forms.ToolBarButton
        Me.CmdSep8 = New System.Windows.Forms.ToolBarButton
        Me.CmdResize = New System.Windows.Forms.ToolBarButton
        Me.DataTable1 = New System.Data.DataTable
        Me.DataColumn1 = New System.Data.DataColumn
        Me.DataColumn2 = New System.Data.DataColumn
        Me.DataColumn3 = New System.Data.DataColumn
        Me.DataColumn4 = New System.Data.DataColumn
        Me.DataTable2 = New System.Data.DataTable
        Me.DataColumn5 = New System.Data.DataColumn
        Me.DataColumn6 = New System.Data.DataColumn
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TxtCampaignID = New System.Windows.Forms.TextBox
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusMainForm = New System.Windows.Forms.StatusBar
        Me.StatusPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.StatusPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.XPVisualStyleProvider = New Skybound.VisualStyles.VisualStyleProvider
        Me.MenuExtender = New Global.MenuExtender.MenuExtender(Me.components)
        Me.MenuImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.MenuTrayShow = New System.Windows.Forms.MenuItem
        Me.MenuTrayNew = New System.Windows.Forms.MenuItem
        Me.MenuTrayLoadCampaign = New System.Windows.Forms.MenuItem
        Me.MenuTrayMailConfig = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuTrayExit = New System.Windows.Forms.MenuItem
        Me.ntfSystemInfo = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TrayContextMenu = New System.Windows.Forms.ContextMenu
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.PopConnectionTimer = New System.Windows.Forms.Timer(Me.components)
        Me.GroupMain.SuspendLayout()
        Me.GrpBoxMailRecList.SuspendLayout()
        CType(Me.dgEmail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpEmail.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataTable2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupMain
        '
        Me.GroupMain.Controls.Add(Me.GrpBoxMailRecList)
        Me.GroupMain.Controls.Add(Me.GrpEmail)
        Me.GroupMain.Location = New System.Drawing.Point(8, 56)
        Me.GroupMain.Name = "GroupMain"
        Me.GroupMain.Size = New System.Drawing.Size(1008, 616)
        Me.GroupMain.TabIndex = 0
        Me.GroupMain.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GroupMain, True)
        '
        'GrpBoxMailRecList
        '
        Me.GrpBoxMailRecList.Controls.Add(Me.LblTotRecipient)
        Me.GrpBoxMailRecList.Controls.Add(Me.LblTotalRecipientMsg)
        Me.GrpBoxMailRecList.Controls.Add(Me.CmdDeleteRow)
        Me.GrpBoxMailRecList.Controls.Add(Me.dgEmail)
        Me.GrpBoxMailRecList.Controls.Add(Me.LblTotalSubscribed)
        Me.GrpBoxMailRecList.Controls.Add(Me.LblTotalSubscribedMsg)
        Me.GrpBoxMailRecList.Controls.Add(Me.LblTotalHardBounce)
        Me.GrpBoxMailRecList.Controls.Add(Me.LblTotalHardBounceMsg)
        Me.GrpBoxMailRecList.Location = New System.Drawing.Point(16, 13)
        Me.GrpBoxMailRecList.Name = "GrpBoxMailRecList"
        Me.GrpBoxMailRecList.Size = New System.Drawing.Size(976, 227)
        Me.GrpBoxMailRecList.TabIndex = 18
        Me.GrpBoxMailRecList.TabStop = False
        Me.GrpBoxMailRecList.Text = "Mail Recipient List"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GrpBoxMailRecList, True)
        '
        'LblTotRecipient
        '
        Me.LblTotRecipient.ForeColor = System.Drawing.Color.Black
        Me.LblTotRecipient.Location = New System.Drawing.Point(110, 200)
        Me.LblTotRecipient.Name = "LblTotRecipient"
        Me.LblTotRecipient.Size = New System.Drawing.Size(96, 23)
        Me.LblTotRecipient.TabIndex = 19
        Me.LblTotRecipient.Text = "LblTotRecipient"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblTotRecipient, True)
        '
        'LblTotalRecipientMsg
        '
        Me.LblTotalRecipientMsg.ForeColor = System.Drawing.Color.Black
        Me.LblTotalRecipientMsg.Location = New System.Drawing.Point(16, 200)
        Me.LblTotalRecipientMsg.Name = "LblTotalRecipientMsg"
        Me.LblTotalRecipientMsg.Size = New System.Drawing.Size(104, 23)
        Me.LblTotalRecipientMsg.TabIndex = 20
        Me.LblTotalRecipientMsg.Text = "LblTotalRecipientMsg"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblTotalRecipientMsg, True)
        '
        'CmdDeleteRow
        '
        Me.CmdDeleteRow.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdDeleteRow.Location = New System.Drawing.Point(848, 197)
        Me.CmdDeleteRow.Name = "CmdDeleteRow"
        Me.CmdDeleteRow.Size = New System.Drawing.Size(112, 24)
        Me.CmdDeleteRow.TabIndex = 18
        Me.CmdDeleteRow.Text = "Delete Row"
        XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdDeleteRow, True)
        '
        'dgEmail
        '
        Me.dgEmail.AllowDrop = True
        CType(Me.dgEmail, System.Windows.Forms.DataGrid).CaptionVisible = False
        CType(Me.dgEmail, System.Windows.Forms.DataGrid).DataMember = ""
        CType(Me.dgEmail, System.Windows.Forms.DataGrid).HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgEmail.Location = New System.Drawing.Point(16, 23)
        Me.dgEmail.Name = "dgEmail"
        Me.dgEmail.Size = New System.Drawing.Size(944, 169)
        Me.dgEmail.TabIndex = 17
        Me.dgEmail.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.DataGrid = CType(Me.dgEmail, System.Windows.Forms.DataGrid)
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DataGridTextBoxColumn1, Me.DataGridTextBoxColumn2, Me.DataGridTextBoxColumn3, Me.DataGridTextBoxColumn4})
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        '
        'DataGridTextBoxColumn1
        '
        Me.DataGridTextBoxColumn1.Format = ""
        Me.DataGridTextBoxColumn1.FormatInfo = Nothing
        Me.DataGridTextBoxColumn1.Width = 75
        '
        'DataGridTextBoxColumn2
        '
        Me.DataGridTextBoxColumn2.Format = ""
        Me.DataGridTextBoxColumn2.FormatInfo = Nothing
        Me.DataGridTextBoxColumn2.Width = 75
        '
        'DataGridTextBoxColumn3
        '
        Me.DataGridTextBoxColumn3.Format = ""
        Me.DataGridTextBoxColumn3.FormatInfo = Nothing
        Me.DataGridTextBoxColumn3.Width = 75
        '
        'DataGridTextBoxColumn4
        '
        Me.DataGridTextBoxColumn4.Format = ""
        Me.DataGridTextBoxColumn4.FormatInfo = Nothing
        Me.DataGridTextBoxColumn4.Width = 75
        '
        'LblTotalSubscribed
        '
        Me.LblTotalSubscribed.ForeColor = System.Drawing.Color.Black
        Me.LblTotalSubscribed.Location = New System.Drawing.Point(391, 200)
        Me.LblTotalSubscribed.Name = "LblTotalSubscribed"
        Me.LblTotalSubscribed.Size = New System.Drawing.Size(96, 23)
        Me.LblTotalSubscribed.TabIndex = 21
        Me.LblTotalSubscribed.Text = "LblTotalSubscribed"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblTotalSubscribed, True)
        '
        'LblTotalSubscribedMsg
        '
        Me.LblTotalSubscribedMsg.ForeColor = System.Drawing.Color.Black
        Me.LblTotalSubscribedMsg.Location = New System.Drawing.Point(256, 200)
        Me.LblTotalSubscribedMsg.Name = "LblTotalSubscribedMsg"
        Me.LblTotalSubscribedMsg.Size = New System.Drawing.Size(144, 23)
        Me.LblTotalSubscribedMsg.TabIndex = 22
        Me.LblTotalSubscribedMsg.Text = "LblTotalSubscribedMsg"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblTotalSubscribedMsg, True)
        '
        'LblTotalHardBounce
        '
        Me.LblTotalHardBounce.ForeColor = System.Drawing.Color.Black
        Me.LblTotalHardBounce.Location = New System.Drawing.Point(666, 201)
        Me.LblTotalHardBounce.Name = "LblTotalHardBounce"
        Me.LblTotalHardBounce.Size = New System.Drawing.Size(96, 23)
        Me.LblTotalHardBounce.TabIndex = 23
        Me.LblTotalHardBounce.Text = "LblTotalHardBounce"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblTotalHardBounce, True)
        '
        'LblTotalHardBounceMsg
        '
        Me.LblTotalHardBounceMsg.ForeColor = System.Drawing.Color.Black
        Me.LblTotalHardBounceMsg.Location = New System.Drawing.Point(527, 201)
        Me.LblTotalHardBounceMsg.Name = "LblTotalHardBounceMsg"
        Me.LblTotalHardBounceMsg.Size = New System.Drawing.Size(158, 23)
        Me.LblTotalHardBounceMsg.TabIndex = 24
        Me.LblTotalHardBounceMsg.Text = "LblTotalHardBounceMsg"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblTotalHardBounceMsg, True)
        '
        'GrpEmail
        '
        Me.GrpEmail.Controls.Add(Me.HtmlEditorControl)
        Me.GrpEmail.Controls.Add(Me.LblInsertMailMerge)
        Me.GrpEmail.Controls.Add(Me.ChkEnableMailMerge)
        Me.GrpEmail.Controls.Add(Me.CmdSendTest)
        Me.GrpEmail.Controls.Add(Me.TxtSubject)
        Me.GrpEmail.Controls.Add(Me.LblSubject)
        Me.GrpEmail.Controls.Add(Me.CmdLoadHTML)
        Me.GrpEmail.Controls.Add(Me.RadPlain)
        Me.GrpEmail.Controls.Add(Me.RadHTML)
        Me.GrpEmail.Controls.Add(Me.CmdOpen)
        Me.GrpEmail.Controls.Add(Me.LVAttachment)
        Me.GrpEmail.Controls.Add(Me.GroupBox1)
        Me.GrpEmail.Controls.Add(Me.LblAttachment)
        Me.GrpEmail.Location = New System.Drawing.Point(17, 243)
        Me.GrpEmail.Name = "GrpEmail"
        Me.GrpEmail.Size = New System.Drawing.Size(976, 365)
        Me.GrpEmail.TabIndex = 30
        Me.GrpEmail.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GrpEmail, True)
        '
        'HtmlEditorControl
        '
        Me.HtmlEditorControl.InnerText = Nothing
        Me.HtmlEditorControl.Location = New System.Drawing.Point(16, 130)
        Me.HtmlEditorControl.Name = "HtmlEditorControl"
        Me.HtmlEditorControl.Size = New System.Drawing.Size(944, 230)
        Me.HtmlEditorControl.TabIndex = 27
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.HtmlEditorControl, True)
        '
        'LblInsertMailMerge
        '
        Me.LblInsertMailMerge.ForeColor = System.Drawing.Color.Red
        Me.LblInsertMailMerge.Location = New System.Drawing.Point(408, 24)
        Me.LblInsertMailMerge.Name = "LblInsertMailMerge"
        Me.LblInsertMailMerge.Size = New System.Drawing.Size(272, 23)
        Me.LblInsertMailMerge.TabIndex = 26
        Me.LblInsertMailMerge.Text = "LblInsertMailMerge"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblInsertMailMerge, True)
        '
        'ChkEnableMailMerge
        '
        Me.ChkEnableMailMerge.ForeColor = System.Drawing.Color.Black
        Me.ChkEnableMailMerge.Location = New System.Drawing.Point(272, 21)
        Me.ChkEnableMailMerge.Name = "ChkEnableMailMerge"
        Me.ChkEnableMailMerge.Size = New System.Drawing.Size(136, 24)
        Me.ChkEnableMailMerge.TabIndex = 2
        Me.ChkEnableMailMerge.Text = "Enable Mail Merge?"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.ChkEnableMailMerge, True)
        '
        'CmdSendTest
        '
        Me.CmdSendTest.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdSendTest.Location = New System.Drawing.Point(696, 19)
        Me.CmdSendTest.Name = "CmdSendTest"
        Me.CmdSendTest.Size = New System.Drawing.Size(128, 24)
        Me.CmdSendTest.TabIndex = 3
        Me.CmdSendTest.Text = "Send Test Email"
        XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdSendTest, True)
        '
        'TxtSubject
        '
        Me.TxtSubject.Location = New System.Drawing.Point(83, 48)
        Me.TxtSubject.MaxLength = 255
        Me.TxtSubject.Name = "TxtSubject"
        Me.TxtSubject.Size = New System.Drawing.Size(877, 21)
        Me.TxtSubject.TabIndex = 5
        XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtSubject, True)
        '
        'LblSubject
        '
        Me.LblSubject.Location = New System.Drawing.Point(16, 51)
        Me.LblSubject.Name = "LblSubject"
        Me.LblSubject.Size = New System.Drawing.Size(48, 19)
        Me.LblSubject.TabIndex = 24
        Me.LblSubject.Text = "Subject"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblSubject, True)
        '
        'CmdLoadHTML
        '
        Me.CmdLoadHTML.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdLoadHTML.Location = New System.Drawing.Point(832, 19)
        Me.CmdLoadHTML.Name = "CmdLoadHTML"
        Me.CmdLoadHTML.Size = New System.Drawing.Size(128, 24)
        Me.CmdLoadHTML.TabIndex = 4
        Me.CmdLoadHTML.Text = "Load HTML File"
        XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdLoadHTML, True)
        '
        'RadPlain
        '
        Me.RadPlain.Location = New System.Drawing.Point(136, 18)
        Me.RadPlain.Name = "RadPlain"
        Me.RadPlain.Size = New System.Drawing.Size(128, 29)
        Me.RadPlain.TabIndex = 1
        Me.RadPlain.Text = "Plain Text Email"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadPlain, True)
        '
        'RadHTML
        '
        Me.RadHTML.Location = New System.Drawing.Point(16, 19)
        Me.RadHTML.Name = "RadHTML"
        Me.RadHTML.Size = New System.Drawing.Size(112, 25)
        Me.RadHTML.TabIndex = 0
        Me.RadHTML.Text = "HTML Email"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadHTML, True)
        '
        'CmdOpen
        '
        Me.CmdOpen.Location = New System.Drawing.Point(928, 72)
        Me.CmdOpen.Name = "CmdOpen"
        Me.CmdOpen.Size = New System.Drawing.Size(30, 23)
        Me.CmdOpen.TabIndex = 7
        Me.CmdOpen.Text = "..."
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdOpen, True)
        '
        'LVAttachment
        '
        Me.LVAttachment.Alignment = System.Windows.Forms.ListViewAlignment.SnapToGrid
        Me.LVAttachment.Location = New System.Drawing.Point(83, 72)
        Me.LVAttachment.MultiSelect = False
        Me.LVAttachment.Name = "LVAttachment"
        Me.LVAttachment.Size = New System.Drawing.Size(845, 23)
        Me.LVAttachment.TabIndex = 6
        Me.LVAttachment.UseCompatibleStateImageBehavior = False
        Me.LVAttachment.View = System.Windows.Forms.View.SmallIcon
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadIgnore)
        Me.GroupBox1.Controls.Add(Me.RadDontSend)
        Me.GroupBox1.Location = New System.Drawing.Point(82, 91)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(875, 35)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GroupBox1, True)
        '
        'RadIgnore
        '
        Me.RadIgnore.AutoSize = True
        Me.RadIgnore.Checked = True
        Me.RadIgnore.Location = New System.Drawing.Point(9, 11)
        Me.RadIgnore.Name = "RadIgnore"
        Me.RadIgnore.Size = New System.Drawing.Size(224, 19)
        Me.RadIgnore.TabIndex = 0
        Me.RadIgnore.TabStop = True
        Me.RadIgnore.Text = "Ignore when attachment/s is missing"
        Me.RadIgnore.UseVisualStyleBackColor = True
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadIgnore, True)
        '
        'RadDontSend
        '
        Me.RadDontSend.AutoSize = True
        Me.RadDontSend.Location = New System.Drawing.Point(239, 11)
        Me.RadDontSend.Name = "RadDontSend"
        Me.RadDontSend.Size = New System.Drawing.Size(248, 19)
        Me.RadDontSend.TabIndex = 1
        Me.RadDontSend.Text = "Dont send mail if attachment/s is missing"
        Me.RadDontSend.UseVisualStyleBackColor = True
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadDontSend, True)
        '
        'LblAttachment
        '
        Me.LblAttachment.Location = New System.Drawing.Point(16, 72)
        Me.LblAttachment.Name = "LblAttachment"
        Me.LblAttachment.Size = New System.Drawing.Size(73, 19)
        Me.LblAttachment.TabIndex = 25
        Me.LblAttachment.Text = "Attachment"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblAttachment, True)
        '
        'TbrImageList
        '
        Me.TbrImageList.ImageStream = CType(resources.GetObject("TbrImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TbrImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TbrImageList.Images.SetKeyName(0, "")
        Me.TbrImageList.Images.SetKeyName(1, "")
        Me.TbrImageList.Images.SetKeyName(2, "")
        Me.TbrImageList.Images.SetKeyName(3, "")
        Me.TbrImageList.Images.SetKeyName(4, "")
        Me.TbrImageList.Images.SetKeyName(5, "")
        Me.TbrImageList.Images.SetKeyName(6, "")
        Me.TbrImageList.Images.SetKeyName(7, "")
        Me.TbrImageList.Images.SetKeyName(8, "")
        Me.TbrImageList.Images.SetKeyName(9, "")
        Me.TbrImageList.Images.SetKeyName(10, "")
        Me.TbrImageList.Images.SetKeyName(11, "")
        Me.TbrImageList.Images.SetKeyName(12, "")
        Me.TbrImageList.Images.SetKeyName(13, "")
        Me.TbrImageList.Images.SetKeyName(14, "")
        Me.TbrImageList.Images.SetKeyName(15, "")
        Me.TbrImageList.Images.SetKeyName(16, "")
        Me.TbrImageList.Images.SetKeyName(17, "")
        Me.TbrImageList.Images.SetKeyName(18, "")
        Me.TbrImageList.Images.SetKeyName(19, "")
        Me.TbrImageList.Images.SetKeyName(20, "")
        Me.TbrImageList.Images.SetKeyName(21, "")
        Me.TbrImageList.Images.SetKeyName(22, "")
        Me.TbrImageList.Images.SetKeyName(23, "")
        Me.TbrImageList.Images.SetKeyName(24, "")
        Me.TbrImageList.Images.SetKeyName(25, "")
        Me.TbrImageList.Images.SetKeyName(26, "")
        Me.TbrImageList.Images.SetKeyName(27, "")
        Me.TbrImageList.Images.SetKeyName(28, "")
        Me.TbrImageList.Images.SetKeyName(29, "")
        Me.TbrImageList.Images.SetKeyName(30, "")
        Me.TbrImageList.Images.SetKeyName(31, "")
        Me.TbrImageList.Images.SetKeyName(32, "")
        Me.TbrImageList.Images.SetKeyName(33, "")
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuImport, Me.MenuCampaign, Me.MenuConfiguration, Me.MenuLang, Me.MenuHelp})
        '
        'MenuFile
        '
        Me.MenuFile.Index = 0
        Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuNewCampaign, Me.MenuLoadCampaign, Me.MenuSaveCampaign, Me.MenuSaveAs, Me.MenuRemoveCampaign, Me.MenuItem6, Me.MenuExit})
        Me.MenuFile.Text = "File"
        '
        'MenuNewCampaign
        '
        Me.MenuExtender.SetImageIndex(Me.MenuNewCampaign, -1)
        Me.MenuNewCampaign.Index = 0
        Me.MenuNewCampaign.Text = "New Campaign"
        '
        'MenuLoadCampaign
        '
        Me.MenuExtender.SetImageIndex(Me.MenuLoadCampaign, -1)
        Me.MenuLoadCampaign.Index = 1
        Me.MenuLoadCampaign.Text = "Load Campaign"
        '
        'MenuSaveCampaign
        '
        Me.MenuExtender.SetImageIndex(Me.MenuSaveCampaign, -1)
        Me.MenuSaveCampaign.Index = 2
        Me.MenuSaveCampaign.Text = "Save Campaign"
        '
        'MenuSaveAs
        '
        Me.MenuExtender.SetImageIndex(Me.MenuSaveAs, -1)
        Me.MenuSaveAs.Index = 3
        Me.MenuSaveAs.Text = "Save As New Campaign   "
        '
        'MenuRemoveCampaign
        '
        Me.MenuExtender.SetImageIndex(Me.MenuRemoveCampaign, -1)
        Me.MenuRemoveCampaign.Index = 4
        Me.MenuRemoveCampaign.Text = "Remove Campaign"
        '
        'MenuItem6
        '
        Me.MenuExtender.SetImageIndex(Me.MenuItem6, -1)
        Me.MenuItem6.Index = 5
        Me.MenuItem6.Text = "-"
        '
        'MenuExit
        '
        Me.MenuExtender.SetImageIndex(Me.MenuExit, -1)
        Me.MenuExit.Index = 6
        Me.MenuExit.Text = "Exit"
        '
        'MenuImport
        '
        Me.MenuImport.Index = 1
        Me.MenuImport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuImportMail, Me.MenuExportMail, Me.MenuExportMailTemp, Me.MenuItem11, Me.MenuImportOptOut, Me.MenuExportOptOut, Me.MenuExportOptOutTemp, Me.MenuItem2, Me.MenuRename})
        Me.MenuImport.Text = "Import/Export"
        '
        'MenuImportMail
        '
        Me.MenuExtender.SetImageIndex(Me.MenuImportMail, -1)
        Me.MenuImportMail.Index = 0
        Me.MenuImportMail.Text = "Import Mail Recipient List"
        '
        'MenuExportMail
        '
        Me.MenuExtender.SetImageIndex(Me.MenuExportMail, -1)
        Me.MenuExportMail.Index = 1
        Me.MenuExportMail.Text = "Export Mail Recipient List"
        '
        'MenuExportMailTemp
        '
        Me.MenuExtender.SetImageIndex(Me.MenuExportMailTemp, -1)
        Me.MenuExportMailTemp.Index = 2
        Me.MenuExportMailTemp.Text = "Export Mail Recipient List Template"
        '
        'MenuItem11
        '
        Me.MenuExtender.SetImageIndex(Me.MenuItem11, -1)
        Me.MenuItem11.Index = 3
        Me.MenuItem11.Text = "-"
        '
        'MenuImportOptOut
        '
        Me.MenuExtender.SetImageIndex(Me.MenuImportOptOut, -1)
        Me.MenuImportOptOut.Index = 4
        Me.MenuImportOptOut.Text = "Import Opt-Out List"
        '
        'MenuExportOptOut
        '
        Me.MenuExtender.SetImageIndex(Me.MenuExportOptOut, -1)
        Me.MenuExportOptOut.Index = 5
        Me.MenuExportOptOut.Text = "Export Opt-Out List"
        '
        'MenuExportOptOutTemp
        '
        Me.MenuExtender.SetImageIndex(Me.MenuExportOptOutTemp, -1)
        Me.MenuExportOptOutTemp.Index = 6
        Me.MenuExportOptOutTemp.Text = "Export Opt-Out List Template"
        '
        'MenuItem2
        '
        Me.MenuExtender.SetImageIndex(Me.MenuItem2, -1)
        Me.MenuItem2.Index = 7
        Me.MenuItem2.Text = "-"
        '
        'MenuRename
        '
        Me.MenuExtender.SetImageIndex(Me.MenuRename, -1)
        Me.MenuRename.Index = 8
        Me.MenuRename.Text = "Rename Custom Fields"
        '
        'MenuCampaign
        '
        Me.MenuCampaign.Index = 2
        Me.MenuCampaign.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuProperty, Me.MenuSubjectMailMerge, Me.MenuContentMailMerge, Me.MenuItem19, Me.MenuSend, Me.MenuResetAllToNotSent, Me.MenuResetSentToNotSent, Me.MenuResetErrorToNotSent, Me.MenuResetIgnoreToNotSent})
        Me.MenuCampaign.Text = "Campaign"
        '
        'MenuProperty
        '
        Me.MenuExtender.SetImageIndex(Me.MenuProperty, -1)
        Me.MenuProperty.Index = 0
        Me.MenuProperty.Text = "Properties"
        '
        'MenuSubjectMailMerge
        '
        Me.MenuExtender.SetImageIndex(Me.MenuSubjectMailMerge, -1)
        Me.MenuSubjectMailMerge.Index = 1
        Me.MenuSubjectMailMerge.Text = "Insert Subject Mail Merge Fields"
        '
        'MenuContentMailMerge
        '
        Me.MenuExtender.SetImageIndex(Me.MenuContentMailMerge, -1)
        Me.MenuContentMailMerge.Index = 2
        Me.MenuContentMailMerge.Text = "Insert Content Mail Merge Fields"
        '
        'MenuItem19
        '
        Me.MenuExtender.SetImageIndex(Me.MenuItem19, -1)
        Me.MenuItem19.Index = 3
        Me.MenuItem19.Text = "-"
        '
        'MenuSend
        '
        Me.MenuExtender.SetImageIndex(Me.MenuSend, -1)
        Me.MenuSend.Index = 4
        Me.MenuSend.Text = "Send Email"
        '
        'MenuResetAllToNotSent
        '
        Me.MenuExtender.SetImageIndex(Me.MenuResetAllToNotSent, -1)
        Me.MenuResetAllToNotSent.Index = 5
        Me.MenuResetAllToNotSent.Text = "Reset All to Not Sent"
        '
        'MenuResetSentToNotSent
        '
        Me.MenuExtender.SetImageIndex(Me.MenuResetSentToNotSent, -1)
        Me.MenuResetSentToNotSent.Index = 6
        Me.MenuResetSentToNotSent.Text = "Reset Sent to Not Sent"
        '
        'MenuResetErrorToNotSent
        '
        Me.MenuExtender.SetImageIndex(Me.MenuResetErrorToNotSent, -1)
        Me.MenuResetErrorToNotSent.Index = 7
        Me.MenuResetErrorToNotSent.Text = "Reset Error to Not Sent"
        '
        'MenuResetIgnoreToNotSent
        '
        Me.MenuExtender.SetImageIndex(Me.MenuResetIgnoreToNotSent, -1)
        Me.MenuResetIgnoreToNotSent.Index = 8
        Me.MenuResetIgnoreToNotSent.Text = "Reset Ignore to Not Sent"
        '
        'MenuConfiguration
        '
        Me.MenuConfiguration.Index = 3
        Me.MenuConfiguration.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuSMTPConfigure, Me.MenuPOP3Management, Me.MenuOptOutSetting, Me.MenuItem3, Me.MenuBounceManagement, Me.MenuOptOutManagement})
        Me.MenuConfiguration.Text = "Configuration"
        '
        'MenuSMTPConfigure
        '
        Me.MenuExtender.SetImageIndex(Me.MenuSMTPConfigure, -1)
        Me.MenuSMTPConfigure.Index = 0
        Me.MenuSMTPConfigure.Text = "Configure Mail Server"
        '
        'MenuPOP3Management
        '
        Me.MenuExtender.SetImageIndex(Me.MenuPOP3Management, -1)
        Me.MenuPOP3Management.Index = 1
        Me.MenuPOP3Management.Text = "POP 3 Management"
        '
        'MenuOptOutSetting
        '
        Me.MenuExtender.SetImageIndex(Me.MenuOptOutSetting, -1)
        Me.MenuOptOutSetting.Index = 2
        Me.MenuOptOutSetting.Text = "Unsubscribe (Opt-out) Settings"
        '
        'MenuItem3
        '
        Me.MenuExtender.SetImageIndex(Me.MenuItem3, -1)
        Me.MenuItem3.Index = 3
        Me.MenuItem3.Text = "-"
        '
        'MenuBounceManagement
        '
        Me.MenuExtender.SetImageIndex(Me.MenuBounceManagement, -1)
        Me.MenuBounceManagement.Index = 4
        Me.MenuBounceManagement.Text = "Bounced Email Management"
        '
        'MenuOptOutManagement
        '
        Me.MenuExtender.SetImageIndex(Me.MenuOptOutManagement, -1)
        Me.MenuOptOutManagement.Index = 5
        Me.MenuOptOutManagement.Text = "OptOut Email Management"
        '
        'MenuLang
        '
        Me.MenuLang.Index = 4
        Me.MenuLang.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuLangEN, Me.MenuLangCHT, Me.MenuLangCHS})
        Me.MenuLang.Text = "Language"
        '
        'MenuLangEN
        '
        Me.MenuExtender.SetImageIndex(Me.MenuLangEN, -1)
        Me.MenuLangEN.Index = 0
        Me.MenuLangEN.Text = "English"
        '
        'MenuLangCHT
        '
        Me.MenuExtender.SetImageIndex(Me.MenuLangCHT, -1)
        Me.MenuLangCHT.Index = 1
        Me.MenuLangCHT.Text = "Chinese Traditional"
        '
        'MenuLangCHS
        '
        Me.MenuExtender.SetImageIndex(Me.MenuLangCHS, -1)
        Me.MenuLangCHS.Index = 2
        Me.MenuLangCHS.Text = "Chinese Simplified"
        '
        'MenuHelp
        '
        Me.MenuHelp.Index = 5
        Me.MenuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuLicenseInfo, Me.MenuAbout, Me.MenuHelpPage})
        Me.MenuHelp.Text = "Help"
        '
        'MenuLicenseInfo
        '
        Me.MenuExtender.SetImageIndex(Me.MenuLicenseInfo, -1)
        Me.MenuLicenseInfo.Index = 0
        Me.MenuLicenseInfo.Text = "License Information"
        '
        'MenuAbout
        '
        Me.MenuExtender.SetImageIndex(Me.MenuAbout, -1)
        Me.MenuAbout.Index = 1
        Me.MenuAbout.Text = "About"
        '
        'MenuHelpPage
        '
        Me.MenuExtender.SetImageIndex(Me.MenuHelpPage, -1)
        Me.MenuHelpPage.Index = 2
        Me.MenuHelpPage.Text = "Help"
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.CmdNewCampaign, Me.CmdOpenCampaign, Me.CmdSaveCampaign, Me.CmdSep1, Me.CmdSep2, Me.CmdSend, Me.CmdSynMailListSubscriptionStatus, Me.CmdSep3, Me.CmdSep4, Me.CmdImportMailList, Me.CmdExportMailList, Me.CmdExportMailListTemplate, Me.CmdRename, Me.CmdSep5, Me.CmdSep6, Me.CmdConfiguration, Me.CmdBounceManagement, Me.CmdOptOutEmailList, Me.CmdSep7, Me.CmdSep8, Me.CmdResize})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(48, 48)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.TbrImageList
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(1026, 54)
        Me.ToolBar1.TabIndex = 1
        '
        'CmdNewCampaign
        '
        Me.CmdNewCampaign.ImageIndex = 18
        Me.CmdNewCampaign.Name = "CmdNewCampaign"
        Me.CmdNewCampaign.ToolTipText = "New"
        '
        'CmdOpenCampaign
        '
        Me.CmdOpenCampaign.ImageIndex = 19
        Me.CmdOpenCampaign.Name = "CmdOpenCampaign"
        Me.CmdOpenCampaign.ToolTipText = "Open"
        '
        'CmdSaveCampaign
        '
        Me.CmdSaveCampaign.ImageIndex = 31
        Me.CmdSaveCampaign.Name = "CmdSaveCampaign"
        Me.CmdSaveCampaign.ToolTipText = "Save"
        '
        'CmdSep1
        '
        Me.CmdSep1.Name = "CmdSep1"
        Me.CmdSep1.Pushed = CType(AppReader.GetValue("CmdSep1.Pushed", GetType(Boolean)), Boolean)
        Me.CmdSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CmdSep2
        '
        Me.CmdSep2.Name = "CmdSep2"
        Me.CmdSep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CmdSend
        '
        Me.CmdSend.ImageIndex = 21
        Me.CmdSend.Name = "CmdSend"
        Me.CmdSend.PartialPush = CType(AppReader.GetValue("CmdSend.PartialPush", GetType(Boolean)), Boolean)
        Me.CmdSend.Pushed = CType(AppReader.GetValue("CmdSend.Pushed", GetType(Boolean)), Boolean)
        Me.CmdSend.ToolTipText = "Send"
        '
        'CmdSynMailListSubscriptionStatus
        '
        Me.CmdSynMailListSubscriptionStatus.ImageIndex = 22
        Me.CmdSynMailListSubscriptionStatus.Name = "CmdSynMailListSubscriptionStatus"
        '
        'CmdSep3
        '
        Me.CmdSep3.Name = "CmdSep3"
        Me.CmdSep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CmdSep4
        '
        Me.CmdSep4.Name = "CmdSep4"
        Me.CmdSep4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CmdImportMailList
        '
        Me.CmdImportMailList.ImageIndex = 23
        Me.CmdImportMailList.Name = "CmdImportMailList"
        '
        'CmdExportMailList
        '
        Me.CmdExportMailList.ImageIndex = 24
        Me.CmdExportMailList.Name = "CmdExportMailList"
        '
        'CmdExportMailListTemplate
        '
        Me.CmdExportMailListTemplate.ImageIndex = 25
        Me.CmdExportMailListTemplate.Name = "CmdExportMailListTemplate"
        '
        'CmdRename
        '
        Me.CmdRename.ImageIndex = 30
        Me.CmdRename.Name = "CmdRename"
        '
        'CmdSep5
        '
        Me.CmdSep5.Name = "CmdSep5"
        Me.CmdSep5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CmdSep6
        '
        Me.CmdSep6.Name = "CmdSep6"
        Me.CmdSep6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CmdConfiguration
        '
        Me.CmdConfiguration.ImageIndex = 26
        Me.CmdConfiguration.Name = "CmdConfiguration"
        Me.CmdConfiguration.ToolTipText = "Configuration"
        '
        'CmdBounceManagement
        '
        Me.CmdBounceManagement.ImageIndex = 27
        Me.CmdBounceManagement.Name = "CmdBounceManagement"
        '
        'CmdOptOutEmailList
        '
        Me.CmdOptOutEmailList.ImageIndex = 28
        Me.CmdOptOutEmailList.Name = "CmdOptOutEmailList"
        Me.CmdOptOutEmailList.ToolTipText = "Opt Out Email List"
        '
        'CmdSep7
        '
        Me.CmdSep7.Name = "CmdSep7"
        Me.CmdSep7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CmdSep8
        '
        Me.CmdSep8.Name = "CmdSep8"
        Me.CmdSep8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CmdResize
        '
        Me.CmdResize.ImageIndex = 29
        Me.CmdResize.Name = "CmdResize"
        '
        'Timer1
        '
        '
        'TxtCampaignID
        '
        Me.TxtCampaignID.Location = New System.Drawing.Point(784, 24)
        Me.TxtCampaignID.Name = "TxtCampaignID"
        Me.TxtCampaignID.Size = New System.Drawing.Size(96, 21)
        Me.TxtCampaignID.TabIndex = 2
        XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtCampaignID, True)
        '
        'ToolTip
        '
        Me.ToolTip.AutoPopDelay = 5000
        Me.ToolTip.InitialDelay = 500
        Me.ToolTip.ReshowDelay = 10
        '
        'StatusMainForm
        '
        Me.StatusMainForm.Location = New System.Drawing.Point(0, 679)
        Me.StatusMainForm.Name = "StatusMainForm"
        Me.StatusMainForm.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusPanel1, Me.StatusPanel2, Me.StatusPanel3})
        Me.StatusMainForm.ShowPanels = True
        Me.StatusMainForm.Size = New System.Drawing.Size(1026, 24)
        Me.StatusMainForm.TabIndex = 3
        Me.StatusMainForm.Text = "StatusMainForm"
        '
        'StatusPanel1
        '
        Me.StatusPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusPanel1.Name = "StatusPanel1"
        Me.StatusPanel1.Width = 609
        '
        'StatusPanel2
        '
        Me.StatusPanel2.Name = "StatusPanel2"
        Me.StatusPanel2.Width = 300
        '
        'StatusPanel3
        '
        Me.StatusPanel3.Name = "StatusPanel3"
        '
        'MenuExtender
        '
        Me.MenuExtender.Font = Nothing
        Me.MenuExtender.ImageList = Me.MenuImageList
        Me.MenuExtender.SystemFont = True
        '
        'MenuImageList
        '
        Me.MenuImageList.ImageStream = CType(resources.GetObject("MenuImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.MenuImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.MenuImageList.Images.SetKeyName(0, "")
        Me.MenuImageList.Images.SetKeyName(1, "")
        Me.MenuImageList.Images.SetKeyName(2, "")
        Me.MenuImageList.Images.SetKeyName(3, "")
        Me.MenuImageList.Images.SetKeyName(4, "")
        Me.MenuImageList.Images.SetKeyName(5, "")
        Me.MenuImageList.Images.SetKeyName(6, "")
        Me.MenuImageList.Images.SetKeyName(7, "")
        Me.MenuImageList.Images.SetKeyName(8, "")
        Me.MenuImageList.Images.SetKeyName(9, "")
        Me.MenuImageList.Images.SetKeyName(10, "")
        Me.MenuImageList.Images.SetKeyName(11, "")
        Me.MenuImageList.Images.SetKeyName(12, "")
        Me.MenuImageList.Images.SetKeyName(13, "")
        Me.MenuImageList.Images.SetKeyName(14, "")
        Me.MenuImageList.Images.SetKeyName(15, "")
        Me.MenuImageList.Images.SetKeyName(16, "")
        Me.MenuImageList.Images.SetKeyName(17, "")
        Me.MenuImageList.Images.SetKeyName(18, "")
        Me.MenuImageList.Images.SetKeyName(19, "")
        Me.MenuImageList.Images.SetKeyName(20, "")
        '
        'MenuTrayShow
        '
        Me.MenuExtender.SetImageIndex(Me.MenuTrayShow, -1)
        Me.MenuTrayShow.Index = 0
        Me.MenuTrayShow.Text = "Show"
        '
        'MenuTrayNew
        '
        Me.MenuExtender.SetImageIndex(Me.MenuTrayNew, -1)
        Me.MenuTrayNew.Index = 1
        Me.MenuTrayNew.Text = "New Campaign"
        '
        'MenuTrayLoadCampaign
        '
        Me.MenuExtender.SetImageIndex(Me.MenuTrayLoadCampaign, -1)
        Me.MenuTrayLoadCampaign.Index = 2
        Me.MenuTrayLoadCampaign.Text = "Load Campaign"
        '
        'MenuTrayMailConfig
        '
        Me.MenuExtender.SetImageIndex(Me.MenuTrayMailConfig, -1)
        Me.MenuTrayMailConfig.Index = 3
        Me.MenuTrayMailConfig.Text = "Config Mail Server"
        '
        'MenuItem1
        '
        Me.MenuExtender.SetImageIndex(Me.MenuItem1, -1)
        Me.MenuItem1.Index = 4
        Me.MenuItem1.Text = "-"
        '
        'MenuTrayExit
        '
        Me.MenuExtender.SetImageIndex(Me.MenuTrayExit, -1)
        Me.MenuTrayExit.Index = 5
        Me.MenuTrayExit.Text = "Exit"
        '
        'ntfSystemInfo
        '
        Me.ntfSystemInfo.ContextMenu = Me.TrayContextMenu
        Me.ntfSystemInfo.Icon = CType(resources.GetObject("ntfSystemInfo.Icon"), System.Drawing.Icon)
        Me.ntfSystemInfo.Text = "NotifyIcon"
        '
        'TrayContextMenu
        '
        Me.TrayContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuTrayShow, Me.MenuTrayNew, Me.MenuTrayLoadCampaign, Me.MenuTrayMailConfig, Me.MenuItem1, Me.MenuTrayExit})
        '
        'PopConnectionTimer
        '
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(1026, 703)
        Me.Controls.Add(Me.StatusMainForm)
        Me.Controls.Add(Me.TxtCampaignID)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.GroupMain)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu
        Me.Name = "MainForm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.GroupMain.ResumeLayout(False)
        Me.GrpBoxMailRecList.ResumeLayout(False)
        CType(Me.dgEmail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpEmail.ResumeLayout(False)
        Me.GrpEmail.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataTable2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
End Namespace
