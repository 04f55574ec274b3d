' Builds and drives a file import dialog that works in two modes chosen by m_isOptOut: a mail list
' import and an opt-out import. The layout places GrpImport and a hidden GrpPreview at nearly the
' same spot, so only one panel shows at a time. CmdPreview and CmdOptOut also share one position,
' and the load handler shows just one of them. On load, labels and the window title come from
' resource managers, and the mode then decides which options are shown. Choosing a file with Excel
' selected calls GetWorkSheetsFromADO.
Imports MELRANIX.WinsForm.Base
Imports MELRANIX.WinsForm.Common.Message
Imports MELRANIX.WinsForm.Common.Utility
Imports Infrastructure.Logging
Imports Infrastructure
Imports Infrastructure.Helper
Imports Infrastructure.UIHelper
Imports System.Resources
Imports System.Reflection

Namespace Main
Partial Public Class ImportFileForm
    Inherits BaseForm

#Region "Windws Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ImportFileForm))
        Me.CmdImportFileOK = New System.Windows.Forms.Button
        Me.CmdImportFileExit = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.GrpPreview = New System.Windows.Forms.GroupBox
        Me.CmdBack = New System.Windows.Forms.Button
        Me.dgPreview = New System.Windows.Forms.DataGrid
        Me.LblCharSet = New System.Windows.Forms.Label
        Me.CbxCharSet = New System.Windows.Forms.ComboBox
        Me.CbxUserName = New System.Windows.Forms.ComboBox
        Me.CbxEmail = New System.Windows.Forms.ComboBox
        Me.LblEmail = New System.Windows.Forms.Label
        Me.LblUserName = New System.Windows.Forms.Label
        Me.ChkSynAllMailList = New System.Windows.Forms.CheckBox
        Me.GrpImport = New System.Windows.Forms.GroupBox
        Me.LblExcelWorkSheet = New System.Windows.Forms.Label
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.RadTAB = New System.Windows.Forms.RadioButton
        Me.RadExcel = New System.Windows.Forms.RadioButton
        Me.LblFileFormat = New System.Windows.Forms.Label
        Me.LblPath = New System.Windows.Forms.Label
        Me.RadCSV = New System.Windows.Forms.RadioButton
        Me.CmdOpen = New System.Windows.Forms.Button
        Me.TxtFilePath = New System.Windows.Forms.TextBox
        Me.TxtDelimiter = New System.Windows.Forms.TextBox
        Me.CmdPreview = New System.Windows.Forms.Button
        Me.CmdOptOut = New System.Windows.Forms.Button
        Me.CbxXLSWrokSheet = New System.Windows.Forms.ComboBox
        Me.GrpOption = New System.Windows.Forms.GroupBox
        Me.RadOverwrite = New System.Windows.Forms.RadioButton
        Me.RadAppend = New System.Windows.Forms.RadioButton
        Me.GrpAppend = New System.Windows.Forms.GroupBox
        Me.RadAppendReplace = New System.Windows.Forms.RadioButton
        Me.RadAppendIgnoreDup = New System.Windows.Forms.RadioButton
        Me.RadAppendAllowDup = New System.Windows.Forms.RadioButton
        Me.RadDelim = New System.Windows.Forms.RadioButton
        Me.XPVisualStyleProvider = New Skybound.VisualStyles.VisualStyleProvider
        Me.GrpPreview.SuspendLayout()
        CType(Me.dgPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpImport.SuspendLayout()
        Me.GrpOption.SuspendLayout()
        Me.GrpAppend.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdImportFileOK
        '
        Me.CmdImportFileOK.Location = New System.Drawing.Point(496, 272)
        Me.CmdImportFileOK.Name = "CmdImportFileOK"
        Me.CmdImportFileOK.Size = New System.Drawing.Size(75, 28)
        Me.CmdImportFileOK.TabIndex = 16
        Me.CmdImportFileOK.Text = "Import"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdImportFileOK, True)
        '
        'CmdImportFileExit
        '
        Me.CmdImportFileExit.Location = New System.Drawing.Point(584, 272)
        Me.CmdImportFileExit.Name = "CmdImportFileExit"
        Me.CmdImportFileExit.Size = New System.Drawing.Size(75, 28)
        Me.CmdImportFileExit.TabIndex = 17
        Me.CmdImportFileExit.Text = "Exit"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdImportFileExit, True)
        '
        'GrpPreview
        '
        Me.GrpPreview.Controls.Add(Me.CmdBack)
        Me.GrpPreview.Controls.Add(Me.dgPreview)
        Me.GrpPreview.Controls.Add(Me.CmdImportFileExit)
        Me.GrpPreview.Controls.Add(Me.CmdImportFileOK)
        Me.GrpPreview.Controls.Add(Me.LblCharSet)
        Me.GrpPreview.Controls.Add(Me.CbxCharSet)
        Me.GrpPreview.Controls.Add(Me.CbxUserName)
        Me.GrpPreview.Controls.Add(Me.CbxEmail)
        Me.GrpPreview.Controls.Add(Me.LblEmail)
        Me.GrpPreview.Controls.Add(Me.LblUserName)
        Me.GrpPreview.Location = New System.Drawing.Point(16, 9)
        Me.GrpPreview.Name = "GrpPreview"
        Me.GrpPreview.Size = New System.Drawing.Size(680, 309)
        Me.GrpPreview.TabIndex = 11
        Me.GrpPreview.TabStop = False
        Me.GrpPreview.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GrpPreview, True)
        '
        'CmdBack
        '
        Me.CmdBack.Location = New System.Drawing.Point(408, 272)
        Me.CmdBack.Name = "CmdBack"
        Me.CmdBack.Size = New System.Drawing.Size(75, 28)
        Me.CmdBack.TabIndex = 15
        Me.CmdBack.Text = "Back"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdBack, True)
        '
        'dgPreview
        '
        Me.dgPreview.AllowSorting = False
        Me.dgPreview.CaptionVisible = False
        Me.dgPreview.ColumnHeadersVisible = False
        Me.dgPreview.DataMember = ""
        Me.dgPreview.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgPreview.Location = New System.Drawing.Point(16, 83)
        Me.dgPreview.Name = "dgPreview"
        Me.dgPreview.ReadOnly = True
        Me.dgPreview.RowHeadersVisible = False
        Me.dgPreview.Size = New System.Drawing.Size(648, 176)
        Me.dgPreview.TabIndex = 3
        '
        'LblCharSet
        '
        Me.LblCharSet.Location = New System.Drawing.Point(19, 22)
        Me.LblCharSet.Name = "LblCharSet"
        Me.LblCharSet.Size = New System.Drawing.Size(88, 19)
        Me.LblCharSet.TabIndex = 16
        Me.LblCharSet.Text = "Character Set:"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblCharSet, True)
        '
        'CbxCharSet
        '
        Me.CbxCharSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxCharSet.Items.AddRange(New Object() {"Default", "ASCII", "Unicode", "UniCode BigEndian", "UTF-8"})
        Me.CbxCharSet.Location = New System.Drawing.Point(19, 50)
        Me.CbxCharSet.Name = "CbxCharSet"
        Me.CbxCharSet.Size = New System.Drawing.Size(152, 20)
        Me.CbxCharSet.TabIndex = 12
        '
        'CbxUserName
        '
        Me.CbxUserName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxUserName.Location = New System.Drawing.Point(440, 49)
        Me.CbxUserName.Name = "CbxUserName"
        Me.CbxUserName.Size = New System.Drawing.Size(184, 20)
        Me.CbxUserName.TabIndex = 14
        '
        'CbxEmail
        '
        Me.CbxEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxEmail.Location = New System.Drawing.Point(216, 49)
        Me.CbxEmail.Name = "CbxEmail"
        Me.CbxEmail.Size = New System.Drawing.Size(184, 20)
        Me.CbxEmail.TabIndex = 13
        '
        'LblEmail
        '
        Me.LblEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblEmail.Location = New System.Drawing.Point(216, 21)
        Me.LblEmail.Name = "LblEmail"
        Me.LblEmail.Size = New System.Drawing.Size(208, 24)
        Me.LblEmail.TabIndex = 22
        Me.LblEmail.Text = "Which column stands for email address?"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblEmail, True)
        '
        'LblUserName
        '
        Me.LblUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUserName.Location = New System.Drawing.Point(440, 21)
        Me.LblUserName.Name = "LblUserName"
        Me.LblUserName.Size = New System.Drawing.Size(219, 24)
        Me.LblUserName.TabIndex = 23
        Me.LblUserName.Text = "Which column stands for user name?"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblUserName, True)
        '
        'ChkSynAllMailList
        '
        Me.ChkSynAllMailList.ForeColor = System.Drawing.Color.Red
        Me.ChkSynAllMailList.Location = New System.Drawing.Point(24, 200)
        Me.ChkSynAllMailList.Name = "ChkSynAllMailList"
        Me.ChkSynAllMailList.Size = New System.Drawing.Size(280, 37)
        Me.ChkSynAllMailList.TabIndex = 8
        Me.ChkSynAllMailList.Text = "Synchronize to all existing campaign mail list"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.ChkSynAllMailList, True)
        '
        'GrpImport
        '
        Me.GrpImport.Controls.Add(Me.LblExcelWorkSheet)
        Me.GrpImport.Controls.Add(Me.CmdCancel)
        Me.GrpImport.Controls.Add(Me.RadTAB)
        Me.GrpImport.Controls.Add(Me.RadExcel)
        Me.GrpImport.Controls.Add(Me.LblFileFormat)
        Me.GrpImport.Controls.Add(Me.LblPath)
        Me.GrpImport.Controls.Add(Me.RadCSV)
        Me.GrpImport.Controls.Add(Me.CmdOpen)
        Me.GrpImport.Controls.Add(Me.TxtFilePath)
        Me.GrpImport.Controls.Add(Me.TxtDelimiter)
        Me.GrpImport.Controls.Add(Me.CmdPreview)
        Me.GrpImport.Controls.Add(Me.CmdOptOut)
        Me.GrpImport.Controls.Add(Me.CbxXLSWrokSheet)
        Me.GrpImport.Controls.Add(Me.GrpOption)
        Me.GrpImport.Controls.Add(Me.ChkSynAllMailList)
        Me.GrpImport.Controls.Add(Me.RadDelim)
        Me.GrpImport.Location = New System.Drawing.Point(16, 8)
        Me.GrpImport.Name = "GrpImport"
        Me.GrpImport.Size = New System.Drawing.Size(680, 310)
        Me.GrpImport.TabIndex = 0
        Me.GrpImport.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GrpImport, True)
        '
        'LblExcelWorkSheet
        '
        Me.LblExcelWorkSheet.Location = New System.Drawing.Point(160, 88)
        Me.LblExcelWorkSheet.Name = "LblExcelWorkSheet"
        Me.LblExcelWorkSheet.Size = New System.Drawing.Size(63, 20)
        Me.LblExcelWorkSheet.TabIndex = 23
        Me.LblExcelWorkSheet.Text = "WorkSheet"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblExcelWorkSheet, True)
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(592, 272)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(75, 27)
        Me.CmdCancel.TabIndex = 10
        Me.CmdCancel.Text = "Cancel"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdCancel, True)
        '
        'RadTAB
        '
        Me.RadTAB.Location = New System.Drawing.Point(24, 128)
        Me.RadTAB.Name = "RadTAB"
        Me.RadTAB.Size = New System.Drawing.Size(104, 25)
        Me.RadTAB.TabIndex = 2
        Me.RadTAB.Text = "Tab Seperate"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadTAB, True)
        '
        'RadExcel
        '
        Me.RadExcel.Checked = True
        Me.RadExcel.Location = New System.Drawing.Point(24, 56)
        Me.RadExcel.Name = "RadExcel"
        Me.RadExcel.TabIndex = 0
        Me.RadExcel.TabStop = True
        Me.RadExcel.Text = "MS Excel"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadExcel, True)
        '
        'LblFileFormat
        '
        Me.LblFileFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFileFormat.Location = New System.Drawing.Point(24, 29)
        Me.LblFileFormat.Name = "LblFileFormat"
        Me.LblFileFormat.Size = New System.Drawing.Size(168, 23)
        Me.LblFileFormat.TabIndex = 2
        Me.LblFileFormat.Text = "File Format"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblFileFormat, True)
        '
        'LblPath
        '
        Me.LblPath.Location = New System.Drawing.Point(160, 64)
        Me.LblPath.Name = "LblPath"
        Me.LblPath.Size = New System.Drawing.Size(66, 20)
        Me.LblPath.TabIndex = 3
        Me.LblPath.Text = "Path"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.LblPath, True)
        '
        'RadCSV
        '
        Me.RadCSV.Location = New System.Drawing.Point(24, 96)
        Me.RadCSV.Name = "RadCSV"
        Me.RadCSV.Size = New System.Drawing.Size(104, 18)
        Me.RadCSV.TabIndex = 1
        Me.RadCSV.Text = "CSV"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadCSV, True)
        '
        'CmdOpen
        '
        Me.CmdOpen.Location = New System.Drawing.Point(568, 56)
        Me.CmdOpen.Name = "CmdOpen"
        Me.CmdOpen.Size = New System.Drawing.Size(30, 23)
        Me.CmdOpen.TabIndex = 6
        Me.CmdOpen.Text = "..."
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdOpen, True)
        '
        'TxtFilePath
        '
        Me.TxtFilePath.Location = New System.Drawing.Point(232, 56)
        Me.TxtFilePath.Name = "TxtFilePath"
        Me.TxtFilePath.Size = New System.Drawing.Size(328, 22)
        Me.TxtFilePath.TabIndex = 5
        Me.TxtFilePath.Text = ""
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtFilePath, True)
        '
        'TxtDelimiter
        '
        Me.TxtDelimiter.Enabled = False
        Me.TxtDelimiter.Location = New System.Drawing.Point(104, 160)
        Me.TxtDelimiter.MaxLength = 1
        Me.TxtDelimiter.Name = "TxtDelimiter"
        Me.TxtDelimiter.Size = New System.Drawing.Size(16, 22)
        Me.TxtDelimiter.TabIndex = 4
        Me.TxtDelimiter.Text = ""
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.TxtDelimiter, True)
        '
        'CmdPreview
        '
        Me.CmdPreview.Location = New System.Drawing.Point(432, 272)
        Me.CmdPreview.Name = "CmdPreview"
        Me.CmdPreview.Size = New System.Drawing.Size(144, 27)
        Me.CmdPreview.TabIndex = 9
        Me.CmdPreview.Text = "Import for Preview"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdPreview, True)
        '
        'CmdOptOut
        '
        Me.CmdOptOut.Location = New System.Drawing.Point(432, 272)
        Me.CmdOptOut.Name = "CmdOptOut"
        Me.CmdOptOut.Size = New System.Drawing.Size(144, 27)
        Me.CmdOptOut.TabIndex = 17
        Me.CmdOptOut.Text = "Import OptOut"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.CmdOptOut, True)
        '
        'CbxXLSWrokSheet
        '
        Me.CbxXLSWrokSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxXLSWrokSheet.Location = New System.Drawing.Point(232, 88)
        Me.CbxXLSWrokSheet.Name = "CbxXLSWrokSheet"
        Me.CbxXLSWrokSheet.Size = New System.Drawing.Size(328, 20)
        Me.CbxXLSWrokSheet.TabIndex = 7
        '
        'GrpOption
        '
        Me.GrpOption.Controls.Add(Me.RadOverwrite)
        Me.GrpOption.Controls.Add(Me.RadAppend)
        Me.GrpOption.Controls.Add(Me.GrpAppend)
        Me.GrpOption.Location = New System.Drawing.Point(160, 112)
        Me.GrpOption.Name = "GrpOption"
        Me.GrpOption.Size = New System.Drawing.Size(506, 147)
        Me.GrpOption.TabIndex = 27
        Me.GrpOption.TabStop = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GrpOption, True)
        '
        'RadOverwrite
        '
        Me.RadOverwrite.Location = New System.Drawing.Point(16, 16)
        Me.RadOverwrite.Name = "RadOverwrite"
        Me.RadOverwrite.Size = New System.Drawing.Size(163, 24)
        Me.RadOverwrite.TabIndex = 25
        Me.RadOverwrite.Text = "Overwrite existing mail list"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadOverwrite, True)
        '
        'RadAppend
        '
        Me.RadAppend.Location = New System.Drawing.Point(190, 16)
        Me.RadAppend.Name = "RadAppend"
        Me.RadAppend.Size = New System.Drawing.Size(182, 24)
        Me.RadAppend.TabIndex = 26
        Me.RadAppend.Text = "Append to existing mail list"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadAppend, True)
        '
        'GrpAppend
        '
        Me.GrpAppend.Controls.Add(Me.RadAppendReplace)
        Me.GrpAppend.Controls.Add(Me.RadAppendIgnoreDup)
        Me.GrpAppend.Controls.Add(Me.RadAppendAllowDup)
        Me.GrpAppend.Location = New System.Drawing.Point(188, 40)
        Me.GrpAppend.Name = "GrpAppend"
        Me.GrpAppend.Size = New System.Drawing.Size(312, 96)
        Me.GrpAppend.TabIndex = 25
        Me.GrpAppend.TabStop = False
        Me.GrpAppend.Text = "Duplicate Email Handling Method"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.GrpAppend, True)
        '
        'RadAppendReplace
        '
        Me.RadAppendReplace.Location = New System.Drawing.Point(21, 56)
        Me.RadAppendReplace.Name = "RadAppendReplace"
        Me.RadAppendReplace.Size = New System.Drawing.Size(285, 24)
        Me.RadAppendReplace.TabIndex = 28
        Me.RadAppendReplace.Text = "Replace by import data"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadAppendReplace, True)
        '
        'RadAppendIgnoreDup
        '
        Me.RadAppendIgnoreDup.Location = New System.Drawing.Point(21, 24)
        Me.RadAppendIgnoreDup.Name = "RadAppendIgnoreDup"
        Me.RadAppendIgnoreDup.Size = New System.Drawing.Size(286, 24)
        Me.RadAppendIgnoreDup.TabIndex = 27
        Me.RadAppendIgnoreDup.Text = "Ignore Duplicate Email"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadAppendIgnoreDup, True)
        '
        'RadAppendAllowDup
        '
        Me.RadAppendAllowDup.Location = New System.Drawing.Point(21, 24)
        Me.RadAppendAllowDup.Name = "RadAppendAllowDup"
        Me.RadAppendAllowDup.Size = New System.Drawing.Size(288, 24)
        Me.RadAppendAllowDup.TabIndex = 26
        Me.RadAppendAllowDup.Text = "Allow Duplicate Email"
        Me.RadAppendAllowDup.Visible = False
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadAppendAllowDup, True)
        '
        'RadDelim
        '
        Me.RadDelim.Location = New System.Drawing.Point(24, 160)
        Me.RadDelim.Name = "RadDelim"
        Me.RadDelim.Size = New System.Drawing.Size(104, 23)
        Me.RadDelim.TabIndex = 3
        Me.RadDelim.Text = "Delimiter"
        Me.XPVisualStyleProvider.SetVisualStyleSupport(Me.RadDelim, True)
        '
        'ImportFileForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.ClientSize = New System.Drawing.Size(712, 334)
        Me.Controls.Add(Me.GrpImport)
        Me.Controls.Add(Me.GrpPreview)
        Me.Font = New System.Drawing.Font("PMingLiU", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportFileForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import File"
        Me.GrpPreview.ResumeLayout(False)
        CType(Me.dgPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpImport.ResumeLayout(False)
        Me.GrpOption.ResumeLayout(False)
        Me.GrpAppend.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' LoadLabel runs first because the title it sets depends on m_isOptOut. Opt-out mode hides the
    ''' overwrite/append options, forces the sync checkbox on and shows the opt-out button instead
    ''' of the preview button. Mail mode starts with Overwrite selected and the duplicate-handling
    ''' group disabled.
    ''' </summary>
    Private Sub ImportFileForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadLabel()
            SetControlMaxLength()
            DisableExcelGrpWorkSheet()

            If m_isOptOut Then
                ChkSynAllMailList.Visible = True
                GrpOption.Visible = False
                ChkSynAllMailList.Checked = True
                CmdOptOut.Visible = True
                CmdPreview.Visible = False
            Else
                GrpAppend.Enabled = False

                EnableAppendOption(False)

                ChkSynAllMailList.Visible = False
                GrpOption.Visible = True
                CmdOptOut.Visible = False
                CmdPreview.Visible = True
            End If
        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passing True selects Append and enables the duplicate-handling choices, while False selects
    ''' Overwrite. If no duplicate option is checked yet, IgnoreDup is chosen, so a later Append
    ''' always has a selected mode. AllowDup is hidden and sits where IgnoreDup is.
    ''' </summary>
    Private Sub EnableAppendOption(ByVal status As Boolean)
        RadOverwrite.Checked = Not status
        RadAppend.Checked = status
        GrpAppend.Enabled = status

        If Not (RadAppendAllowDup.Checked Or RadAppendIgnoreDup.Checked Or RadAppendReplace.Checked) Then
            RadAppendIgnoreDup.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Strings come from the MenuLabel resources in MainForm's assembly, and the current culture
    ''' picks the language.
    ''' </summary>
    Private Sub LoadHeaderText()
        Dim menuLabel As New ResourceManager("MELRANIX.WinsForm.MenuLabel", GetType(MainForm).Assembly)

        If m_isOptOut Then
            Me.Text = menuLabel.GetString("MenuImportOptOut")
        Else
            Me.Text = menuLabel.GetString("MenuImportMail")
        End If

    End Sub

    ''' <summary>
    ''' The worksheet picker is shown only for Excel. The designer checks RadExcel by default, so it
    ''' starts out visible.
    ''' </summary>
    Private Sub DisableExcelGrpWorkSheet()
        If RadExcel.Checked = True Then
            LblExcelWorkSheet.Visible = True
            CbxXLSWrokSheet.Visible = True
        Else
            LblExcelWorkSheet.Visible = False
            CbxXLSWrokSheet.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' If the Excel check fails, the Excel option is disabled and CSV is selected, so a valid
    ''' format stays chosen.
    ''' </summary>
    Private Sub DisableExcel4NotExist()
        Dim verifyMSApp As New Infrastructure.VerifyMSApplicationExist
        If Not verifyMSApp.IsExcelExistWithVersion10() Then
            RadExcel.Enabled = False
            RadCSV.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' This replaces the designer's MaxLength of 1 with the shared constant.
    ''' </summary>
    Private Sub SetControlMaxLength()
        TxtDelimiter.MaxLength = Infrastructure.InfConstant.LENGTH_DELIMITER
    End Sub

    ''' <summary>Set Lable Text</summary>
    Private Sub LoadLabel()
        LoadHeaderText()
        LblFileFormat.Text = m_CommonLabel.GetString("LblFileFormat")
        LblPath.Text = m_CommonLabel.GetString("LblPath")
        CmdOpen.Text = m_CommonLabel.GetString("CmdOpen")
        CmdImportFileExit.Text = m_CommonLabel.GetString("CmdExit")
        CmdImportFileOK.Text = m_CommonLabel.GetString("CmdImportFileOK")
        CmdPreview.Text = m_CommonLabel.GetString("CmdImportPreview")
        ChkSynAllMailList.Text = m_MainFormLabel.GetString("LblSynAllMailList")
        RadAppend.Text = m_MainFormLabel.GetString("LblAppend")
        RadCSV.Text = m_CommonLabel.GetString("RadCSV")
        RadTAB.Text = m_CommonLabel.GetString("RadTAB")
        RadDelim.Text = m_CommonLabel.GetString("RadDelim")
        CmdCancel.Text = m_CommonLabel.GetString("LblCancel")
        CmdBack.Text = m_CommonLabel.GetString("CmdBack")
        CmdOptOut.Text = m_MainFormLabel.GetString("CmdImportOptOut")
        LblEmail.Text = m_MainFormLabel.GetString("LblStandForEmail")
        LblUserName.Text = m_MainFormLabel.GetString("LblStandForUserName")
        LblExcelWorkSheet.Text = m_MainFormLabel.GetString("LblExcelWorkSheet")
        LblCharSet.Text = m_CommonLabel.GetString("LblCharSet")
        RadOverwrite.Text = m_MainFormLabel.GetString("RadOverwrite")
        RadAppend.Text = m_MainFormLabel.GetString("RadAppend")
        RadAppendReplace.Text = m_MainFormLabel.GetString("RadAppendReplace")
        RadAppendIgnoreDup.Text = m_MainFormLabel.GetString("RadAppendIgnoreDup")
        RadAppendAllowDup.Text = m_MainFormLabel.GetString("RadAppendAllowDup")
        GrpAppend.Text = m_MainFormLabel.GetString("GrpAppend")

    End Sub

    ''' <summary>
    ''' If the dialog is cancelled, the path is left unchanged. Worksheets are requested only for
    ''' Excel, because the text formats have no sheets.
    ''' </summary>
    Private Sub CmdOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOpen.Click
        Try
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                TxtFilePath.Text = OpenFileDialog1.FileName
                If RadExcel.Checked = True Then
                    GetWorkSheetsFromADO()
                End If
            End If
        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try

    End Sub

    Private Sub CmdImportFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdImportFileExit.Click
        Try
            ' The file dialog is disposed before the form closes.
            OpenFileDialog1.Dispose()
            Me.Close()
        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

End Class
End Namespace
