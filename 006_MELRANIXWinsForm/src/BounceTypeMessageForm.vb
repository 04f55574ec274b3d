' Shows a read-only grid that lists bounce types with their messages, which are fetched through
' BounceMsgListHandler. On load, the form first sets its localized labels. It then binds an empty
' two-column table with a table style, and finally appends the fetched active records to that same
' bound table. The order is required because LoadBounceMsgListData writes into whatever table the
' grid currently holds. The bounce type column is a read-only combo box that shows stored values 0
' and 1 as localized dead or not-dead email labels.
Imports Infrastructure.GUI
Imports Infrastructure.Application
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.App.BounceMsgDtl.Entity
Imports MELRANIX.App.BounceMsgDtl.Handler
Imports MELRANIX.App.BounceMsgList.Entity
Imports MELRANIX.App.BounceMsgList.Handler

Public Class BounceTypeMessageForm

    Inherits MELRANIX.WinsForm.Base.BaseForm
    ''' <summary>
    ''' Supplies the form title, column headers and combo box texts from the MainLabel resources of
    ''' this assembly.
    ''' </summary>
    Private m_MainFormLabel As System.Resources.ResourceManager = New System.Resources.ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(BounceTypeMessageForm).Assembly)

    Public Sub New(ByVal session As MELRANIX.WinsForm.Common.MELRANIXSession)
        MyBase.New(session)
        Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
        Me.InitializeComponent()

        '    Add any initialization after the InitializeComponent() call.

    End Sub

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Runs in this order so that the grid already has its style and an empty bound table before
    ''' any rows are added.
    ''' </summary>
    Private Sub BounceTypeMessageForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadLabel()
            InitDataGrid()
            LoadDataToGrid()

        Catch ex As System.Exception

            Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)

        End Try

    End Sub

    Private Sub LoadDataToGrid()
        ' The returned table is normally the same object already bound by InitDataGrid, now
        ' holding the new rows, so this assignment rebinds it rather than replacing its data.
        dgBounceType.DataSource = LoadBounceMsgListOnGrid()
        dgBounceType.Refresh()

        Dim cm As CurrencyManager
        ' A bound DataTable is exposed through its DataView. Setting AllowNew to False on it hides
        ' the grid's blank add-row.
        cm = CType(BindingContext(dgBounceType.DataSource), CurrencyManager)
        Dim dv As DataView

        dv = CType(cm.List, DataView)
        dv.AllowNew = False

    End Sub

    Private Function LoadBounceMsgListOnGrid() As DataTable
        Dim bounceMsgListInTO As BounceMsgListTO
        Dim bounceMsgListHandler As BounceMsgListHandler
        Try

            bounceMsgListHandler = New BounceMsgListHandler(m_MELRANIXSession)

            bounceMsgListInTO = bounceMsgListHandler.FindDtlByField4BounceTypeMessage

            Return LoadBounceMsgListData(bounceMsgListInTO)

        Catch ex As System.Exception

            Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            ' On failure the grid's current table is returned, so the caller rebinds it unchanged.
            Return CType(dgBounceType.DataSource, DataTable)

        Finally
            ' Releases the handler whether or not the fetch succeeded.
            bounceMsgListHandler.Remove()
        End Try

    End Function

    Private Function BuildDTStructure() As DataTable
        Dim dt As New DataTable

        ' Column names come from the same constants used as MappingName in BuildGridStyle. A
        ' mismatch would leave a styled column unbound.
        dt.Columns.Add(BounceMsgListRO.FN_BOUNCE_TYPE)
        dt.Columns.Add(BounceMsgListRO.FN_BOUNCE_MSG)

        Return dt
    End Function

	Private Sub InitDataGrid()
        Dim dt As DataTable

        dt = BuildDTStructure()
        BuildGridStyle()
        dgBounceType.DataSource = dt
        dgBounceType.Refresh()
    End Sub

    Private Sub LoadLabel()
		Me.Text = m_MainFormLabel.GetString("LblBounceTypeMessageList")
		Me.CmdClose.Text = m_CommonLabel.GetString("LblCancel")
	End Sub

	Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
		Try
			Me.Close()

		Catch ex As System.Exception

			Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)

		End Try
    End Sub

    ''' <summary>
    ''' Appends one row per active record to the grid's current table and never clears it. For
    ''' example, with two rows already present and three active records, the table ends with five
    ''' rows. With zero active records the loop does not run and the table is returned as is.
    ''' </summary>
    Public Function LoadBounceMsgListData(ByVal bounceMsgListInTO As BounceMsgListTO) As DataTable
        Dim dt As DataTable
        Dim rowIndex As Integer

        dt = CType(dgBounceType.DataSource, DataTable)

        'loop through all active record, to place all data on datagrid.
        Dim dr As DataRow
        For rowIndex = 0 To bounceMsgListInTO.ActiveRecordCount - 1
            'Get the active record
            Dim bounceMsgListItem As BounceMsgListRO = bounceMsgListInTO.ActiveRecord(rowIndex)

            'Load data to the grid
            dr = dt.NewRow()
            dr(BounceMsgListRO.FN_BOUNCE_TYPE) = bounceMsgListItem.FLD_BOUNCE_TYPE
            dr(BounceMsgListRO.FN_BOUNCE_MSG) = bounceMsgListItem.FLD_BOUNCE_MSG
            dt.Rows.Add(dr)

        Next

        Return dt
    End Function

    Private Sub BuildGridStyle()

        Dim dtIsDeadEmail As New DataTable
        dtIsDeadEmail.Columns.Add(m_MainFormLabel.GetString("LblDeadEmail"))
        dtIsDeadEmail.Columns.Add(m_MainFormLabel.GetString("LblNotDeadEmail"))

        Dim dr As DataRow = dtIsDeadEmail.NewRow()
        ' Rows map stored value 0 to the dead email label and value 1 to the not-dead label. The
        ' combo box displays column 1 for a cell whose value matches column 0.
        dr(0) = 0
        dr(1) = m_MainFormLabel.GetString("LblDeadEmail")
        dtIsDeadEmail.Rows.Add(dr)

        dr = dtIsDeadEmail.NewRow()
        dr(0) = 1
        dr(1) = m_MainFormLabel.GetString("LblNotDeadEmail")
        dtIsDeadEmail.Rows.Add(dr)

        Dim ts As New DataGridTableStyle()

        Dim isDeadEmailColumn As New Dalsadex.WinForms.DataGridComboBoxColumn()
        ' Binds to the bounce type column, so a cell shows a label instead of the raw 0 or 1.
        isDeadEmailColumn.MappingName = MELRANIX.App.BounceMsgList.Entity.BounceMsgListRO.FN_BOUNCE_TYPE
        isDeadEmailColumn.HeaderText = m_MainFormLabel.GetString("LblBounceType")
        isDeadEmailColumn.Width = 80
        isDeadEmailColumn.DataSource = dtIsDeadEmail
        isDeadEmailColumn.DisplayMember = dtIsDeadEmail.Columns(1).ColumnName
        isDeadEmailColumn.ValueMember = dtIsDeadEmail.Columns(0).ColumnName
        isDeadEmailColumn.NullText = ""
        isDeadEmailColumn.ReadOnly = True
        ts.GridColumnStyles.Add(isDeadEmailColumn)


        Dim msgListColumn As New DataGridTextBoxColumn()
        msgListColumn.MappingName = MELRANIX.App.BounceMsgList.Entity.BounceMsgListRO.FN_BOUNCE_MSG
        msgListColumn.HeaderText = m_MainFormLabel.GetString("LblBounceTypeMessageList")
        msgListColumn.Width = 180
        msgListColumn.Alignment = HorizontalAlignment.Left
        msgListColumn.NullText = ""
        msgListColumn.ReadOnly = True
        ts.GridColumnStyles.Add(msgListColumn)

        ts.AlternatingBackColor = Color.LightBlue

        Me.dgBounceType.TableStyles.Clear()
        Me.dgBounceType.TableStyles.Add(ts)
        ' Applies the shared grid formatting after the style has been attached, so that it acts on
        ' this style.
        UIUtility.ApplyDataGridFormatToTableStyle(Me.dgBounceType, True)

    End Sub


End Class
