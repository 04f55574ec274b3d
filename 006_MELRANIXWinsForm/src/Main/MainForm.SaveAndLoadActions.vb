' Handles the main form's save, save-as, campaign lookup and default-setup actions, plus menu
' handlers that open export and test-send dialogs. A lookup reads the campaign, its header row,
' its content rows and its attachments through one CampaignHandler, then hands them to LoadDetail,
' which fills this form and the separate campaign header form. Saves go through SaveValidation and
' SaveRecords, then reload the saved campaign through LoadDetail so the screen shows the stored
' state. LoadDefaultSettings must run first: it resets the tracked grid cell, loads the opt-out
' list and builds the mail-merge menu.
#Region " Imports "

Imports System.IO
Imports Infrastructure
Imports Infrastructure.Data
Imports Infrastructure.GUI
Imports Infrastructure.Application
Imports Infrastructure.Web.UI
Imports UIUtility = Infrastructure.GUI.UIUtility
Imports MELRANIX.App
Imports MELRANIX.WinsForm.Common.Config
Imports MELRANIX.WinsForm.Common.ApplicationHandler
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message
Imports MELRANIX.App.Campaign
Imports MELRANIX.App.Campaign.Handler
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.App.OptOut.Handler
Imports MELRANIX.WinsForm.Common.Message.MessageHelper
Imports MELRANIX.WinsForm.Common.CodeMapper
Imports MELRANIX.WinsForm.Common.Validator
Imports MELRANIX.App.BounceHandling.Entity
Imports MELRANIX.App.BounceHandling.Handler

#End Region 'Imports

Namespace Main
    Partial Public Class MainForm
#Region "declare"
        Inherits MELRANIX.WinsForm.Base.BaseForm
        Implements MELRANIX.WinsForm.Common.ISearchListParent
        Implements Infrastructure.Application.ICallableApplication

        ''' <summary>
        ''' Opt-out list read by GetOptOutList when defaults are loaded.
        ''' </summary>
        Public m_mainOptOutTO As OptOutTO
        ''' <summary>
        ''' After a lookup this holds the content rows, not the header query's result, because the
        ''' second FindDtlByField call replaces it.
        ''' </summary>
        Protected m_CampaignDtlTO As CampaignDtlTO
        Protected m_AttachmentTO As AttachmentTO
        ''' <summary>
        ''' Campaign being edited; after SaveRecords its FLD_CAMPAIGN_ID is copied into
        ''' TxtCampaignID.
        ''' </summary>
        Public m_CampaignRO As CampaignRO

        ''' <summary>
        ''' Grid cell position that LoadDefaultSettings resets to -1 in both coordinates, along with
        ''' okToValidate set to True.
        ''' </summary>
        Private newCurrentRow As Integer
        Private newCurrentCol As Integer
        Private okToValidate As Boolean
        ''' <summary>
        ''' Holds the header fields (name, sender, reply-to, bounce and opt-out options); LoadDetail
        ''' writes into it, and a failed header check reopens it.
        ''' </summary>
        Private m_frmCampaignHeaderForm As CampaignHeaderForm

        Friend WithEvents RadPlain As System.Windows.Forms.RadioButton
        Friend WithEvents RadHTML As System.Windows.Forms.RadioButton
        Friend WithEvents TxtSubject As System.Windows.Forms.TextBox
        ''' <summary>
        ''' Hidden key box; DoEnquiryQueryAction looks the campaign up by its text.
        ''' </summary>
        Friend WithEvents TxtCampaignID As System.Windows.Forms.TextBox
        Friend WithEvents ChkEnableMailMerge As System.Windows.Forms.CheckBox
        Friend WithEvents MailMergeContextMenu As System.Windows.Forms.ContextMenu

