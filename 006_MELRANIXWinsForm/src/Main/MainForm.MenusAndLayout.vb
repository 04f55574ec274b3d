' Runs the menus, tray behaviour and layout of the main campaign form. Mail-merge menus are
' rebuilt from the recipient grid's column headers each time they pop up. Picking an entry turns
' its text into a "[@...]" placeholder, which goes into the subject box or the HTML editor, or, if
' it matches a campaign detail header caption, into the attachment list. One context menu is
' shared by those three controls, and its SourceControl decides where a pick lands. Other handlers
' open the mail server settings on a given tab, restart the mailbox service after changes, check
' the campaign header fields, reset send status, switch among three layouts through
' m_IntShowStatus, and hide the form to the tray or bring it back.
Imports Infrastructure
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports System.Threading

Imports MELRANIX.WinsForm.Common
Imports MELRANIX.App
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.WinsForm.Common.Message
Imports Infrastructure.GUI
Imports Infrastructure.Web.UI
Imports MenuItem = System.Windows.Forms.MenuItem
Imports UIUtility = Infrastructure.GUI.UIUtility
Imports MELRANIX.WinsForm.Base
Imports Infrastructure.Application
Imports MELRANIX.WinsForm.Common.IO
Imports System.Web.UI
Imports System.Threading.Thread
Imports System.ServiceProcess

