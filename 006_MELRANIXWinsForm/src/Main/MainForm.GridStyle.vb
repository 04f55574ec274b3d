' Sets up how the email grid dgEmail shows campaign detail rows, and reads that setup back.
' BuildGridStyle builds a small status lookup table and a DataGridTableStyle holding two check box
' columns, a status combo column, email and user name text columns, and thirty custom text
' columns. It then replaces the grid's table styles with this one and applies the shared grid
' formatting from UIUtility. The header texts come from the CampaignDtlRO passed in, and the
' column mapping names come from constants on CampaignDtlRO and CampaignDtlImportRO.
' IsCustomFieldEmpty reads TableStyles(0) of dgEmail, so BuildGridStyle must have run first.
Imports MELRANIX.WinsForm.Main
Imports Dalsadex.WinForms
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign.Process
Imports Infrastructure.DataAccess
Imports Infrastructure.GUI
Imports Infrastructure.Web.WebConfiguration
Imports Infrastructure.Web
Imports MELRANIX.WinsForm.Common


Namespace Main
Partial Public Class MainForm
    Inherits Base.BaseForm
    Implements Common.ISearchListParent, Infrastructure.Application.ICallableApplication

    ''' <summary>
    ''' dSent, dNotSent, dError and dIgnore are the texts the status combo shows for the codes "0",
    ''' "1", "2" and "3", in that order.
    ''' </summary>
    Private dSent As String
    Private dNotSent As String
    Private dError As String
    Private dIgnore As String
    ''' <summary>
    ''' dStatus and desc name the two columns of the status lookup table. They must differ, since
    ''' DataColumnCollection rejects a duplicate column name.
    ''' </summary>
    Private dStatus As String
    Private desc As String

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Builds one table style and installs it on dgEmail. Columns appear in the order they are
    ''' added, so the grid shows subscribe, dead email, status, email and user name at indexes 0 to
    ''' 4, then the custom fields at 5 to 34, which is 35 columns in all.
    ''' </summary>
    Private Sub BuildGridStyle(ByVal campaignDtlHeaderRO As CampaignDtlRO)
        ' Column 0 of this table holds the status code and column 1 its display text. The combo
        ' column later picks them by position, so their names from dStatus and desc are not needed
        ' past this point.
        Dim datasetStatus As New DataTable
        datasetStatus.Columns.Add(dStatus)
        datasetStatus.Columns.Add(desc)

        Dim row As DataRow

        ' Codes are stored as strings "0" to "3". The combo column pairs each code with its text
        ' through ValueMember and DisplayMember.
        row = datasetStatus.NewRow()
        row(0) = "0"
        row(1) = dSent
        datasetStatus.Rows.Add(row)

        row = datasetStatus.NewRow()
        row(0) = "1"
        row(1) = dNotSent
        datasetStatus.Rows.Add(row)

        row = datasetStatus.NewRow()
        row(0) = "2"
        row(1) = dError
        datasetStatus.Rows.Add(row)

        row = datasetStatus.NewRow()
        row(0) = "3"
        row(1) = dIgnore
        datasetStatus.Rows.Add(row)


        Dim style As New DataGridTableStyle

        Dim cbxColumn As New DataGridCheckBoxColumn
        Dim cmbColumn As New DataGridComboBoxColumn
        Dim txtColumn As New DataGridTextBoxColumn

        ' Each column gets a fresh instance before it is configured and added. Reusing an instance
        ' that is already added would make the next With block change that earlier column instead.
        cbxColumn = New DataGridCheckBoxColumn
        With cbxColumn
            .MappingName = CampaignDtlRO.FN_SUBSCRIBE
            .HeaderText = campaignDtlHeaderRO.FLD_SUBSCRIBE
            .Alignment = HorizontalAlignment.Center
            ' The check box switches the bound value between the strings "1" and "0", so the
            ' FN_SUBSCRIBE data is expected to hold those strings.
            .TrueValue = "1"
            .FalseValue = "0"
            .Width = 80
            ' The column is set to offer no null state, and NullValue "0" pairs a null cell with
            ' the unchecked value.
            .AllowNull = False
            .NullText = ""
            .NullValue = "0"
        End With
        style.GridColumnStyles.Add(cbxColumn)

        cbxColumn = New DataGridCheckBoxColumn
        With cbxColumn
            ' Uses the same "1"/"0" check box settings as the subscribe column, here for the dead
            ' email flag.
            .MappingName = CampaignDtlRO.FN_DEAD_EMAIL
            .HeaderText = campaignDtlHeaderRO.FLD_DEAD_EMAIL
            .Alignment = HorizontalAlignment.Center
            .TrueValue = "1"
            .FalseValue = "0"
            .Width = 80
            .AllowNull = False
            .NullText = ""
            .NullValue = "0"
        End With
        style.GridColumnStyles.Add(cbxColumn)

        cmbColumn = New DataGridComboBoxColumn
        With cmbColumn
            ' The status column is bound to the lookup table built above, so the cell value is a
            ' code and the combo shows its text.
            .MappingName = CampaignDtlRO.FN_STATUS
            .HeaderText = campaignDtlHeaderRO.FLD_STATUS
            .Width = 100
            .DataSource = datasetStatus
            ' Index 1 is the description and index 0 is the code. Swapping these indexes would
            ' store descriptions in the data and show the codes.
            .DisplayMember = datasetStatus.Columns(1).ColumnName
            .ValueMember = datasetStatus.Columns(0).ColumnName
            .NullText = ""
            ' DropDownList limits editing to the four listed statuses, with no free text.
            .DropDownStyle = ComboBoxStyle.DropDownList
        End With
        style.GridColumnStyles.Add(cmbColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            ' From here on the mapping names come from CampaignDtlImportRO, while the headers
            ' still come from the header object passed in.
            .MappingName = CampaignDtlImportRO.FN_EMAIL
            .HeaderText = campaignDtlHeaderRO.FLD_EMAIL
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_USER_NAME
            .HeaderText = campaignDtlHeaderRO.FLD_USER_NAME
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            ' The custom fields run in order from FN_CUSTOM_1 to FN_CUSTOM_30, each 150 wide.
            ' Custom field N lands at grid index N + 4, for example CUSTOM_1 at 5 and CUSTOM_30 at
            ' 34.
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_1
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_1
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_2
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_2
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_3
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_3
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_4
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_4
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_5
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_5
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_6
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_6
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_7
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_7
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_8
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_8
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_9
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_9
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_10
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_10
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_11
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_11
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_12
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_12
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_13
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_13
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_14
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_14
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_15
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_15
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_16
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_16
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_17
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_17
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_18
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_18
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_19
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_19
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_20
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_20
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_21
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_21
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_22
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_22
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_23
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_23
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_24
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_24
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_25
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_25
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_26
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_26
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_27
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_27
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_28
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_28
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_29
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_29
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        txtColumn = New DataGridTextBoxColumn
        With txtColumn
            .MappingName = CampaignDtlImportRO.FN_CUSTOM_30
            .HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_30
            .Width = 150
            .NullText = ""
        End With
        style.GridColumnStyles.Add(txtColumn)

        ' Rows alternate between the default back color and light blue. This is set before the
        ' style is attached.
        style.AlternatingBackColor = Color.LightBlue

        ' Clearing first means repeated calls replace the style instead of stacking styles. After
        ' this, TableStyles(0) is the style just built, which IsCustomFieldEmpty relies on.
        dgEmail.TableStyles.Clear()
        dgEmail.TableStyles.Add(style)

        ' Called after the style is attached to dgEmail, so the shared formatting works on the
        ' installed style.
        UIUtility.ApplyDataGridFormatToTableStyle(dgEmail, True)

    End Sub

    ''' <summary>
    ''' Returns True at the first column style, among as many as dtEmail has columns, whose Width is
    ''' 0, and returns False otherwise. BuildGridStyle sets every width to 80, 100 or 150, so True
    ''' only comes from a width set to 0 after it.
    ''' </summary>
    Private Function IsCustomFieldEmpty() As Boolean
        Dim i As Integer
        ' GridColumnStyles(i) is read once per dtEmail column, so dtEmail must not have more
        ' columns than the 35 styles. If dtEmail has no columns, the loop is skipped and the
        ' result is False.
        For i = 0 To dtEmail.Columns.Count - 1
            If dgEmail.TableStyles(0).GridColumnStyles(i).Width = 0 Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
End Namespace
