Imports System.Reflection
Imports System.Resources
Imports Infrastructure
Imports Infrastructure.Application
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message

Namespace Main
    Partial Public Class MainForm
        Inherits MELRANIX.WinsForm.Base.BaseForm
        Implements MELRANIX.WinsForm.Common.ISearchListParent, Infrastructure.Application.ICallableApplication

#Region "Declare"
        Private dSentDate As String
        Private dSentTime As String
        Private dSentDateTime As String
        Private dMailMerge As String
        Private dOptOutLink As String
        Private m_MenuLabel As ResourceManager

        ''' <summary>
        ''' True while a campaign is being sent: the tray menu then offers only Show.
        ''' </summary>
        Public m_timerChecker As Boolean
        Public m_progress As ProgressWindow
        ''' <summary>
        ''' The screen layout (1 to 3) that the resize button steps through.
        ''' </summary>
        Private m_IntShowStatus As Integer
#End Region

        ''' <summary>
        ''' Built by the dispatcher (or by a test) with the session whose licence flags it shows.
        ''' </summary>
        Public Sub New(ByVal callerForm As DispatcherForm, ByVal session As MELRANIXSession)
            MyBase.New(session)

            'Turn on XP Visual Style
            Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            m_CallerForm = callerForm
            m_MainFormLabel = New ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MainForm).Assembly)
            m_MenuLabel = New ResourceManager("MELRANIX.WinsForm.MenuLabel", GetType(MainForm).Assembly)
            m_frmCampaignHeaderForm = New CampaignHeaderForm(session)
            m_CampaignDtlHeaderRO = New CampaignDtlRO
            ' The first opening shows the empty page, not the campaign header dialog.
            m_firstTimeOpen = True
        End Sub

#Region "Labels and language"
        ''' <summary>
        ''' Captions in the current interface language: the grid and mail-merge words, the default
        ''' custom field names, the menus (MenuLabel, by field name), the page's controls and
        ''' toolbar tips (MainLabel, by name). A name the resources lack keeps its designer text.
        ''' </summary>
        Protected Overrides Sub InitLabels()
            dEmail = m_MainFormLabel.GetString("dEmail")
            dStatus = m_MainFormLabel.GetString("dStatus")
            desc = m_MainFormLabel.GetString("desc")
            dSent = m_MainFormLabel.GetString("dSent")
            dNotSent = m_MainFormLabel.GetString("dNotSent")
            dError = m_MainFormLabel.GetString("dError")
            dIgnore = m_MainFormLabel.GetString("dIgnore")
            dSubscribed = m_MainFormLabel.GetString("dSubscribed")
            dUserName = m_MainFormLabel.GetString("dUserName")
            dMarkDead = m_MainFormLabel.GetString("dMarkDead")
            dSentDate = m_MainFormLabel.GetString("dSentDate")
            dSentTime = m_MainFormLabel.GetString("dSentTime")
            dSentDateTime = m_MainFormLabel.GetString("dSentDateTime")
            dMailMerge = m_MainFormLabel.GetString("dMailMerge")
            dOptOutLink = m_MainFormLabel.GetString("dOptOutLink")

            For i As Integer = 1 To 30
                Me.GetType().GetField("m_lblCustomer" & i, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Me, m_MainFormLabel.GetString("LblCustom" & i))
            Next

            ShowEmptyPageTitle()
            For Each prop As PropertyInfo In GetType(MainForm).GetProperties(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                Dim caption As String
                If prop.PropertyType Is GetType(MenuItem) Then
                    caption = m_MenuLabel.GetString(prop.Name)
                    If caption IsNot Nothing Then CType(prop.GetValue(Me, Nothing), MenuItem).Text = caption
                ElseIf prop.PropertyType Is GetType(ToolBarButton) Then
                    caption = m_MainFormLabel.GetString(prop.Name)
                    If caption IsNot Nothing Then CType(prop.GetValue(Me, Nothing), ToolBarButton).ToolTipText = caption
                End If
            Next
            SetControlCaptions(Me)
        End Sub

        ''' <summary>
        ''' The window title of a page with no campaign: the system name and the copy's version.
        ''' </summary>
        Private Sub ShowEmptyPageTitle()
            Me.Text = m_CommonLabel.GetString("LblSystemName") & " " & IIf(IsTrailVerson, m_CommonLabel.GetString("LblTrialVersion"), IIf(IsSponsorVerson, m_CommonLabel.GetString("LblSponsorVersion"), ""))
        End Sub

        Private Sub SetControlCaptions(ByVal parent As Control)
            For Each ctrl As Control In parent.Controls
                Dim caption As String = m_MainFormLabel.GetString(ctrl.Name)
                If caption IsNot Nothing Then ctrl.Text = caption
                SetControlCaptions(ctrl)
            Next
        End Sub

        ''' <summary>
        ''' Switches the interface to the culture (en-US, zh-TW or zh-CN), keeps it in the registry
        ''' for the next start, and renews every caption, the grid headers and the editor's
        ''' language.
        ''' </summary>
        Public Sub ChangeInterfaceLanguage(ByVal langCode As String)
            Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(langCode)
            Try
                Resource.ConfigManager.SetRegConfig("Lang Code", langCode)
            Catch ex As Exception
                ' A registry that cannot be written keeps the language for this run only.
            End Try
            ' Custom headers still equal to the old language's defaults take the new defaults.
            LoadDefaultGridHeaderName()
            InitLabels()
            InitDataGrid(LoadDefaultGridHeaderName())
            DisplayMailMergeMenu()
            HtmlEditorControl.ChangeLangCode(langCode)
        End Sub

        Private Sub MenuLangEN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuLangEN.Click
            ChangeInterfaceLanguage("en-US")
        End Sub

        Private Sub MenuLangCHT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuLangCHT.Click
            ChangeInterfaceLanguage("zh-TW")
        End Sub

        Private Sub SetControlMaxLength()
            TxtSubject.MaxLength = 255
        End Sub

        ''' <summary>
        ''' The menu image list holds one image for each item of the File, Import/Export and
        ''' Campaign menus, in their order.
        ''' </summary>
        Private Sub LoadMenuIconImage()
            Dim menuItems() As MenuItem = {MenuNewCampaign, MenuLoadCampaign, MenuSaveCampaign, MenuSaveAs, MenuRemoveCampaign, MenuExit, _
                MenuImportMail, MenuExportMail, MenuExportMailTemp, MenuImportOptOut, MenuExportOptOut, MenuExportOptOutTemp, MenuRename, _
                MenuProperty, MenuSubjectMailMerge, MenuContentMailMerge, MenuSend, MenuResetAllToNotSent, MenuResetSentToNotSent, _
                MenuResetErrorToNotSent, MenuResetIgnoreToNotSent}
            For i As Integer = 0 To Math.Min(menuItems.Length, MenuImageList.Images.Count) - 1
                MenuExtender.SetImageIndex(menuItems(i), i)
            Next
        End Sub
#End Region

#Region "Toolbar"
        ''' <summary>
        ''' Runs the job of the toolbar button at btnIndex (separators do nothing). A trial copy
        ''' gets no export, as its export menus are disabled.
        ''' </summary>
        Private Sub FunctionCmd(ByVal btnIndex As Integer)
            Select Case btnIndex
                Case InfConstant.TB_CMD_IDX_NEW
                    NewCampaginForm(True)
                Case InfConstant.TB_CMD_IDX_OPEN
                    LoadCampaign()
                Case InfConstant.TB_CMD_IDX_SAVE
                    DoSaveEditAction()
                Case InfConstant.TB_CMD_IDX_SEND
                    SendEmail()
                Case InfConstant.TB_CMD_IDX_SYN_MAIL_LIST_SUBSCRIPTION_STATUS
                    SynMailListSubscriptionStatus()
                Case InfConstant.TB_CMD_IDX_IMPORT_MAIL_LIST
                    ShowImportExportFrm(New ImportFileForm(MELRANIXSession))
                Case InfConstant.TB_CMD_IDX_EXPORT_MAIL_LIST, InfConstant.TB_CMD_IDX_EXPORT_MAIL_LIST_TEMPLATE
                    If Not IsTrailVerson Then
                        Dim v_exportFileForm As New ExportFileForm(MELRANIXSession)
                        v_exportFileForm.m_isWhichTmpl = IIf(btnIndex = InfConstant.TB_CMD_IDX_EXPORT_MAIL_LIST, "", "ExportTemplate")
                        ShowImportExportFrm(v_exportFileForm)
                    End If
                Case InfConstant.TB_CMD_IDX_RENAME_FORM
                    ShowRenameForm()
                Case InfConstant.TB_CMD_IDX_CONFIGURATION
                    OpenMailConfigTabPage(InfConstant.TAB_CMD_IDX_SMTP)
                Case InfConstant.TB_CMD_IDX_BOUNCE_MANAGEMENT
                    BounceManagement()
                Case InfConstant.TB_CMD_IDX_OPTOUTEMAILLIST
                    OptOutEmailList()
                Case InfConstant.TB_CMD_IDX_RESIZE
                    ScreenObjResize()
            End Select
        End Sub
#End Region

#Region "Interfaces"
        Public Function Launch(ByVal params As Resource.ParameterList, ByVal mode As AppAccessMode) As Boolean Implements ICallableApplication.Launch
            Me.Show()
            Return True
        End Function

        ''' <summary>
        ''' A campaign search hands back the chosen campaign id, which is then loaded.
        ''' </summary>
        Public Sub SearchResultReturnAction(ByVal sender As Object, ByVal callerID As String) Implements ISearchListParent.SearchResultReturnAction
            TxtCampaignID.Text = Formatter.ReplaceNullString(CType(sender, CampaignSearchListForm).SelectedCampaignID)
            DoEnquiryQueryAction()
        End Sub
#End Region

#Region "Totals"
        Private Sub ShowTotalCount(ByVal totalCount As Integer, ByVal subscribedCount As Integer, ByVal hardBounceCount As Integer)
            LblTotRecipient.Text = totalCount.ToString
            LblTotalSubscribed.Text = subscribedCount.ToString
            LblTotalHardBounce.Text = hardBounceCount.ToString
        End Sub

        Private Function EnableMailMerge() As Boolean
            Return ChkEnableMailMerge.Checked
        End Function
#End Region

    End Class
End Namespace