Namespace Main
    Partial Public Class MainForm
        Inherits MELRANIX.WinsForm.Base.BaseForm
        Implements MELRANIX.WinsForm.Common.ISearchListParent, ICallableApplication
        ''' <summary>
        ''' Handles a pick from the shared context menu. The control that opened the menu decides
        ''' the target: the subject box and the editor get the placeholder at their selection, and
        ''' the attachment list gets it only if it names a header caption.
        ''' </summary>
        Private Sub MailMergeContextMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim ctrMenu As MenuItem = CType(sender, MenuItem)
            ' The menu text becomes the placeholder. For example, a grid column headed "City"
            ' gives "[@City]".
            Dim MailMergeVariable As String = GenMailMergeVariable(ctrMenu.Text)
            If Me.MailMergeContextMenu.SourceControl.Name Is TxtSubject.Name Then
                TxtSubject.SelectedText = MailMergeVariable
            ElseIf Me.MailMergeContextMenu.SourceControl.Name Is LVAttachment.Name Then
                Dim attachment As String = Nothing
                ' Walks every data field of the campaign detail header. A field whose caption,
                ' wrapped as "[@caption]", equals the chosen placeholder becomes the attachment.
                ' If several fields match, the last one wins.
                For i As Integer = 0 To m_CampaignDtlHeaderRO.DataFieldNames.Length - 1
                    Dim fieldCaption As String = CStr(m_CampaignDtlHeaderRO.DataFieldValue(m_CampaignDtlHeaderRO.DataFieldNames(i)))
                    Dim strAttchmntName As String = ""
                    ' The caption and headerText come from the same field value, so they differ
                    ' only when that value is null. An empty caption never qualifies.
                    Dim headerText As String = Formatter.ReplaceNullString(m_CampaignDtlHeaderRO.DataFieldValue(m_CampaignDtlHeaderRO.DataFieldNames(i)))
                    If String.Compare(headerText, "") <> 0 And String.Compare(headerText, fieldCaption, True) = 0 Then
                        strAttchmntName = m_CampaignDtlHeaderRO.DataFieldNames(i)
                    End If
                    If strAttchmntName <> "" And MailMergeVariable = "[@" + fieldCaption + "]" Then
                        attachment = "[@" + fieldCaption + "]"
                    End If
                Next
                ' If no caption matched, message 42 is shown and the list is left unchanged.
                If attachment IsNot Nothing Then
                    AddAttachment(attachment)
                Else
                    MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Error, MessageHelper.GetMessageText(42))
                End If
            ElseIf Me.MailMergeContextMenu.SourceControl.Name Is HtmlEditorControl.Name Then
                HtmlEditorControl.SelectedText = MailMergeVariable
            End If
        End Sub
        'Mail merge menu for Content and Subject
        Private Sub MailMergeContentMainMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim ctrMenu As MenuItem = CType(sender, MenuItem)
            Dim MailMergeVariable As String = GenMailMergeVariable(ctrMenu.Text)
            HtmlEditorControl.SelectedText = MailMergeVariable
        End Sub
        ''' <summary>
        ''' Main-menu version used for the subject: the placeholder always replaces the subject
        ''' box's selection.
        ''' </summary>
        Private Sub MailMergeSubjectMainMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim ctrMenu As MenuItem = CType(sender, MenuItem)
            Dim MailMergeVariable As String = GenMailMergeVariable(ctrMenu.Text)
            TxtSubject.SelectedText = MailMergeVariable
        End Sub

        Private Function GenMailMergeVariable(ByVal menuText As String) As String
            Dim MailMergeVariable As String = ""
            If String.Compare(menuText, dSentDate, True) = 0 Then
                MailMergeVariable = "[@Send Date]"
            ElseIf String.Compare(menuText, dSentTime, True) = 0 Then
                MailMergeVariable = "[@Send Time]"
            ElseIf String.Compare(menuText, dSentDateTime, True) = 0 Then
                MailMergeVariable = "[@Send Date Time]"
            ElseIf String.Compare(menuText, dEmail, True) = 0 Then
                MailMergeVariable = "[@Email]"
            ElseIf String.Compare(menuText, dUserName, True) = 0 Then
                MailMergeVariable = "[@Name]"
            Else
                MailMergeVariable = "[@" + menuText + "]"
            End If
            Return MailMergeVariable
        End Function

        ''' <summary>
        ''' Inserts the opt-out footer and link into the editor, using the SMTP opt-out settings
        ''' read through the handler.
        ''' </summary>
        Private Sub OptOutContextMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim mailConfig As MELRANIX.App.MailServerConfig.Handler.MailServerConfigHandler = Nothing
            Dim footer As String = ""
            Dim optOutAddress As String = ""
            Dim linkDescription As String
            Dim optOutSubject As String = ""
            linkDescription = ""
            Dim needOptOut As Boolean = False
            Try
                mailConfig = New MELRANIX.App.MailServerConfig.Handler.MailServerConfigHandler(m_MELRANIXSession)
                ' The config values come back through ByRef arguments. A False return inserts
                ' nothing and shows no message; opt-out turned off in the config shows message 72.
                If mailConfig.GetOptOutEmailConfig("SMTP", optOutSubject, linkDescription, footer, optOutAddress, needOptOut) Then
                    If Not needOptOut Then
                        MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Error, MessageHelper.GetMessageText(72))
                        Return
                    End If
                    ' The footer is written into the editor first. The link text follows, in HTML
                    ' or plain form as chosen by RadHTML.
                    HtmlEditorControl.SelectedText = footer
                    If RadHTML.Checked Then
                        ' Format arguments are the opt-out address, the marker line joined to the
                        ' subject, and the link description. The plain-text form gets the subject
                        ' without the marker.
                        HtmlEditorControl.SelectedHtml = String.Format(m_MainFormLabel.GetString("OptOutFromMailListInHtml"), optOutAddress, "*** Please do not change this line *** " + optOutSubject, linkDescription)
                    Else
                        ' Format arguments for the plain-text form are the opt-out address and the
                        ' subject.
                        HtmlEditorControl.SelectedText = String.Format(m_MainFormLabel.GetString("OptOutFromMailList"), optOutAddress, optOutSubject)
                    End If
                End If
            Catch ex As Exception
                ' Any failure while reading the config or inserting text is logged and shown, not
                ' raised.
                MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            Finally
                mailConfig.Remove()
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds the menu on every popup, so the entries follow the current grid columns. The
        ''' opt-out entry is added after the rebuild because the rebuild clears every item.
        ''' </summary>
        Private Sub MailMergeContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MailMergeContextMenu.Popup
            BuildMailMergeMenu(MailMergeContextMenu)
            BuildOptOutMenu(MailMergeContextMenu)
        End Sub

        ''' <summary>
        ''' Gives the subject box, the editor and the attachment list one context menu object. The
        ''' handlers tell them apart through SourceControl.
        ''' </summary>
        Private Sub DisplayMailMergeMenu()
            BuildMailMergeMenu(MailMergeContextMenu)
            HtmlEditorControl.contextMenuMain = MailMergeContextMenu
            TxtSubject.ContextMenu = MailMergeContextMenu
            BuildMailMergeMenu(MailMergeContextMenu)
            LVAttachment.ContextMenu = MailMergeContextMenu
        End Sub

        ''' <summary>
        ''' Clears the menu, then builds one submenu under item 0 with the five fixed entries. One
        ''' entry is then added for each grid column header that is not empty and is not one of the
        ''' subscribed, status, mark-dead, email or user-name columns. These header checks are
        ''' case-sensitive.
        ''' </summary>
        Private Sub BuildMailMergeMenu(ByRef mailMergeMenu As ContextMenu)
            mailMergeMenu.MenuItems.Clear()
            mailMergeMenu.MenuItems.Add(dMailMerge)
            mailMergeMenu.MenuItems(0).MenuItems.Add(dSentDate, New EventHandler(AddressOf MailMergeContextMenuItem_Click))
            mailMergeMenu.MenuItems(0).MenuItems.Add(dSentTime, New EventHandler(AddressOf MailMergeContextMenuItem_Click))
            mailMergeMenu.MenuItems(0).MenuItems.Add(dSentDateTime, New EventHandler(AddressOf MailMergeContextMenuItem_Click))
            mailMergeMenu.MenuItems(0).MenuItems.Add(dEmail, New EventHandler(AddressOf MailMergeContextMenuItem_Click))
            mailMergeMenu.MenuItems(0).MenuItems.Add(dUserName, New EventHandler(AddressOf MailMergeContextMenuItem_Click))
            ' Only the column count of the clone is used. The loop indexes table style 0's column
            ' styles with the same index, so that style needs at least as many column styles as
            ' dtEmail has columns.
            Dim dt As DataTable = dtEmail.Clone
            For i As Integer = 0 To dt.Columns.Count - 1
                Dim headerText As String = Formatter.ReplaceNullString(dgEmail.TableStyles(0).GridColumnStyles(i).HeaderText)
                If String.Compare(headerText, "") <> 0 Then
                    If (String.Compare(headerText, dSubscribed) <> 0) And (String.Compare(headerText, dStatus) <> 0) And (String.Compare(headerText, dMarkDead) <> 0) And (String.Compare(headerText, dEmail) <> 0) And (String.Compare(headerText, dUserName) <> 0) Then
                        mailMergeMenu.MenuItems(0).MenuItems.Add(headerText, New EventHandler(AddressOf MailMergeContextMenuItem_Click))
                    End If
                End If
            Next
            ' The submenu is always built in full. EnableMailMerge decides only whether the user
            ' can open it.
            If EnableMailMerge() Then
                mailMergeMenu.MenuItems(0).Enabled = True
            Else
                mailMergeMenu.MenuItems(0).Enabled = False
            End If
        End Sub

        ''' <summary>
        ''' Same list as BuildMailMergeMenu, but placed directly under a main-menu item. If menuType
        ''' equals the content menu's caption, every entry goes to the editor handler. Any other
        ''' value routes entries to the subject handler.
        ''' </summary>
        Private Sub BuildMailMergeMainMenu(ByRef mailMergeMenu As MenuItem, ByVal menuType As String)
            mailMergeMenu.MenuItems.Clear()
            If String.Compare(menuType, MenuContentMailMerge.Text) = 0 Then mailMergeMenu.MenuItems.Add(dSentDate, New EventHandler(AddressOf MailMergeContentMainMenuItem_Click)) Else mailMergeMenu.MenuItems.Add(dSentDate, New EventHandler(AddressOf MailMergeSubjectMainMenuItem_Click))
            If String.Compare(menuType, MenuContentMailMerge.Text) = 0 Then mailMergeMenu.MenuItems.Add(dSentTime, New EventHandler(AddressOf MailMergeContentMainMenuItem_Click)) Else mailMergeMenu.MenuItems.Add(dSentTime, New EventHandler(AddressOf MailMergeSubjectMainMenuItem_Click))
            If String.Compare(menuType, MenuContentMailMerge.Text) = 0 Then mailMergeMenu.MenuItems.Add(dSentDateTime, New EventHandler(AddressOf MailMergeContentMainMenuItem_Click)) Else mailMergeMenu.MenuItems.Add(dSentDateTime, New EventHandler(AddressOf MailMergeSubjectMainMenuItem_Click))
            If String.Compare(menuType, MenuContentMailMerge.Text) = 0 Then mailMergeMenu.MenuItems.Add(dEmail, New EventHandler(AddressOf MailMergeContentMainMenuItem_Click)) Else mailMergeMenu.MenuItems.Add(dEmail, New EventHandler(AddressOf MailMergeSubjectMainMenuItem_Click))
            If String.Compare(menuType, MenuContentMailMerge.Text) = 0 Then mailMergeMenu.MenuItems.Add(dUserName, New EventHandler(AddressOf MailMergeContentMainMenuItem_Click)) Else mailMergeMenu.MenuItems.Add(dUserName, New EventHandler(AddressOf MailMergeSubjectMainMenuItem_Click))
            Dim dt As DataTable = dtEmail.Clone
            For i As Integer = 0 To dt.Columns.Count - 1
                Dim headerText As String = Formatter.ReplaceNullString(dgEmail.TableStyles(0).GridColumnStyles(i).HeaderText)
                If String.Compare(headerText, "") <> 0 Then
                    If (String.Compare(headerText, dSubscribed) <> 0) And (String.Compare(headerText, dStatus) <> 0) And (String.Compare(headerText, dMarkDead) <> 0) And (String.Compare(headerText, dEmail) <> 0) And (String.Compare(headerText, dUserName) <> 0) Then
                        If String.Compare(menuType, MenuContentMailMerge.Text) = 0 Then mailMergeMenu.MenuItems.Add(headerText, New EventHandler(AddressOf MailMergeContentMainMenuItem_Click)) Else mailMergeMenu.MenuItems.Add(headerText, New EventHandler(AddressOf MailMergeSubjectMainMenuItem_Click))
                    End If
                End If
            Next
            If EnableMailMerge() Then
                mailMergeMenu.Enabled = True
            Else
                mailMergeMenu.Enabled = False
            End If
        End Sub

        ''' <summary>
        ''' Adds the opt-out entry only when the shared menu was opened from the HTML editor. It
        ''' appends, so it must run after BuildMailMergeMenu has cleared the menu.
        ''' </summary>
        Private Sub BuildOptOutMenu(ByRef mailMergeMenu As ContextMenu)
            If Me.MailMergeContextMenu.SourceControl.Name Is HtmlEditorControl.Name Then
                mailMergeMenu.MenuItems.Add(dOptOutLink, New EventHandler(AddressOf OptOutContextMenuItem_Click))
            End If
        End Sub

        Private Sub ChkEnableMailMerge_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ChkEnableMailMerge.MouseMove
        End Sub

        ''' <summary>
        ''' Both main-menu submenus are rebuilt each time the campaign menu opens. The item's own
        ''' caption is passed as menuType, which picks the content or subject routing.
        ''' </summary>
        Private Sub MenuCampaign_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCampaign.Popup
            BuildMailMergeMainMenu(MenuContentMailMerge, MenuContentMailMerge.Text)
            BuildMailMergeMainMenu(MenuSubjectMailMerge, MenuSubjectMailMerge.Text)
        End Sub

        Private Sub MenuProperty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuProperty.Click
            ShowCampaignHeaderFrom()
        End Sub
        ''' <summary>
        ''' If neither bounce-handling radio button is checked, "no bounce handling" is checked
        ''' first, so the header form always opens with one choice made. It is shown modally, owned
        ''' by this form.
        ''' </summary>
        Private Sub ShowCampaignHeaderFrom()
            If m_frmCampaignHeaderForm.RdoNoBounceHandling.Checked = False And m_frmCampaignHeaderForm.RdoNeedBounceHandling.Checked = False Then
                m_frmCampaignHeaderForm.RdoNoBounceHandling.Checked = True
            End If
            m_frmCampaignHeaderForm.TopMost = False
            m_frmCampaignHeaderForm.Owner = Me
            m_frmCampaignHeaderForm.ShowDialog()
        End Sub
        Private Sub MenuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelp.Click
        End Sub

        ''' <summary>
        ''' Moves through the three layouts: 1 → 2 → 3 → 1.
        ''' </summary>
        Private Sub ScreenObjResize()
            m_IntShowStatus += 1
            If m_IntShowStatus > 3 Then m_IntShowStatus = 1
            ShowHideFrame(m_IntShowStatus)
        End Sub

        ''' <summary>
        ''' Steps toward layout 3 and stops there. Unlike ScreenObjResize, it does not wrap back to
        ''' 1.
        ''' </summary>
        Private Sub CmdEmailDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            If m_IntShowStatus < 3 Then m_IntShowStatus += 1
            ShowHideFrame(m_IntShowStatus)
        End Sub
        ''' <summary>
        ''' Applies one of three fixed layouts. Any value other than 1, 2 or 3 changes nothing.
        ''' Point is a structure, so each location is copied, its Y changed, and then written back;
        ''' changing Location.Y directly would not move the control.
        ''' </summary>
        Private Sub ShowHideFrame(ByVal intShowStatus As Integer)
            Dim pntPoint As New Point
            If intShowStatus = 1 Then
                GrpBoxMailRecList.Height = DG_CUSTOM_16_COL_IDX
                ' Layout 1 lifts the email group to Y 50 and makes it and the editor taller.
                pntPoint = GrpEmail.Location
                pntPoint.Y = 50
                GrpEmail.Location = pntPoint
                GrpEmail.Height = 560
                HtmlEditorControl.Height = 445
            ElseIf intShowStatus = 2 Then
                ' Layout 2 splits the screen: recipient list 237 high with the grid at 169, the
                ' row of delete button and totals labels at Y 198, and the email group below at Y
                ' 253.
                GrpBoxMailRecList.Height = 237
                dgEmail.Height = 169
                pntPoint = CmdDeleteRow.Location
                pntPoint.Y = 198
                CmdDeleteRow.Location = pntPoint
                pntPoint = LblTotRecipient.Location
                pntPoint.Y = 198
                LblTotRecipient.Location = pntPoint
                pntPoint = LblTotalRecipientMsg.Location
                pntPoint.Y = 198
                LblTotalRecipientMsg.Location = pntPoint
                pntPoint = LblTotalSubscribed.Location
                pntPoint.Y = 198
                LblTotalSubscribed.Location = pntPoint
                pntPoint = LblTotalSubscribedMsg.Location
                pntPoint.Y = 198
                LblTotalSubscribedMsg.Location = pntPoint
                pntPoint = LblTotalHardBounce.Location
                pntPoint.Y = 198
                LblTotalHardBounce.Location = pntPoint
                pntPoint = LblTotalHardBounceMsg.Location
                pntPoint.Y = 198
                LblTotalHardBounceMsg.Location = pntPoint

                GrpEmail.Height = 355
                HtmlEditorControl.Height = 240
                pntPoint = GrpEmail.Location
                pntPoint.Y = 253
                GrpEmail.Location = pntPoint
            ElseIf intShowStatus = 3 Then
                ' Layout 3 enlarges the recipient list to 560 with the grid at 470, puts the
                ' totals row at Y 520, and pushes the email group down to Y 580.
                GrpBoxMailRecList.Height = 560
                dgEmail.Height = 470
                pntPoint = CmdDeleteRow.Location
                pntPoint.Y = 520
                CmdDeleteRow.Location = pntPoint
                pntPoint = LblTotRecipient.Location
                pntPoint.Y = 520
                LblTotRecipient.Location = pntPoint
                pntPoint = LblTotalRecipientMsg.Location
                pntPoint.Y = 520
                LblTotalRecipientMsg.Location = pntPoint
                pntPoint = LblTotalSubscribed.Location
                pntPoint.Y = 520
                LblTotalSubscribed.Location = pntPoint
                pntPoint = LblTotalSubscribedMsg.Location
                pntPoint.Y = 520
                LblTotalSubscribedMsg.Location = pntPoint
                pntPoint = LblTotalHardBounce.Location
                pntPoint.Y = 520
                LblTotalHardBounce.Location = pntPoint
                pntPoint = LblTotalHardBounceMsg.Location
                pntPoint.Y = 520
                LblTotalHardBounceMsg.Location = pntPoint

                pntPoint = GrpEmail.Location
                GrpEmail.Height = DG_CUSTOM_11_COL_IDX
                pntPoint.Y = 580
                GrpEmail.Location = pntPoint
            End If
        End Sub
        Private Sub MenuLicenseInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLicenseInfo.Click
            ShowLicenseInfoPage()
        End Sub
        Private Sub MenuBounceManagement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBounceManagement.Click
            BounceManagement()
        End Sub
        Private Sub MenuOptOutSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOptOutSetting.Click
            OpenMailConfigTabPage(Infrastructure.InfConstant.TAB_CMD_IDX_OPTOUT)
        End Sub

        ''' <summary>
        ''' The tab is selected before the dialog is shown, so it opens on that page.
        ''' </summary>
        Private Sub OpenMailConfigTabPage(ByVal intPageIndex As Integer)
            Dim frmMailServerConfig As New MailServerConfig(MELRANIXSession)
            frmMailServerConfig.TabMailServerConfig.SelectedIndex = intPageIndex
            frmMailServerConfig.ShowDialog()
            ' The mailbox service reads the bounce and opt-out mailboxes: a change to them restarts it.
            If frmMailServerConfig.m_ServiceSettingChanged Then
                Dim msgList As New MessageList
                Try
                    ' AndAlso means a start is tried only after a successful stop. Messages for
                    ' either failure collect in msgList and are shown together.
                    If Not (StopService(msgList) AndAlso StartService(msgList)) Then MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Error, msgList)
                Catch ex As Exception
                    MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
                End Try
            End If
        End Sub

        Private Sub MenuPOP3Management_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPOP3Management.Click
            OpenMailConfigTabPage(Infrastructure.InfConstant.TAB_CMD_IDX_POP3)
        End Sub

        Private Sub MenuSMTPConfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSMTPConfigure.Click
            OpenMailConfigTabPage(Infrastructure.InfConstant.TAB_CMD_IDX_SMTP)
        End Sub

        Private Sub MenuResetAllToNotSent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuResetAllToNotSent.Click
            ResetSendStatus()
        End Sub
        ''' <summary>
        ''' Asks to confirm with message 88, then sets matching rows to not-sent. An empty or
        ''' unknown strResetStatus resets every row. An error, sent or ignore value resets only rows
        ''' with that exact status. For example, "Sent" with rows Sent, Error and Sent resets rows 1
        ''' and 3.
        ''' </summary>
        Public Sub ResetSendStatus(Optional ByVal strResetStatus As String = "")
            Dim alEmail As New ArrayList
            ' Pending grid edits are pushed into dtEmail first, so the status check sees the
            ' values the user typed.
            UIUtility.ApplyDataGridChanges(dgEmail)
            If MessageHelper.ConfirmMsg(MessageHelper.GetMessageText(88), MessageBoxButtons.YesNo) = MsgBoxResult.Yes Then
                For i As Integer = 0 To dtEmail.Rows.Count - 1
                    If String.Compare(strResetStatus, InfConstant.STR_STATUS_ERROR) = 0 Then
                        If String.Compare(CStr(dtEmail.Rows(i)(CampaignDtlRO.FN_STATUS)), InfConstant.STR_STATUS_ERROR) = 0 Then
                            alEmail.Add(dtEmail.Rows(i)(CampaignDtlImportRO.FN_EMAIL))
                            dtEmail.Rows(i)(CampaignDtlRO.FN_STATUS) = InfConstant.STR_STATUS_NOTSENT
                        End If
                    ElseIf String.Compare(strResetStatus, InfConstant.STR_STATUS_SENT) = 0 Then
                        If String.Compare(CStr(dtEmail.Rows(i)(CampaignDtlRO.FN_STATUS)), InfConstant.STR_STATUS_SENT) = 0 Then
                            alEmail.Add(dtEmail.Rows(i)(CampaignDtlImportRO.FN_EMAIL))
                            dtEmail.Rows(i)(CampaignDtlRO.FN_STATUS) = InfConstant.STR_STATUS_NOTSENT
                        End If
                    ElseIf String.Compare(strResetStatus, InfConstant.STR_STATUS_IGNORE) = 0 Then
                        If String.Compare(CStr(dtEmail.Rows(i)(CampaignDtlRO.FN_STATUS)), InfConstant.STR_STATUS_IGNORE) = 0 Then
                            alEmail.Add(dtEmail.Rows(i)(CampaignDtlImportRO.FN_EMAIL))
                            dtEmail.Rows(i)(CampaignDtlRO.FN_STATUS) = InfConstant.STR_STATUS_NOTSENT
                        End If
                    Else
                        alEmail.Add(dtEmail.Rows(i)(CampaignDtlImportRO.FN_EMAIL))
                        dtEmail.Rows(i)(CampaignDtlRO.FN_STATUS) = InfConstant.STR_STATUS_NOTSENT
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Unless m_DirectExit is set, closing is cancelled first. It goes ahead only if
        ''' ExitApplication returns True.
        ''' </summary>
        Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            If Not m_DirectExit Then
                e.Cancel = True
                If ExitApplication() Then
                    e.Cancel = False
                End If
            End If
        End Sub

        Private Sub MenuOptOutManagement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOptOutManagement.Click
            FunctionCmd(DG_CUSTOM_13_COL_IDX)
        End Sub
        ''' <summary>
        ''' Looks up the SMTP config by server type. The result is True only when that record exists
        ''' and its FLD_SETTING_18 equals "1", ignoring case. A missing record gives False.
        ''' </summary>
        Private Function IsConfigBounceHandling() As Boolean
            Dim smtpMailConfigHandler As New MELRANIX.App.MailServerConfig.Handler.MailServerConfigHandler(MELRANIXSession)
            Dim smtpMailConfig As MELRANIX.App.MailServerConfig.Entity.MailServerConfigRO
            Dim boolIsConfig As Boolean = False
            smtpMailConfig = smtpMailConfigHandler.FindByPK(GetMailConfigPrimaryKey("SMTP"))
            ' The handler is released right after the lookup. Only the returned record is used
            ' after this.
            smtpMailConfigHandler.Remove()
            If smtpMailConfig IsNot Nothing Then
                If String.Compare(smtpMailConfig.FLD_SETTING_18, "1", True) = 0 Then
                    boolIsConfig = True
                End If
            End If
            Return boolIsConfig
        End Function
        ''' <summary>
        ''' Builds a key object whose only set field is the trimmed server type; for example, " SMTP
        ''' " becomes "SMTP".
        ''' </summary>
        Private Function GetMailConfigPrimaryKey(ByVal serverType As String) As MELRANIX.App.MailServerConfig.Entity.MailServerConfigRO
            Dim MailConfigRO As New MELRANIX.App.MailServerConfig.Entity.MailServerConfigRO
            MailConfigRO.FLD_SERVER_TYPE = Trim(serverType)
            Return MailConfigRO
        End Function
        ''' <summary>
        ''' Runs every check instead of stopping at the first failure, so msgList gathers all
        ''' messages. The campaign name and sender name must always be filled in. Which addresses
        ''' must be valid depends on the SMTP setting from IsConfigBounceHandling and on the radio
        ''' button chosen.
        ''' </summary>
        Private Function CampaignInfoValidation(ByRef msgList As MessageList) As Boolean
            Dim valid As Boolean = True
            If Not Common.Validator.ChkEmpty(m_frmCampaignHeaderForm.TxtCampaignName, m_MainFormLabel.GetString("LblSearchCampaignName"), msgList) Then
                valid = False
            End If
            If Not Common.Validator.ChkEmpty(m_frmCampaignHeaderForm.TxtSendFromName, m_MainFormLabel.GetString("LblSenderName"), msgList) Then
                valid = False
            End If
            ' Without that setting, asking for bounce handling fails with message 78. Otherwise
            ' the sender address is checked.
            If Not IsConfigBounceHandling() Then
                If m_frmCampaignHeaderForm.RdoNeedBounceHandling.Checked Then
                    msgList.AddMessage(MessageHelper.GetMessageText(78))
                    valid = False
                Else
                    If Not Common.Validator.chkEmail(m_frmCampaignHeaderForm.TxtSendFrom.Text, m_MainFormLabel.GetString("LblSenderEmail"), True, msgList) Then
                        valid = False
                    End If
                End If
            Else
                ' With the setting on, "no bounce handling" checks the sender address, while "need
                ' bounce handling" checks the bounce sender and reply-to addresses instead.
                If IsConfigBounceHandling() Then
                    If m_frmCampaignHeaderForm.RdoNoBounceHandling.Checked Then
                        If Not Common.Validator.chkEmail(m_frmCampaignHeaderForm.TxtSendFrom.Text, m_MainFormLabel.GetString("LblSenderEmail"), True, msgList) Then
                            valid = False
                        End If
                    End If
                    If m_frmCampaignHeaderForm.RdoNeedBounceHandling.Checked Then
                        If Not Common.Validator.chkEmail(m_frmCampaignHeaderForm.TxtBounceSendFrom.Text, m_MainFormLabel.GetString("LblSenderEmail"), True, msgList) Then
                            valid = False
                        End If
                        If Not Common.Validator.chkEmail(m_frmCampaignHeaderForm.TxtReplyTo.Text, m_MainFormLabel.GetString("LblReplyTo"), True, msgList) Then
                            valid = False
                        End If
                    End If
                End If
            End If
            Return valid
        End Function

        Private Sub ShowHelpPage()
            Try
                ' The help path is read from a config key built from the UI culture; under "en-US"
                ' the key is "HELP_en-US". If the value is missing or empty, nothing opens.
                Dim filePath As String = Resource.ConfigManager.GetRegConfig("HELP_" & Thread.CurrentThread.CurrentUICulture.Name)
                If String.Compare(Formatter.ReplaceNullString(filePath), "") <> 0 Then
                    Call New FileSystemUtility().OpenWithDesktop(filePath)
                End If
            Catch ex As Exception
                MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            End Try
        End Sub

        Private Sub ShowLicenseInfoPage()
            Dim frmLicenseInfo As New LicenseInfoForm(MELRANIXSession)
            frmLicenseInfo.ShowDialog()
        End Sub

        Private Sub ShowAboutPage()
            Dim frmAbout As New Common.AboutForm(MELRANIXSession)
            frmAbout.ShowDialog()
        End Sub
        Private Sub MenuHelpPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelpPage.Click
            ShowHelpPage()
        End Sub
        Private Sub MenuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAbout.Click
            ShowAboutPage()
        End Sub

        Private Sub NotifyIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ntfSystemInfo.DoubleClick
            LoadFromTray()
        End Sub

        ''' <summary>
        ''' Hides the progress window too, if there is one, so nothing stays on screen. The tray
        ''' icon then shows with the system name as its tooltip.
        ''' </summary>
        Public Sub HideToTray()
            If m_progress IsNot Nothing Then m_progress.Hide()
            Me.Hide()
            ntfSystemInfo.Visible = True
            ntfSystemInfo.Text = m_CommonLabel.GetString("LblSystemName")
        End Sub

        ''' <summary>
        ''' Reverses HideToTray: the icon is hidden and the form comes back maximized. Any error
        ''' while showing the progress window is ignored, so restoring the main form still succeeds.
        ''' </summary>
        Public Sub LoadFromTray()
            ntfSystemInfo.Visible = False
            Me.Show()
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            If m_progress IsNot Nothing Then
                Try
                    m_progress.Show()
                    m_progress.WindowState = System.Windows.Forms.FormWindowState.Normal
                Catch ex As Exception
                    'Do nothing
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Minimizing sends the form to the tray instead of the taskbar.
        ''' </summary>
        Private Sub MainForm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
            If Me.WindowState = FormWindowState.Minimized Then
                HideToTray()
            End If
        End Sub

        Private Sub MenuTray_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrayContextMenu.Popup
            EnableTrayMenuItems()
        End Sub

        ''' <summary>
        ''' While m_timerChecker is True, only Show stays enabled. New, mail config, load campaign
        ''' and exit are disabled until it is cleared.
        ''' </summary>
        Private Sub EnableTrayMenuItems()
            MenuTrayShow.Enabled = True
            Dim bolEnable As Boolean = True
            If m_timerChecker = True Then
                bolEnable = False
            End If
            MenuTrayNew.Enabled = bolEnable
            MenuTrayMailConfig.Enabled = bolEnable
            MenuTrayLoadCampaign.Enabled = bolEnable
            MenuTrayExit.Enabled = bolEnable
        End Sub
        Private Sub MenuTrayShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrayShow.Click
            LoadFromTray()
        End Sub

        ''' <summary>
        ''' Each tray action first restores the form, so its dialogs open over a visible owner.
        ''' </summary>
        Private Sub MenuTrayMailConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrayMailConfig.Click
            LoadFromTray()
            OpenMailConfigTabPage(Infrastructure.InfConstant.TAB_CMD_IDX_SMTP)
        End Sub

        Private Sub MenuTrayNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrayNew.Click
            LoadFromTray()
            NewCampaginForm(True)
        End Sub

        Private Sub MenuTrayLoadCampaign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrayLoadCampaign.Click
            LoadFromTray()
            LoadCampaign()
        End Sub

        Private Sub MenuTrayExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrayExit.Click
            LoadFromTray()
            ExitApplication()
        End Sub

        Private Sub ntfSystemInfo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ntfSystemInfo.MouseDown

        End Sub

        ''' <summary>
        ''' While m_timerChecker is True, the tooltip shows the status panel text, passed through
        ''' ToSystemTrayString. Otherwise it shows the system name.
        ''' </summary>
        Private Sub ntfSystemInfo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ntfSystemInfo.MouseMove
            If m_timerChecker = True Then
                ntfSystemInfo.Text = Formatter.ToSystemTrayString(StatusPanel1.Text)
            Else
                ntfSystemInfo.Text = m_CommonLabel.GetString("LblSystemName")
            End If
        End Sub

        ''' <summary>
        ''' The rename form gets the current header. If it returns a non-Nothing header, that header
        ''' replaces the field and the grid is rebuilt from it. Nothing means no change.
        ''' </summary>
        Private Sub ShowRenameForm()
            Dim frmColumnRenameForm As New ColumnRenameForm(MELRANIXSession)
            frmColumnRenameForm.m_SourceColumnHeaderRO = m_CampaignDtlHeaderRO
            frmColumnRenameForm.ShowDialog()
            If frmColumnRenameForm.m_ReturnColumnHeaderRO IsNot Nothing Then
                m_CampaignDtlHeaderRO = frmColumnRenameForm.m_ReturnColumnHeaderRO
                InitDataGrid(m_CampaignDtlHeaderRO)
            End If
        End Sub

        Private Sub MainForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
            ShowKeyStatus()
        End Sub

        Private Sub ShowKeyStatus()
        End Sub

        Private Sub MenuRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRename.Click
            ShowRenameForm()
        End Sub

        ''' <summary>
        ''' The list item shows the file name with its size in brackets. Tag keeps the string as
        ''' passed, which is either a chosen path or a merge placeholder.
        ''' </summary>
        Private Sub AddAttachment(ByVal filePath As String)
            Dim lviListViewItem As New ListViewItem
            Dim fileUtility As New FileSystemUtility
            lviListViewItem.Text = fileUtility.ExtractFielNameFromFullPath(filePath) + "(" + fileUtility.GetFileSize(filePath) + ")"
            lviListViewItem.Tag = filePath
            LVAttachment.Items.Add(lviListViewItem)
        End Sub

        ''' <summary>
        ''' Only an OK result adds the chosen file. Cancelling leaves the list as it was.
        ''' </summary>
        Private Sub CmdOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOpen.Click
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                AddAttachment(OpenFileDialog1.FileName())
            End If
        End Sub

    End Class
End Namespace
