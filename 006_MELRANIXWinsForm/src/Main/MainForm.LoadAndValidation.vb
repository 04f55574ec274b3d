' Builds the in-memory email table, binds it to the grid and validates edited email cells for the
' main form. The load handler hides the form and applies trial-version restrictions first. It then
' creates dtEmail before language, settings and menu setup, and opens the campaign header only
' when this is not a first-time open. BindingContext entries for dtEmail in InitDataGrid and
' ValidateEmailChange depend on it. Option Compare Text makes plain string "=" comparisons in this
' file case-insensitive.
Option Compare Text

Imports Infrastructure.Formatter
Imports MELRANIX.App.Campaign
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Common
Imports MELRANIX.App.Main
Imports MELRANIX.App.Member.Entity
Imports MELRANIX.App.Sequence
Imports MELRANIX.App.OptOut.Entity
Imports Infrastructure.Application
Imports MELRANIX.App.UI
Imports MELRANIX.WinsForm.Base
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message
Imports MELRANIX.WinsForm.Window
Imports MELRANIX.WinsForm.Popup
Imports MELRANIX.WinsForm.Setting
Imports Dalsadex.WinForms
Imports MELRANIX.WinsForm.Main

Namespace Main
Partial Public Class MainForm
    Inherits BaseForm
    Implements ISearchListParent, ICallableApplication

#Region "Data Member"
    Private dEmail As String
    Private WithEvents bindingManager As BindingManagerBase
#End Region

#Region " Windows Form Designer generated code "
    'Component Reference Constant
    Private Const DG_CUSTOM_6_COL_IDX As Integer = 3 + 7
    ''' <summary>
    ''' Each constant equals n + 4, which is the position of custom field n in the table from
    ''' BuildDTStructure (for example 3 + 7 = 10 for custom 6, 3 + 29 = 32 for custom 28).
    ''' </summary>
    Private Const DG_CUSTOM_7_COL_IDX As Integer = 4 + 7
    Private Const DG_CUSTOM_28_COL_IDX As Integer = 3 + 29
    Private Const DG_CUSTOM_29_COL_IDX As Integer = 4 + 29
    Private Const DG_CUSTOM_11_COL_IDX As Integer = 4 + 11
    Private Const DG_CUSTOM_13_COL_IDX As Integer = 4 + 13
    Private Const DG_CUSTOM_16_COL_IDX As Integer = 4 + 16
    Public dtEmail As DataTable
    Public m_firstTimeOpen As Boolean
#End Region

#Region "Controls"
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents dgEmail As Dalsadex.WinForms.NDataGrid
    Friend WithEvents MenuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExportMail As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExportMailTemp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExportOptOut As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExportOptOutTemp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLangCHS As System.Windows.Forms.MenuItem
#End Region

#Region "Form Events Handle"
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form is kept hidden while the steps below run.
        Visible = False
        Try
            If IsTrailVerson Then
                DisableFunctionsForTrailVersion()
            End If
            EnableMainPage(Not m_firstTimeOpen)
            ' dtEmail must exist before the grid is bound or any email cell is validated, because
            ' both read this shared table.
            dtEmail = BuildDTStructure()

            ChangeInterfaceLanguage(Threading.Thread.CurrentThread.CurrentUICulture.ToString())
            Me.SetControlMaxLength()

            Me.LoadDefaultSettings()
            Me.DisplayMailMergeMenu()
            Me.LoadMenuIconImage()
            If Not m_firstTimeOpen Then
                ShowCampaignHeaderFrom()
            End If

        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub
    Private Sub DisableFunctionsForTrailVersion()
        MenuLangCHS.Visible = False
        MenuExportMail.Enabled = False
        MenuExportMailTemp.Enabled = False
        MenuExportMailTemp.Enabled = False
        MenuExportOptOut.Enabled = False
        MenuExportOptOutTemp.Enabled = False
        ' Toolbar buttons 10 and 11 are given image indexes 32 and 33.
        ToolBar1.Buttons(DG_CUSTOM_6_COL_IDX).ImageIndex = DG_CUSTOM_28_COL_IDX
        ToolBar1.Buttons(DG_CUSTOM_7_COL_IDX).ImageIndex = DG_CUSTOM_29_COL_IDX
    End Sub
#End Region

#Region "Private Procedure and Function"
    Private Sub EnableMainPage(ByVal isEnable As Boolean)
    End Sub
    Private Sub InitDataGrid(ByVal campaignDtlHeaderRO As CampaignDtlRO)
        ' Grid styles are applied before the source is attached, so the grid picks them up when it
        ' binds.
        BuildGridStyle(campaignDtlHeaderRO)
        InvisibleColumns(dtEmail)
        dgEmail.DataSource = dtEmail
        dgEmail.Refresh()
        ' Kept in a WithEvents field so this form can handle position and binding events for the
        ' grid's source.
        bindingManager = Me.BindingContext(dgEmail.DataSource)
        Dim currencyMgr As CurrencyManager
        currencyMgr = Me.BindingContext(dgEmail.DataSource)
        ' A DataTable source is bound through a DataView, so the cast holds, and turning off
        ' AllowDelete stops users from deleting rows through the grid.
        CType(currencyMgr.List, DataView).AllowDelete = False
    End Sub
    Public ReadOnly Property GetMainOptOut() As OptOutTO
        Get
            Return GetOptOutList()
        End Get
    End Property