#End Region

        ''' <summary>
        ''' The mode string set on the export dialog picks which export it performs; the three
        ''' export menus differ only in that string.
        ''' </summary>
        Private Sub MenuExportOptOutTemp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExportOptOutTemp.Click
            Dim v_exportFileForm As New ExportFileForm(MELRANIXSession)
            v_exportFileForm.m_isWhichTmpl = "ExportOptOutTemplate"
            ShowImportExportFrm(v_exportFileForm)
        End Sub

        Private Sub MenuExportOptOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExportOptOut.Click
            Dim v_exportFileForm As New ExportFileForm(MELRANIXSession)
            v_exportFileForm.m_isWhichTmpl = "ExportOptOut"
            ShowImportExportFrm(v_exportFileForm)
        End Sub

        Private Sub MenuExportMailTemp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExportMailTemp.Click
            Dim v_exportFileForm As New ExportFileForm(MELRANIXSession)
            v_exportFileForm.m_isWhichTmpl = "ExportTemplate"
            ShowImportExportFrm(v_exportFileForm)
        End Sub

        Private Sub CmdSendTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdSendTest.Click
            ' Gives the dialog a reference to this form, waits for it to close, then returns focus
            ' to the HTML editor.
            Dim v_SendTestEmailForm As New SendTestEmailForm(MELRANIXSession)
            v_SendTestEmailForm.m_objform = Me
            v_SendTestEmailForm.ShowDialog()
            HtmlEditorControl.Focus()
        End Sub

        ''' <summary>
        ''' Returns False, the default Boolean, when the user declines either confirmation, and also
        ''' when validation fails.
        ''' </summary>
        Protected Function DoSaveEditAction() As Boolean
            Dim v_messageList As New MessageList
            Dim v_messagetext As String = ""
            Dim i As Integer
            ' A count of 3 or more means at least one attachment was listed between the header and
            ' trailer lines, so the user is asked whether to save anyway.
            If ValidateAttachmentsPath(v_messageList, True) >= 3 Then
                For i = 0 To v_messageList.Count - 1
                    v_messagetext += v_messageList.GetMessage(i) + Chr(13) + Chr(10)
                Next
                If MessageHelper.ConfirmMsg(v_messagetext, System.Windows.Forms.MessageBoxButtons.YesNo) = MsgBoxResult.No Then
                    Exit Function
                End If
            End If

            ' Pending grid edits are committed first so the row count and the validation both see
            ' the latest data.
            UIUtility.ApplyDataGridChanges(dgEmail)
            ' When IsTrailVerson is set and there are more than 200 contact rows, the user must
            ' confirm before saving; answering No stops the save.
            If IsTrailVerson And dtEmail.Rows.Count > 200 Then
                Dim v_msgtype As Integer
                v_msgtype = MessageHelper.ConfirmMsg(String.Format(MessageHelper.GetMessageText(MessageEnum.CampaignContact), 200), System.Windows.Forms.MessageBoxButtons.YesNo)
                If v_msgtype = Windows.Forms.DialogResult.No Then
                    Exit Function
                End If
            End If

            If SaveValidation() Then
                SaveRecords()

                TxtCampaignID.Text = m_CampaignRO.FLD_CAMPAIGN_ID
                ' Reloads with the attachment question included, so the missing-file check runs
                ' again on the reloaded list.
                LoadDetail(m_CampaignRO, m_CampaignDtlHeaderRO, m_CampaignDtlTO, m_AttachmentTO, True)
                MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Info, MessageHelper.GetMessageText(MessageEnum.InfoSaveSuccess))
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Unlike DoSaveEditAction, this skips the missing-attachment check. v_msgtype stays 0
        ''' unless the over-200-row prompt is shown, so that path proceeds only on Yes.
        ''' </summary>
        Protected Function DoSaveAsEditAction() As Boolean
            UIUtility.ApplyDataGridChanges(dgEmail)
            Dim v_msgtype As Integer
            Dim v_addContactCampaign As Boolean = False
            If IsTrailVerson And dtEmail.Rows.Count > 200 Then
                v_msgtype = MessageHelper.ConfirmMsg(String.Format(MessageHelper.GetMessageText(MessageEnum.CampaignContact), 200), System.Windows.Forms.MessageBoxButtons.YesNo)
            Else
                v_addContactCampaign = True
            End If

            If v_msgtype = Windows.Forms.DialogResult.Yes Or v_addContactCampaign Then

                If SaveValidation() Then
                    SaveRecords()
                    TxtCampaignID.Text = m_CampaignRO.FLD_CAMPAIGN_ID
                    LoadDetail(m_CampaignRO, m_CampaignDtlHeaderRO, m_CampaignDtlTO, m_AttachmentTO, True)
                    MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Info, MessageHelper.GetMessageText(MessageEnum.InfoSaveSuccess))
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' Returns True and fills the form when the campaign ID in TxtCampaignID exists; otherwise
        ''' it warns and returns False.
        ''' </summary>
        Protected Function DoEnquiryQueryAction() As Boolean
            'to open a task pool
            Dim v_campaignHandler As New CampaignHandler(m_MELRANIXSession)
            'to open a record object
            m_CampaignRO = New CampaignRO
            'to put the value into the record object
            m_CampaignRO.FLD_CAMPAIGN_ID = TxtCampaignID.Text
            'to read the record
            m_CampaignRO = v_campaignHandler.FindByPK(m_CampaignRO)
            ' On the first lookup the main page is switched on whether or not the record is found.
            If Me.m_firstTimeOpen Then
                EnableMainPage(True)
            End If
            If Not m_CampaignRO Is Nothing Then
                'Open Record Object
                Dim v_campaignDtlRO As New CampaignDtlRO
                Dim v_attachmentRO As New AttachmentRO
                'to put the value into the record object
                v_campaignDtlRO.TableName = CStr(v_campaignHandler.GetTableName(m_CampaignRO.FLD_CAMPAIGN_ID.ToString))
                v_campaignDtlRO.FLD_LIST_TYPE = InfConstant.STR_LIST_TYPE_HEADER
                m_CampaignDtlTO = v_campaignHandler.FindDtlByField(v_campaignDtlRO)
                If Not m_CampaignDtlTO Is Nothing Then
                    ' The first header record is taken as the column header row, and its field
                    ' values are replaced from the form's d-prefixed members. If no header set is
                    ' returned, m_CampaignDtlHeaderRO keeps its previous value.
                    m_CampaignDtlHeaderRO = m_CampaignDtlTO.ActiveRecord(0)
                    m_CampaignDtlHeaderRO.FLD_SUBSCRIBE = dSubscribed
                    m_CampaignDtlHeaderRO.FLD_DEAD_EMAIL = dMarkDead
                    m_CampaignDtlHeaderRO.FLD_USER_NAME = dUserName
                    m_CampaignDtlHeaderRO.FLD_STATUS = dStatus
                    m_CampaignDtlHeaderRO.FLD_EMAIL = dEmail
                End If
                v_campaignDtlRO.FLD_LIST_TYPE = InfConstant.STR_LIST_TYPE_CONTENT
                m_CampaignDtlTO = v_campaignHandler.FindDtlByField(v_campaignDtlRO)

                v_attachmentRO.FLD_CAMPAIGN_ID = m_CampaignRO.FLD_CAMPAIGN_ID
                m_AttachmentTO = v_campaignHandler.FindAttachmentByField(v_attachmentRO)

                'to finish the task pool
                v_campaignHandler.Remove()
                ' The handler is removed before LoadDetail, which gets False so the attachment
                ' warning is shown without the save question.
                LoadDetail(m_CampaignRO, m_CampaignDtlHeaderRO, m_CampaignDtlTO, m_AttachmentTO, False)

                Return True
            Else
                v_campaignHandler.Remove()
                MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Warning, MessageHelper.GetMessageText(MessageEnum.WarningNoRecordFound))
                Return False
            End If
        End Function


        ''' <summary>
        ''' Rebuilds msgList from scratch (ByRef, so the caller's list is replaced) and returns its
        ''' count. The header and trailer lines are always added, so 2 means nothing is missing; for
        ''' example, two missing files give 4.
        ''' </summary>
        Private Function ValidateAttachmentsPath(ByRef msgList As MELRANIX.WinsForm.Common.Message.MessageList, ByVal isNeedAttachmentQuestion As Boolean) As Integer
            Dim v_index As Integer
            msgList = New MELRANIX.WinsForm.Common.Message.MessageList
            msgList.AddMessage(MessageHelper.GetMessageText(MessageEnum.ValidationAttachmentPath) + Chr(13) + Chr(10))
            For v_index = 0 To LVAttachment.Items.Count - 1
                If Not File.Exists(CType(LVAttachment.Items.Item(v_index).Tag, String)) Then
                    ' Missing files are not reported when the item text starts with "[@", or when
                    ' the text is longer than 6 characters and has "]" followed by exactly six
                    ' more characters. For a 10-character text, Mid looks at position 4.
                    If Not (Mid(Me.LVAttachment.Items.Item(v_index).Text, 1, 2) = "[@") And Not (Me.LVAttachment.Items.Item(v_index).Text.Length > 6 AndAlso Mid(Me.LVAttachment.Items.Item(v_index).Text, Me.LVAttachment.Items.Item(v_index).Text.Length - 6, 1) = "]") Then
                        msgList.AddMessage("-" + Me.LVAttachment.Items.Item(v_index).Text)
                    End If
                End If
            Next
            ' The trailer carries the confirmation question only when isNeedAttachmentQuestion is
            ' True; otherwise it is a line break only.
            msgList.AddMessage(Chr(13) + Chr(10) + IIf(isNeedAttachmentQuestion, MessageHelper.GetMessageText(MessageEnum.ConfirmationAttachmentPath), ""))

            Return msgList.Count
        End Function

        ''' <summary>
        ''' Clears and repopulates this form and the header form from the given records, then
        ''' rebuilds the email grid and totals. Callers must pass a non-null attachment set, because
        ''' its count is read directly.
        ''' </summary>
        Protected Sub LoadDetail(ByVal v_CampaignRO As CampaignRO, ByVal v_CampaignDtlHeaderRO As CampaignDtlRO, ByVal v_CampaignDtlTO As CampaignDtlTO, ByVal v_AttachmentTO As AttachmentTO, ByVal isNeedAttachmentQuestion As Boolean)
            Dim v_count As Long
            Dim v_message As String
            ' Items are removed one at a time from the front until the attachment list is empty.
            While LVAttachment.Items.Count > 0
                LVAttachment.Items.RemoveAt(0)
            End While
            'populate data from record object to user form
            InitGridRow()
            SetSaveAsEnable(True)
            SetRemoveCampaignEnable(True)
            ' The title is the system name, the campaign name, and then the trial label if
            ' IsTrailVerson is set, else the sponsor label if IsSponsorVerson is set, else
            ' nothing.
            Me.Text = m_CommonLabel.GetString("LblSystemName") + " - " + v_CampaignRO.FLD_CAMPAIGN_NAME + " " & IIf(IsTrailVerson, m_CommonLabel.GetString("LblTrialVersion"), IIf(IsSponsorVerson, m_CommonLabel.GetString("LblSponsorVersion"), ""))
            m_frmCampaignHeaderForm.Text = Me.Text
            StatusPanel1.Text = v_CampaignRO.FLD_CAMPAIGN_NAME
            StatusPanel2.Text = String.Format(m_MainFormLabel.GetString("SuccessFailStatus"), Formatter.ToDecimal(v_CampaignRO.FLD_SUCCESS_COUNT), Formatter.ToDecimal(v_CampaignRO.FLD_FAIL_COUNT))
            m_frmCampaignHeaderForm.TxtCampaignName.Text = Formatter.ReplaceNullString(v_CampaignRO.FLD_CAMPAIGN_NAME)
            m_frmCampaignHeaderForm.TxtCampaignDesc.Text = Formatter.ReplaceNullString(v_CampaignRO.FLD_CAMPAIGN_DESC)
            m_frmCampaignHeaderForm.TxtSendFrom.Text = Formatter.ReplaceNullString(v_CampaignRO.FLD_SEND_FROM)
            m_frmCampaignHeaderForm.TxtBounceSendFrom.Text = Formatter.ReplaceNullString(v_CampaignRO.FLD_BOUNCE_SEND_FROM)
            m_frmCampaignHeaderForm.TxtReplyTo.Text = Formatter.ReplaceNullString(v_CampaignRO.FLD_REPLY_TO)
            m_frmCampaignHeaderForm.TxtSendFromName.Text = Formatter.ReplaceNullString(v_CampaignRO.FLD_SENDER_NAME)
            ' Handling type "0" selects no bounce handling and "1" selects bounce handling; any
            ' other value leaves both radio buttons as they were.
            If String.Compare(Formatter.ReplaceNullString(v_CampaignRO.FLD_HANDLING_TYPE), "0") = 0 Then
                m_frmCampaignHeaderForm.RdoNoBounceHandling.Checked = True
                m_frmCampaignHeaderForm.RdoNeedBounceHandling.Checked = False
            ElseIf String.Compare(Formatter.ReplaceNullString(v_CampaignRO.FLD_HANDLING_TYPE), "1") = 0 Then
                m_frmCampaignHeaderForm.RdoNeedBounceHandling.Checked = True
                m_frmCampaignHeaderForm.RdoNoBounceHandling.Checked = False
            End If
            ' Only "1" turns on ignore-opt-out, and likewise only a send type of "1" enables mail
            ' merge; null or other values clear them.
            If String.Compare(Formatter.ReplaceNullString(v_CampaignRO.FLD_IGNORE_OPT_OUT), "1") = 0 Then
                m_frmCampaignHeaderForm.ChkIgnoreOptOut.Checked = True
            Else
                m_frmCampaignHeaderForm.ChkIgnoreOptOut.Checked = False
            End If
            If String.Compare(Formatter.ReplaceNullString(v_CampaignRO.FLD_SEND_TYPE), "1") = 0 Then
                ChkEnableMailMerge.Checked = True
            Else
                ChkEnableMailMerge.Checked = False
            End If
            TxtSubject.Text = Formatter.ReplaceNullString(v_CampaignRO.FLD_EMAIL_SUBJECT)
            HtmlEditorControl.BodyHtml = Formatter.ReplaceNullString(v_CampaignRO.FLD_EMAIL_CONTENT)
            ' The email type is compared without ReplaceNullString, so a null or unknown value
            ' changes neither radio button.
            If String.Compare(v_CampaignRO.FLD_EMAIL_TYPE, "1") = 0 Then
                RadHTML.Checked = True
            ElseIf String.Compare(v_CampaignRO.FLD_EMAIL_TYPE, "0") = 0 Then
                RadPlain.Checked = True
            End If

            For v_count = 0 To v_AttachmentTO.ActiveRecordCount - 1
                AddAttachment(v_AttachmentTO.ActiveRecord(CInt(v_count)).FLD_FILE_PATH)
            Next

            ' The grid table is rebuilt from the content rows, and the header row supplies the
            ' column setup before totals and the mail-merge menu are refreshed.
            dtEmail = ConvertTOToDT(v_CampaignDtlTO)
            InitDataGrid(v_CampaignDtlHeaderRO)
            CalTotalCount()
            DisplayMailMergeMenu()

            Dim v_messageList As New MELRANIX.WinsForm.Common.Message.MessageList
            ' Same missing-attachment check as the save path, but shown with an OK button only;
            ' the answer is ignored. v_message starts as Nothing, which VB string concatenation
            ' treats as empty.
            If ValidateAttachmentsPath(v_messageList, isNeedAttachmentQuestion) >= 3 Then
                For v_count = 0 To v_messageList.Count - 1
                    v_message += v_messageList.GetMessage(CInt(v_count)) + Chr(13) + Chr(10)
                Next

                If MessageHelper.ConfirmMsg(v_message, System.Windows.Forms.MessageBoxButtons.OK) = MsgBoxResult.Ok Then
                End If
            End If

        End Sub

#Region "PAGE DEFAULT ACTIONS"

        ''' <summary>
        ''' Resets the form to a blank new-campaign state. Save As and Remove stay disabled until
        ''' LoadDetail enables them for a loaded campaign.
        ''' </summary>
        Public Sub LoadDefaultSettings()
            ShowTotalCount(0, 0, 0)
            Me.RadHTML.Checked = True
            TxtCampaignID.Text = String.Empty
            TxtCampaignID.Visible = False
            MenuLangCHS.Visible = False
            ntfSystemInfo.Visible = False
            m_mainOptOutTO = Me.GetOptOutList()
            Me.HtmlEditorControl.ChangeLangCode(Me.MELRANIXSession.LangID)
            newCurrentRow = -1
            newCurrentCol = -1
            okToValidate = True
            SetSaveAsEnable(False)
            SetRemoveCampaignEnable(False)
            BuildMailMergeMenu(MailMergeContextMenu)
            ' The HTML editor's own context menu is cleared after the mail-merge menu is built.
            HtmlEditorControl.contextMenuMain = Nothing
            OpenFileDialog1.Filter = "All Files|*.*"
        End Sub

#End Region 'LOADDEFAULTSETTINGS

#Region "Validation"

        ''' <summary>
        ''' Gathers every header and email error into one list before showing it, so the user sees
        ''' all problems at once.
        ''' </summary>
        Public Function SaveValidation() As Boolean
            Dim v_chk As Boolean = False
            Dim i As Integer
            Dim v_messageList As New MELRANIX.WinsForm.Common.Message.MessageList
            Me.Cursor = Cursors.WaitCursor

            ' v_chk records a header failure, so the header form can be reopened after the
            ' messages are shown.
            If Not CampaignInfoValidation(v_messageList) Then
                v_chk = True
            End If

            Dim v_stringOptOut As String = ""
            For i = 0 To dtEmail.Rows.Count - 1
                'check existing duplicate email
                If chkEmail(Infrastructure.Formatter.ReplaceNullString(dtEmail.Rows(i).Item(CampaignDtlImportRO.FN_EMAIL)), m_MainFormLabel.GetString("Email"), False, v_messageList, CStr(i + 1)) Then
                    IsEmailDuplicate(Infrastructure.Formatter.ReplaceNullString(dtEmail.Rows(i).Item(CampaignDtlImportRO.FN_EMAIL)), v_messageList, i + 1)
                End If
            Next
            ' The cursor is restored before any message box appears, because the failure path
            ' returns right after showing messages.
            Me.Cursor = Cursors.Default

            'if validation is not complete
            If Not v_messageList.IsEmpty Then
                'give the messagelist to user
                MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Warning, v_messageList)
                If v_chk Then
                    ShowCampaignHeaderFrom()
                End If
                Return False
            End If
            ' return with validation result
            Return True
        End Function

#End Region 'Validation

    End Class
End Namespace
