Imports Infrastructure
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign.Handler
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message

Namespace Main
    ''' <summary>
    ''' The campaign list that Load Campaign opens: campaigns whose name holds the text searched
    ''' for. A double-click, Enter or Select hands the chosen campaign back to the main window,
    ''' which reads SelectedCampaignID.
    ''' </summary>
    Public Class CampaignSearchListForm
        Inherits MELRANIX.WinsForm.Base.BaseSearchListForm

        Private m_MainFormLabel As New System.Resources.ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MainForm).Assembly)
        Friend WithEvents LblSearchCampaignName As System.Windows.Forms.Label
        Friend WithEvents TxtCampaignName As System.Windows.Forms.TextBox
        Friend WithEvents CmdSelect As System.Windows.Forms.Button
        Private m_ResultTable As DataTable

        Public Sub New(ByVal session As MELRANIXSession, ByVal parentForm As ISearchListParent, ByVal callerID As String)
            MyBase.New(session, parentForm, callerID)
            LblSearchCampaignName = New Label With {.Name = "LblSearchCampaignName", .Location = New Point(8, 40), .Size = New Size(110, 20)}
            TxtCampaignName = New TextBox With {.Name = "TxtCampaignName", .Location = New Point(120, 38), .Size = New Size(210, 20), .MaxLength = 255}
            CmdSelect = New Button With {.Name = "CmdSelect", .Dock = DockStyle.Left, .Size = New Size(82, 24)}
            Me.Controls.Add(LblSearchCampaignName)
            Me.Controls.Add(TxtCampaignName)
            PanCmdClose.Controls.Add(CmdSelect)
            Me.AcceptButton = CmdSearch
        End Sub

        ''' <summary>The campaign id of the current row of the list, or Nothing.</summary>
        Public ReadOnly Property SelectedCampaignID() As String
            Get
                If m_ResultTable Is Nothing OrElse m_ResultTable.Rows.Count = 0 Then Return Nothing
                Dim currencyMgr As CurrencyManager = CType(Me.BindingContext(m_ResultTable), CurrencyManager)
                If currencyMgr.Position < 0 Then Return Nothing
                Return Formatter.ReplaceNullString(CType(currencyMgr.Current, DataRowView)(CampaignRO.FN_CAMPAIGN_ID))
            End Get
        End Property

        Private Sub CampaignSearchListForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.Text = m_MainFormLabel.GetString("LblSearchCampaignName")
            LblSearchCampaignName.Text = m_MainFormLabel.GetString("LblSearchCampaignName")
            CmdSelect.Text = m_CommonLabel.GetString("LblSelect")
            ' Every campaign is listed at once.
            DoSearch()
        End Sub

        Protected Overrides Sub DoSearch()
            Dim v_campaignHandler As New CampaignHandler(MELRANIXSession)
            Dim criteria As New CampaignRO
            criteria.FLD_CAMPAIGN_NAME = TxtCampaignName.Text
            Try
                m_ResultTable = v_campaignHandler.Search(criteria)
            Finally
                v_campaignHandler.Remove()
            End Try
            DgSearchResult.TableStyles.Clear()
            Dim style As New DataGridTableStyle
            style.MappingName = m_ResultTable.TableName
            style.GridColumnStyles.Add(New DataGridTextBoxColumn With {.MappingName = CampaignRO.FN_CAMPAIGN_NAME, .HeaderText = m_MainFormLabel.GetString("LblCampaignName"), .Width = 180, .NullText = ""})
            style.GridColumnStyles.Add(New DataGridTextBoxColumn With {.MappingName = CampaignRO.FN_CAMPAIGN_DESC, .HeaderText = m_MainFormLabel.GetString("LblCampaignDesc"), .Width = 220, .NullText = ""})
            DgSearchResult.TableStyles.Add(style)
            DgSearchResult.DataSource = m_ResultTable
        End Sub

        Private Sub CmdSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdSelect.Click
            If SelectedCampaignID IsNot Nothing Then
                m_ParentForm.SearchResultReturnAction(Me, m_CallerID)
                Me.Close()
            End If
        End Sub
    End Class
End Namespace