#End Region

#Region "Validation"
    ''' <summary>
    ''' The checks run in order (empty, format, length, duplicate), and each one adds its own
    ''' message to messagelist. The first failure stops the chain, so at most one of these checks
    ''' reports. The pending edit on dtEmail is ended only after every check passes.
    ''' </summary>
    Private Function ValidateEmailChange(ByVal row As Integer, ByRef messagelist As MessageList, ByVal strCellValue As String) As Boolean
        If Validator.ChkEmpty(strCellValue, dEmail, messagelist) Then
            If Validator.chkEmail(strCellValue, dEmail, True, messagelist, Nothing) Then
                If Validator.ChkLength(strCellValue, Infrastructure.InfConstant.LENGTH_EMAIL, dEmail, messagelist) Then
                    If Not IsEmailDuplicate(strCellValue, messagelist) Then
                        CType(BindingContext.Item(dtEmail), CurrencyManager).EndCurrentEdit()
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Matching trims and lower-cases both sides. With index 0 the scan covers the whole table,
    ''' including the row holding the value, so one match is expected and a duplicate needs two.
    ''' With a later index only the following rows are scanned, so one match is enough. For example,
    ''' with rows "a@x", " A@x", "b@x", checking "a@x" from 0 counts 2 and from 1 counts 1; both
    ''' report a duplicate. An index past the last row returns False.
    ''' </summary>
    Private Function IsEmailDuplicate(ByVal strEmail As String, ByRef messagelist As MessageList, Optional ByVal index As Integer = 0) As Boolean
        Dim duplicateCount As Integer = 0
        If index <= dtEmail.Rows.Count - 1 Then
            For i As Long = index To dtEmail.Rows.Count - 1
                If ReplaceNullString(dtEmail.Rows(i)(CampaignDtlImportRO.FN_EMAIL)).Trim.ToLower = strEmail.Trim.ToLower Then
                    duplicateCount += 1
                End If
            Next
            ' A single-row table never reports a duplicate, whatever the count.
            If IIf(index = 0, duplicateCount > 1, duplicateCount >= 1) And dtEmail.Rows.Count > 1 Then
                messagelist.AddMessage(String.Format(MessageHelper.GetMessageText(68), strEmail))
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' tableTO is late-bound, so any object with a matching Search method works, and a missing
    ''' method fails at run time. The result is True when Search returns at least one match.
    ''' </summary>
    Private Function CheckEmailMatch(ByVal tableTO As Object, ByRef msgList As MessageList, ByVal value As String, ByVal fieldName As Object) As Boolean
        Dim matches As Object = New ArrayList
        matches = tableTO.Search(fieldName, value, True)
        If matches.count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub SetSaveAsEnable(ByVal status As Boolean)
        MenuSaveAs.Enabled = status
    End Sub

    Private Sub SetRemoveCampaignEnable(ByVal status As Boolean)
        MenuRemoveCampaign.Enabled = status
    End Sub
#End Region

#Region "Helper Function and Procedure"
    ''' <summary>
    ''' Columns come out in this order: 0 subscribe, 1 dead-email, 2 status, 3 email, 4 user name,
    ''' then custom 1 to 30 at positions 5 to 34. New rows default to subscribed "1", dead-email "0"
    ''' and the not-sent status.
    ''' </summary>
    Private Function BuildDTStructure() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add(CampaignDtlRO.FN_SUBSCRIBE)
        dt.Columns(CampaignDtlRO.FN_SUBSCRIBE).DefaultValue = "1"

        dt.Columns.Add(CampaignDtlRO.FN_DEAD_EMAIL)
        dt.Columns(CampaignDtlRO.FN_DEAD_EMAIL).DefaultValue = "0"

        dt.Columns.Add(CampaignDtlRO.FN_STATUS)
        dt.Columns(CampaignDtlRO.FN_STATUS).DefaultValue = Infrastructure.InfConstant.STR_STATUS_NOTSENT


        dt.Columns.Add(CampaignDtlImportRO.FN_EMAIL)
        dt.Columns.Add(CampaignDtlImportRO.FN_USER_NAME)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_1)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_2)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_3)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_4)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_5)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_6)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_7)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_8)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_9)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_10)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_11)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_12)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_13)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_14)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_15)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_16)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_17)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_18)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_19)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_20)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_21)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_22)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_23)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_24)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_25)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_26)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_27)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_28)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_29)
        dt.Columns.Add(CampaignDtlImportRO.FN_CUSTOM_30)

        ' Columns added by name are strings, so assigning a value longer than 255 characters
        ' throws. The three flag columns before the email column are left without a limit.
        dt.Columns(3).MaxLength = 255
        For iCount As Integer = 4 To dt.Columns.Count - 1
            dt.Columns(iCount).MaxLength = 255
        Next
        Return dt
    End Function

#End Region

End Class
End Namespace
