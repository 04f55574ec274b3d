Imports Infrastructure
Imports Infrastructure.Application
Imports Infrastructure.Resource
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign.Handler
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message

Namespace Main
    Partial Public Class MainForm
        Inherits MELRANIX.WinsForm.Base.BaseForm
        Implements MELRANIX.WinsForm.Common.ISearchListParent, Infrastructure.Application.ICallableApplication

        ''' <summary>
        ''' The e-mail cell's value when the grid entered it, so that leaving it checks only a
        ''' changed address.
        ''' </summary>
        Private m_EnteredEmail As String

#Region "Campaign: new, load, save"
        ''' <summary>
        ''' Clears the page for a new campaign. isNew opens the campaign header dialog at once, as a
        ''' later opening of the main window does; after a removal the page is only left empty.
        ''' </summary>
        Private Sub NewCampaginForm(ByVal isNew As Boolean)
            m_CampaignRO = Nothing
            m_CampaignDtlTO = Nothing
            m_AttachmentTO = Nothing
            TxtCampaignID.Text = String.Empty
            m_frmCampaignHeaderForm = New CampaignHeaderForm(MELRANIXSession)
            m_CampaignDtlHeaderRO = New CampaignDtlRO
            LVAttachment.Items.Clear()
            TxtSubject.Text = String.Empty
            HtmlEditorControl.BodyHtml = String.Empty
            RadHTML.Checked = True
            ChkEnableMailMerge.Checked = False
            ShowEmptyPageTitle()
            StatusPanel1.Text = String.Empty
            StatusPanel2.Text = String.Empty
            SetSaveAsEnable(False)
            SetRemoveCampaignEnable(False)

            dtEmail = BuildDTStructure()
            InitGridRow()
            InitDataGrid(LoadDefaultGridHeaderName())
            CalTotalCount()
            DisplayMailMergeMenu()
            If isNew Then
                EnableMainPage(True)
                ShowCampaignHeaderFrom()
            End If
        End Sub

        ''' <summary>
        ''' Opens the campaign list; the campaign chosen there comes back through
        ''' SearchResultReturnAction and is loaded.
        ''' </summary>
        Private Sub LoadCampaign()
            Dim frmCampaignList As New CampaignSearchListForm(MELRANIXSession, Me, "LoadCampaign")
            frmCampaignList.ShowDialog(Me)
        End Sub

        ''' <summary>
        ''' Writes the campaign row, its mail_list table (header row, list_type "0", then the
        ''' recipients, list_type "1") and its attachments in one transaction. A page without a
        ''' campaign id becomes a new campaign with the next campaignID running number. The saved
        ''' records are left in m_CampaignRO, m_CampaignDtlTO and m_AttachmentTO for LoadDetail.
        ''' </summary>
        Private Sub SaveRecords()
            Dim v_campaignHandler As New CampaignHandler(MELRANIXSession)
            Dim tran As AppTransaction = v_campaignHandler.Transaction
            Dim v_campaignRO As CampaignRO = Nothing
            Dim v_campaignDtlTO As New CampaignDtlTO
            Dim v_attachmentTO As New AttachmentTO

            tran.BeginTrans()
            v_campaignHandler.Transaction = tran
            Try
                If TxtCampaignID.Text <> String.Empty Then
                    v_campaignRO = New CampaignRO
                    v_campaignRO.FLD_CAMPAIGN_ID = TxtCampaignID.Text
                    v_campaignRO = v_campaignHandler.FindByPK(v_campaignRO)
                End If
                If v_campaignRO Is Nothing Then
                    Dim sequenceCatalog As New SequenceCatalog(MELRANIXSession)
                    sequenceCatalog.Transaction = tran
                    v_campaignRO = New CampaignRO
                    v_campaignRO.FLD_CAMPAIGN_ID = sequenceCatalog.GetNextValue(CampaignRO.RUNTYPE_CAMPAIGN_ID).ToString
                    v_campaignRO.FLD_CREATE_DTTM = DateTime.Now
                    v_campaignRO.FLD_SUCCESS_COUNT = 0
                    v_campaignRO.FLD_FAIL_COUNT = 0
                    sequenceCatalog.Remove()
                End If
                v_campaignRO.Modify()
                With m_frmCampaignHeaderForm
                    v_campaignRO.FLD_CAMPAIGN_NAME = .TxtCampaignName.Text
                    v_campaignRO.FLD_CAMPAIGN_DESC = .TxtCampaignDesc.Text
                    v_campaignRO.FLD_SENDER_NAME = .TxtSendFromName.Text
                    v_campaignRO.FLD_SEND_FROM = .TxtSendFrom.Text
                    v_campaignRO.FLD_BOUNCE_SEND_FROM = .TxtBounceSendFrom.Text
                    v_campaignRO.FLD_REPLY_TO = .TxtReplyTo.Text
                    v_campaignRO.FLD_HANDLING_TYPE = IIf(.RdoNeedBounceHandling.Checked, "1", "0")
                    v_campaignRO.FLD_IGNORE_OPT_OUT = IIf(.ChkIgnoreOptOut.Checked, "1", "0")
                End With
                v_campaignRO.FLD_SEND_TYPE = IIf(ChkEnableMailMerge.Checked, "1", "0")
                v_campaignRO.FLD_EMAIL_TYPE = IIf(RadHTML.Checked, "1", "0")
                v_campaignRO.FLD_EMAIL_SUBJECT = TxtSubject.Text
                v_campaignRO.FLD_EMAIL_CONTENT = HtmlEditorControl.BodyHtml
                v_campaignHandler.Save(v_campaignRO)

                ' The list is written anew: rows deleted from the grid leave the table too.
                Dim tableName As String = CStr(v_campaignHandler.GetTableName(v_campaignRO.FLD_CAMPAIGN_ID))
                If Not v_campaignHandler.MailListTableExist(tableName) Then
                    v_campaignHandler.CreateMailListTable(tableName)
                End If
                v_campaignHandler.DeleteAll(New String() {tableName}, New String() {}, New Object() {})

                Dim v_headerRO As New CampaignDtlRO
                v_headerRO.CopyFieldValues(m_CampaignDtlHeaderRO)
                v_headerRO.TableName = tableName
                v_headerRO.FLD_LIST_TYPE = InfConstant.STR_LIST_TYPE_HEADER
                v_campaignHandler.Save(v_headerRO)

                For Each row As DataRow In dtEmail.Rows
                    Dim v_campaignDtlRO As New CampaignDtlRO
                    v_campaignDtlRO.LoadData(row)
                    v_campaignDtlRO.FLD_EMAIL = Formatter.ReplaceNullString(v_campaignDtlRO.FLD_EMAIL)
                    v_campaignDtlRO.TableName = tableName
                    v_campaignDtlRO.FLD_LIST_TYPE = InfConstant.STR_LIST_TYPE_CONTENT
                    v_campaignHandler.Save(v_campaignDtlRO)
                    v_campaignDtlTO.AddRecord(v_campaignDtlRO)
                Next

                v_campaignHandler.DeleteAll(New String() {"Attachment"}, New String() {AttachmentRO.FN_CAMPAIGN_ID}, New Object() {v_campaignRO.FLD_CAMPAIGN_ID})
                For Each item As ListViewItem In LVAttachment.Items
                    Dim v_attachmentRO As New AttachmentRO
                    v_attachmentRO.FLD_CAMPAIGN_ID = v_campaignRO.FLD_CAMPAIGN_ID
                    v_attachmentRO.FLD_FILE_PATH = CStr(item.Tag)
                    v_campaignHandler.SaveMaster(v_attachmentRO)
                    v_attachmentTO.AddRecord(v_attachmentRO)
                Next

                tran.CommitTrans()
            Catch ex As Exception
                tran.RollbackTrans()
                Throw
            Finally
                v_campaignHandler.Remove()
            End Try

            m_CampaignRO = v_campaignRO
            m_CampaignDtlTO = v_campaignDtlTO
            m_AttachmentTO = v_attachmentTO
        End Sub

        Private Sub MenuNewCampaign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuNewCampaign.Click
            NewCampaginForm(True)
        End Sub

        Private Sub MenuLoadCampaign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLoadCampaign.Click
            LoadCampaign()
        End Sub

        Private Sub MenuSaveCampaign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSaveCampaign.Click
            Try
                DoSaveEditAction()
            Catch ex As Exception
                MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Saves the page as a new campaign: without a campaign id SaveRecords takes the next one.
        ''' The loaded campaign's id comes back when nothing was saved.
        ''' </summary>
        Private Sub MenuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSaveAs.Click
            Dim loadedID As String = TxtCampaignID.Text
            TxtCampaignID.Text = String.Empty
            Try
                If Not DoSaveAsEditAction() Then TxtCampaignID.Text = loadedID
            Catch ex As Exception
                TxtCampaignID.Text = loadedID
                MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            End Try
        End Sub
#End Region

#Region "Recipient grid"
        ''' <summary>
        ''' The recipient table of a loaded campaign, in the grid's column order; its rows count as
        ''' unchanged.
        ''' </summary>
        Private Function ConvertTOToDT(ByVal campaignDtlTO As CampaignDtlTO) As DataTable
            Dim dt As DataTable = BuildDTStructure()
            If campaignDtlTO IsNot Nothing Then
                For i As Integer = 0 To campaignDtlTO.ActiveRecordCount - 1
                    Dim row As DataRow = dt.NewRow()
                    For Each col As DataColumn In dt.Columns
                        Dim value As Object = campaignDtlTO.ActiveRecord(i)(col.ColumnName)
                        If value IsNot Nothing Then row(col) = value
                    Next
                    dt.Rows.Add(row)
                Next
            End If
            dt.AcceptChanges()
            Return dt
        End Function

        ''' <summary>
        ''' Hides (width 0) the grid columns whose caption is empty, such as the custom fields an
        ''' import left unnamed.
        ''' </summary>
        Private Sub InvisibleColumns(ByVal dt As DataTable)
            For i As Integer = 0 To dt.Columns.Count - 1
                If Formatter.ReplaceNullString(dgEmail.TableStyles(0).GridColumnStyles(i).HeaderText) = String.Empty Then
                    dgEmail.TableStyles(0).GridColumnStyles(i).Width = 0
                End If
            Next
        End Sub

        ''' <summary>
        ''' Forgets the grid cell that was current, before the grid gets a new table.
        ''' </summary>
        Private Sub InitGridRow()
            newCurrentRow = -1
            newCurrentCol = -1
            m_EnteredEmail = Nothing
            okToValidate = True
        End Sub

        ''' <summary>
        ''' Counts the recipients, the subscribed ones and the hard bounces (dead e-mail) and shows
        ''' the totals.
        ''' </summary>
        Public Sub CalTotalCount()
            Dim subscribedCount As Integer = 0
            Dim hardBounceCount As Integer = 0
            For Each row As DataRow In dtEmail.Rows
                If Formatter.ReplaceNullString(row(CampaignDtlRO.FN_SUBSCRIBE)) = "1" Then subscribedCount += 1
                If Formatter.ReplaceNullString(row(CampaignDtlRO.FN_DEAD_EMAIL)) = "1" Then hardBounceCount += 1
            Next
            ShowTotalCount(dtEmail.Rows.Count, subscribedCount, hardBounceCount)
        End Sub

        ''' <summary>
        ''' On leaving an e-mail cell whose address changed, the address is checked; a refused one
        ''' is reported and the cell becomes current again. okToValidate keeps the move back from
        ''' checking once more.
        ''' </summary>
        Private Sub dgEmail_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgEmail.CurrentCellChanged
            If Not okToValidate Then Exit Sub
            okToValidate = False
            Try
                ' The grid changes its current cell while it gets its first table, before
                ' InitDataGrid keeps the table's manager.
                If bindingManager Is Nothing Then Exit Sub
                Dim currencyMgr As CurrencyManager = CType(bindingManager, CurrencyManager)
                If newCurrentRow >= 0 AndAlso newCurrentRow < currencyMgr.Count AndAlso IsEmailColumn(newCurrentCol) Then
                    Dim cellValue As String = Formatter.ReplaceNullString(CType(currencyMgr.List(newCurrentRow), DataRowView)(CampaignDtlImportRO.FN_EMAIL))
                    If cellValue <> Formatter.ReplaceNullString(m_EnteredEmail) Then
                        Dim v_messageList As New MessageList
                        If Not ValidateEmailChange(newCurrentRow, v_messageList, cellValue) Then
                            MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Warning, v_messageList)
                            ' The grid ignores a new current cell while it is still changing
                            ' it, so the move back waits for the message loop.
                            Me.BeginInvoke(New MethodInvoker(AddressOf ReturnToEmailCell))
                            Exit Sub
                        End If
                    End If
                End If
                newCurrentRow = dgEmail.CurrentCell.RowNumber
                newCurrentCol = dgEmail.CurrentCell.ColumnNumber
                m_EnteredEmail = Nothing
                If newCurrentRow < currencyMgr.Count AndAlso IsEmailColumn(newCurrentCol) Then
                    m_EnteredEmail = Formatter.ReplaceNullString(CType(currencyMgr.List(newCurrentRow), DataRowView)(CampaignDtlImportRO.FN_EMAIL))
                End If
                CalTotalCount()
            Finally
                okToValidate = True
            End Try
        End Sub

        Private Sub ReturnToEmailCell()
            okToValidate = False
            Try
                dgEmail.CurrentCell = New DataGridCell(newCurrentRow, newCurrentCol)
            Finally
                okToValidate = True
            End Try
        End Sub

        Private Function IsEmailColumn(ByVal col As Integer) As Boolean
            Return col >= 0 AndAlso col < dgEmail.TableStyles(0).GridColumnStyles.Count AndAlso _
                dgEmail.TableStyles(0).GridColumnStyles(col).MappingName = CampaignDtlImportRO.FN_EMAIL
        End Function

        ''' <summary>
        ''' Removes the selected recipients, or the current one when none is selected.
        ''' </summary>
        Private Sub CmdDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDeleteRow.Click
            Dim currencyMgr As CurrencyManager = CType(Me.BindingContext(dtEmail), CurrencyManager)
            Dim rows As New ArrayList
            For i As Integer = 0 To currencyMgr.Count - 1
                If dgEmail.IsSelected(i) Then rows.Add(CType(currencyMgr.List(i), DataRowView).Row)
            Next
            If rows.Count = 0 AndAlso currencyMgr.Position >= 0 AndAlso currencyMgr.Position < currencyMgr.Count Then
                rows.Add(CType(currencyMgr.List(currencyMgr.Position), DataRowView).Row)
            End If
            okToValidate = False
            currencyMgr.CancelCurrentEdit()
            For Each row As DataRow In rows
                If row.RowState <> DataRowState.Detached Then dtEmail.Rows.Remove(row)
            Next
            InitGridRow()
            CalTotalCount()
        End Sub
#End Region

    End Class
End Namespace
