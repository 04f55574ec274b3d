' Lets the user review bounced addresses and undetermined bounce mails and act on them. On load
' the form sets its captions, fills the two drop-downs, builds two string-column tables with
' matching grid styles, binds them, and fills them through a BounceListHandler. The order of the
' drop-down items is what the index checks in SelectionChange and DoUpdateEditAction rely on. The
' bounce grid's "Action" column is the per-row tick box: CbxSelect sets it in bulk, and CmdConfirm
' sends the whole table to the handler, reloads both grids and, for the keep action, copies the
' ticks into m_MainForm's email table. Rows deleted from the undetermined grid only leave the
' table and queue their .eml path in m_EmailClear; the handler update and the file deletions
' happen together when Save is confirmed.
Imports System.Resources

Imports Dalsadex.WinForms
Imports MELRANIX.App.BounceList.Entity
Imports MELRANIX.WinsForm.Common

Namespace Main
Public Class BounceListUpdateForm
    Inherits MELRANIX.WinsForm.Base.BaseForm

#Region "Declaration"

    ''' <summary>
    ''' Both label sets are read from resources embedded in the assembly that defines this form.
    ''' </summary>
    Private m_MainFormLabel As New ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(BounceListUpdateForm).Assembly)
    Private m_MenuFormLabel As New ResourceManager("MELRANIX.WinsForm.MenuLabel", GetType(BounceListUpdateForm).Assembly)
    ''' <summary>
    ''' Paths of .eml files whose rows were deleted from the undetermined grid;
    ''' DeleteUndetermineRecord appends to it, and DoSaveAsEditAction deletes each listed file after
    ''' the handler update.
    ''' </summary>
    Private m_EmailClear As New ArrayList
    ''' <summary>
    ''' Set by the caller; RefreshMainScreen writes into its dtEmail table and calls CalTotalCount,
    ''' so it must be assigned before the keep action runs.
    ''' </summary>
    Public m_MainForm As MainForm

    ''' <summary>
    ''' Result of the last undetermined-list query, kept so DoSaveAsEditAction can hand it back to
    ''' the handler together with the edited table.
    ''' </summary>
    Private m_BounceUndetermineListTO As BounceUndetermineListTO
#End Region

#Region "Constructor"
    Public Sub New(ByVal session As MELRANIXSession)
        MyBase.New(session)

        Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
        InitializeComponent()

    End Sub
#End Region

#Region "Page Event"
    ''' <summary>
    ''' Order matters: InitDataGrid binds the empty tables that LoadDataToGrid then clears and fills
    ''' through the grids' DataSource, so loading before InitDataGrid would find no bound table.
    ''' </summary>
    Private Sub BounceListUpdateForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            'Load Label
            LoadLabel()

            'Init combox
            InitCombox()

            'Init Grid Doc List
            InitDataGrid()

            LoadDataToGrid()


            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

    Private Sub LoadLabel()
        Me.Text = m_MenuFormLabel.GetString("MenuBounceManagement")

        CmdClose.Text = m_CommonLabel.GetString("LblCancel")

        LblSelect.Text = m_CommonLabel.GetString("LblSelect")
        LblAction.Text = m_CommonLabel.GetString("LblAction")

        CmdSave.Text = m_CommonLabel.GetString("LblSave")
        CmdDelete.Text = m_CommonLabel.GetString("LblDelete")

        LblRemark.Text = m_CommonLabel.GetString("LblRemark") & ":"

        Me.GrpBounceList.Text = m_MainFormLabel.GetString("LblBounceList")
        Me.GrpUndetermineBounceList.Text = m_MainFormLabel.GetString("LblUndetermineBounceList")


        Me.LblMarkDeadCheckedMsg.Text = m_MainFormLabel.GetString("LblMarkDeadCheckedMsg")
        Me.LblMarkDeadUnCheckedMsg.Text = m_MainFormLabel.GetString("LblMarkDeadUnCheckedMsg")

        Me.CmdConfirm.Text = m_MainFormLabel.GetString("CmdConfirmAction")

    End Sub

    ''' <summary>
    ''' Each item's position is its meaning. In CbxAction, 0 keeps the list and 1 to 4 are clear
    ''' modes passed on as numbers; in CbxSelect, 0 to 3 are all, none, hard bounce and soft bounce.
    ''' Inserting or reordering items changes what DoUpdateEditAction and SelectionChange do.
    ''' </summary>
    Private Sub InitCombox()
        CbxAction.Items.Clear()
        CbxAction.Items.Add(m_MainFormLabel.GetString("LblBounceKeep"))
        CbxAction.Items.Add(m_MainFormLabel.GetString("LblBounceClearAll"))
        CbxAction.Items.Add(m_MainFormLabel.GetString("LblBounceClearSelect"))
        CbxAction.Items.Add(m_MainFormLabel.GetString("LblBounceClearDead"))
        CbxAction.Items.Add(m_MainFormLabel.GetString("LblBounceClearSoft"))

        CbxSelect.Items.Clear()
        CbxSelect.Items.Add(m_MainFormLabel.GetString("LklAll"))
        CbxSelect.Items.Add(m_MainFormLabel.GetString("LklNone"))
        CbxSelect.Items.Add(m_MainFormLabel.GetString("LklDeadEmail"))
        CbxSelect.Items.Add(m_MainFormLabel.GetString("LklSoftBounce"))
    End Sub
    ''' <summary>
    ''' Columns are added by name only, so every column holds strings; the grid's tick box and the
    ''' main form's dead-email flag both work with the strings "0" and "1".
    ''' </summary>
    Private Function BuildDTStructure() As DataTable
        Dim dtTable As New DataTable

        dtTable.Columns.Add(BounceListRO.FN_EMAIL)
        dtTable.Columns.Add(BounceListRO.FN_LAST_MODIFY_DTTM)
        dtTable.Columns.Add(BounceListRO.FN_COUNT_HARD_BOUNCE)
        dtTable.Columns.Add(BounceListRO.FN_COUNT_SOFT_BOUNCE)
        dtTable.Columns.Add(BounceListRO.FN_BOUNCE_TYPE)
        dtTable.Columns.Add("Action")
        ' New rows start unticked, matching the tick column's FalseValue.
        dtTable.Columns("Action").DefaultValue = "0"
        dtTable.Columns.Add(BounceListRO.FN_EMAIL_SUBJECT)
        dtTable.Columns.Add(BounceListRO.FN_EMAIL_CONTENT)

        ' A row made by NewRow starts as a hard bounce; LoadBounceListData overwrites this value
        ' for every row it loads.
        dtTable.Columns(BounceListRO.FN_BOUNCE_TYPE).DefaultValue = Infrastructure.InfConstant.BOUNCE_HARD_TYPE.ToString

        Return dtTable
    End Function

    ''' <summary>
    ''' Builds the bounce grid's display style: a tick column, a read-only bounce-type combo, then
    ''' text columns. The order in which styles are added fixes the column indexes used elsewhere;
    ''' dgBounceList_MouseMove reads columns 6 and 7, which are subject and content.
    ''' </summary>
    Private Sub BuildGridStyle()
        Dim dtBounceType As DataTable
        Dim drComb As DataRow
        dtBounceType = New DataTable
        ' A two-row lookup table for the bounce-type combo: column 0 holds the stored value and
        ' column 1 the text shown. The localised labels serve as column names, so the two label
        ' strings must differ or the second Columns.Add throws.
        dtBounceType.Columns.Add(m_MainFormLabel.GetString("LblDeadEmail"))
        dtBounceType.Columns.Add(m_MainFormLabel.GetString("LblNotDeadEmail"))

        ' A stored "0" shows as the dead-email label and a stored "1" as the not-dead label.
        drComb = dtBounceType.NewRow
        drComb(0) = "0"
        drComb(1) = m_MainFormLabel.GetString("LblDeadEmail")
        dtBounceType.Rows.Add(drComb)

        drComb = dtBounceType.NewRow
        drComb(0) = "1"
        drComb(1) = m_MainFormLabel.GetString("LblNotDeadEmail")
        dtBounceType.Rows.Add(drComb)

        Dim ts As DataGridTableStyle = New DataGridTableStyle
        Dim boolCol As DataGridCheckBoxColumn

        'Select Column
        boolCol = New DataGridCheckBoxColumn
        boolCol.MappingName = "Action"
        boolCol.HeaderText = m_CommonLabel.GetString("LblSelect")
        boolCol.Alignment = HorizontalAlignment.Center
        ' Ticking writes "1" and unticking writes "0" into the Action column; only a cell holding
        ' exactly "1" shows as ticked.
        boolCol.TrueValue = "1"
        boolCol.FalseValue = "0"
        boolCol.Width = 40
        ' With AllowNull off there is no indeterminate third state, so a click only toggles
        ' between "1" and "0".
        boolCol.AllowNull = False
        boolCol.NullText = ""
        boolCol.NullValue = "0"
        ts.GridColumnStyles.Add(boolCol)

        'Bounce Type Column
        Dim colBounceType As New DataGridComboBoxColumn
        colBounceType.MappingName = BounceListRO.FN_BOUNCE_TYPE
        colBounceType.HeaderText = m_MainFormLabel.GetString("LblBounceType")
        colBounceType.Alignment = HorizontalAlignment.Center
        colBounceType.Width = 90
        colBounceType.DataSource = dtBounceType
        colBounceType.DisplayMember = dtBounceType.Columns(1).ColumnName
        colBounceType.ValueMember = dtBounceType.Columns(0).ColumnName
        colBounceType.NullText = ""
        ' Users cannot change the bounce type in the grid; the combo only translates the stored
        ' value into its label.
        colBounceType.ReadOnly = True
        ts.GridColumnStyles.Add(colBounceType)


        'Email Column
        Dim emailColumn As New DataGridTextBoxColumn
        emailColumn.MappingName = BounceListRO.FN_EMAIL
        emailColumn.HeaderText = m_MainFormLabel.GetString("Email")
        emailColumn.Width = 140
        emailColumn.NullText = ""
        emailColumn.ReadOnly = True
        ts.GridColumnStyles.Add(emailColumn)

        Dim dtf As New Globalization.DateTimeFormatInfo
        Dim lastModifyColumn As New DataGridTextBoxColumn
        lastModifyColumn.MappingName = BounceListRO.FN_LAST_MODIFY_DTTM
        lastModifyColumn.HeaderText = m_MainFormLabel.GetString("LblLastModifyDate")
        lastModifyColumn.Width = 100
        lastModifyColumn.Alignment = HorizontalAlignment.Center
        lastModifyColumn.NullText = ""
        lastModifyColumn.ReadOnly = True
        ts.GridColumnStyles.Add(lastModifyColumn)

        'Hide hard bounce column
        Dim hardBounceColumn As New DataGridTextBoxColumn
        hardBounceColumn.MappingName = BounceListRO.FN_COUNT_HARD_BOUNCE
        hardBounceColumn.HeaderText = ""
        ' Zero width hides the hard-bounce count but keeps its style in the list, so it still
        ' takes index 4 and the columns after it keep their positions.
        hardBounceColumn.Width = 0
        hardBounceColumn.Alignment = HorizontalAlignment.Center
        hardBounceColumn.NullText = ""
        hardBounceColumn.ReadOnly = True
        ts.GridColumnStyles.Add(hardBounceColumn)

        Dim totalBounceColumn As New DataGridTextBoxColumn
        ' Mapped to the soft-bounce column, but LoadBounceListData stores hard plus soft there,
        ' which is why the header uses the total-count label.
        totalBounceColumn.MappingName = BounceListRO.FN_COUNT_SOFT_BOUNCE
        totalBounceColumn.HeaderText = m_MainFormLabel.GetString("LblTotBounceCount")
        totalBounceColumn.Width = 105
        totalBounceColumn.Alignment = HorizontalAlignment.Center
        totalBounceColumn.NullText = ""
        totalBounceColumn.ReadOnly = True
        ts.GridColumnStyles.Add(totalBounceColumn)

        Dim subjectColumn As New DataGridTextBoxColumn
        subjectColumn.MappingName = BounceListRO.FN_EMAIL_SUBJECT
        subjectColumn.HeaderText = m_MainFormLabel.GetString("LblSubject")
        subjectColumn.Width = 120
        subjectColumn.NullText = ""
        subjectColumn.ReadOnly = True
        ts.GridColumnStyles.Add(subjectColumn)

        Dim contentColumn As New DataGridTextBoxColumn
        contentColumn.MappingName = BounceListRO.FN_EMAIL_CONTENT
        contentColumn.HeaderText = m_MainFormLabel.GetString("LblEmailContent")
        contentColumn.Width = 120
        contentColumn.NullText = ""
        contentColumn.ReadOnly = True
        ts.GridColumnStyles.Add(contentColumn)

        ts.AlternatingBackColor = System.Drawing.Color.LightBlue

        dgBounceList.TableStyles.Clear()
        dgBounceList.TableStyles.Add(ts)

        Infrastructure.GUI.UIUtility.ApplyDataGridFormatToTableStyle(dgBounceList, True)
    End Sub

#End Region

    ''' <summary>
    ''' Click handler of the "Read" button column, wired up in BuildUndetermineGridStyle; e.Row is
    ''' the clicked grid row. A failure to launch is logged and shown rather than raised.
    ''' </summary>
    Private Sub ReadEmail(ByVal sender As Object, ByVal e As DataGridButtonColumn.DataGridColumnClickArgs)
        Try
            ' Column 4 is the zero-width Path column. Process.Start hands the .eml path to the
            ' shell, so it opens in whatever program the file type is associated with; elsewhere
            ' than Windows the desktop's opener (xdg-open) does, given the path in the system's own
            ' separators. Reordering the column styles breaks this index.
            Dim strPath As String = dgUndetermine.Item(e.Row, 4).ToString
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                ' The backslashes written by LoadBounceUndetermineListData become forward slashes,
                ' and quotes around the path keep any spaces inside one argument.
                System.Diagnostics.Process.Start("xdg-open", """" & strPath.Replace("\"c, "/"c) & """")
            Else
                System.Diagnostics.Process.Start(strPath)
            End If

        Catch ex As Exception
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Table styles are built before each DataSource is set. The CurrencyManager of a bound
    ''' DataTable lists a DataView, and turning off AllowNew and AllowDelete removes the append row
    ''' and keyboard deletion, so users cannot add or remove rows by editing; the load methods and
    ''' DeleteUndetermineRecord change the table directly instead.
    ''' </summary>
    Private Sub InitDataGrid()
        'Bounce List
        Dim tmpTable As DataTable = BuildDTStructure()
        BuildGridStyle()

        dgBounceList.DataSource = tmpTable
        dgBounceList.Refresh()

        'Set AddNew and remove function = false
        Dim currencyManager As System.Windows.Forms.CurrencyManager = Me.BindingContext(dgBounceList.DataSource)
        CType(currencyManager.List, DataView).AllowNew = False
        CType(currencyManager.List, DataView).AllowDelete = False


        'Undetermine List
        tmpTable = BuildUndetermineDTStructure()
        BuildUndetermineGridStyle()

        dgUndetermine.DataSource = tmpTable
        dgUndetermine.Refresh()

        'Set AddNew and remove function = false
        currencyManager = Me.BindingContext(dgUndetermine.DataSource)
        CType(currencyManager.List, DataView).AllowNew = False
        CType(currencyManager.List, DataView).AllowDelete = False
    End Sub



    ''' <summary>
    ''' Six string columns. "Path" is computed in LoadBounceUndetermineListData, while "Read" is
    ''' never filled and exists only so the button column has a column to map to.
    ''' </summary>
    Private Function BuildUndetermineDTStructure() As DataTable
        Dim dtTable As New DataTable

        dtTable.Columns.Add(BounceUndetermineListRO.FN_EMAIL_ID)
        dtTable.Columns.Add(BounceUndetermineListRO.FN_EMAIL_SENT_FROM)
        dtTable.Columns.Add(BounceUndetermineListRO.FN_EMAIL_SUBJECT)
        dtTable.Columns.Add(BounceUndetermineListRO.FN_EMAIL_CONTENT)
        dtTable.Columns.Add("Path")
        dtTable.Columns.Add("Read")
        Return dtTable
    End Function

    Private Sub BuildUndetermineGridStyle()
        Dim ts As New DataGridTableStyle


        'EMAIL HIDE Column
        Dim mailID As New DataGridTextBoxColumn
        mailID.MappingName = BounceUndetermineListRO.FN_EMAIL_ID
        mailID.HeaderText = ""
        mailID.Width = 0
        mailID.Alignment = HorizontalAlignment.Left
        mailID.NullText = ""
        ' The hosted edit TextBox is disabled, so these cells cannot be typed into.
        mailID.TextBox.Enabled = False
        ts.GridColumnStyles.Add(mailID)

        'Sent From Column
        Dim sentFrom As New DataGridTextBoxColumn
        sentFrom.MappingName = BounceUndetermineListRO.FN_EMAIL_SENT_FROM
        sentFrom.HeaderText = m_MainFormLabel.GetString("LblSendFrom")
        sentFrom.Width = 120
        sentFrom.Alignment = HorizontalAlignment.Left
        sentFrom.NullText = ""
        sentFrom.TextBox.Enabled = False
        ts.GridColumnStyles.Add(sentFrom)

        'Subject Column
        Dim emailSubject As New DataGridTextBoxColumn
        emailSubject.MappingName = BounceUndetermineListRO.FN_EMAIL_SUBJECT
        emailSubject.HeaderText = m_MainFormLabel.GetString("LblSubject")
        emailSubject.Width = 200
        emailSubject.Alignment = HorizontalAlignment.Left
        emailSubject.NullText = ""
        emailSubject.TextBox.Enabled = False
        ts.GridColumnStyles.Add(emailSubject)

        'Content Column
        Dim cont As New DataGridTextBoxColumn
        cont.MappingName = BounceUndetermineListRO.FN_EMAIL_CONTENT
        cont.HeaderText = m_MainFormLabel.GetString("LblContent")
        cont.Width = 300
        cont.Alignment = HorizontalAlignment.Left
        cont.NullText = ""
        cont.TextBox.Enabled = False
        ts.GridColumnStyles.Add(cont)

        'Hide Path Column
        Dim pathC As New DataGridTextBoxColumn
        pathC.MappingName = "Path"
        pathC.HeaderText = ""
        pathC.Width = 0
        pathC.Alignment = HorizontalAlignment.Left
        pathC.NullText = ""
        pathC.TextBox.Enabled = False
        ts.GridColumnStyles.Add(pathC)

        'btn Column
        ' Create a new ButtonColumn object.
        Dim btnC As New DataGridButtonColumn.ButtonColumn
        btnC.HeaderText = ""
        btnC.MappingName = "Read"
        btnC.NullText = m_MainFormLabel.GetString("LblReadEmail")
        btnC.Width = 120
        AddHandler btnC.Click, New DataGridButtonColumn.ButtonColumn.ClickEventHandler(AddressOf Me.ReadEmail)
        ' Added sixth, at index 5, right after the zero-width Path column at index 4 that
        ' ReadEmail reads.
        ts.GridColumnStyles.Add(btnC)

        ts.AlternatingBackColor = System.Drawing.Color.LightBlue

        dgUndetermine.TableStyles.Clear()
        dgUndetermine.TableStyles.Add(ts)

        Infrastructure.GUI.UIUtility.ApplyDataGridFormatToTableStyle(dgUndetermine, True)
    End Sub

    ''' <summary>
    ''' Both tables are still the objects InitDataGrid bound, so Clear empties them before the load
    ''' methods append to those same objects; skipping the clear would duplicate every row on
    ''' reload.
    ''' </summary>
    Private Sub LoadDataToGrid()
        dgBounceList.DataSource.Clear()
        dgUndetermine.DataSource.Clear()

        ' The tables are filled while bound; binding them afresh makes the grids count the rows
        ' anew (Mono's DataGrid miscounts rows added to a bound table).
        Dim dtBounce As DataTable = LoadBounceListOnGrid()
        Dim dtUndetermine As DataTable = LoadBounceUndetermineListOnGrid()
        dgBounceList.DataSource = Nothing
        dgBounceList.DataSource = dtBounce
        dgBounceList.Refresh()
        dgUndetermine.DataSource = Nothing
        dgUndetermine.DataSource = dtUndetermine
        dgUndetermine.Refresh()
    End Sub

    Private Function LoadBounceListOnGrid() As DataTable

        ' A new handler is made for each query, and Remove is called in Finally, so it runs
        ' whether or not the query throws.
        Dim handler As New App.BounceList.Handler.BounceListHandler(m_MELRANIXSession)

        Try
            Dim bounceListTO As BounceListTO = handler.FindDtlByField4UpdateBounce()

            Return LoadBounceListData(bounceListTO)
        Catch ex As Exception
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        Finally
            handler.Remove()
        End Try
    End Function

    Private Function LoadBounceUndetermineListOnGrid() As DataTable

        ' An empty criteria object is passed to the query, and the result is also kept in
        ' m_BounceUndetermineListTO for DoSaveAsEditAction.
        Dim bounceRO As New BounceUndetermineListRO
        Dim handler As New App.BounceList.Handler.BounceListHandler(m_MELRANIXSession)

        Try
            Dim bounceTO As BounceUndetermineListTO = handler.FindBounceUndetermineDtlByField(bounceRO)
            m_BounceUndetermineListTO = bounceTO

            Return LoadBounceUndetermineListData(bounceTO)
        Catch ex As Exception
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        Finally
            handler.Remove()
        End Try
    End Function

    ''' <summary>
    ''' Appends one row per active record to the table already bound to dgBounceList and returns
    ''' that same table; with zero active records the loop body never runs and the table comes back
    ''' unchanged.
    ''' </summary>
    Public Function LoadBounceListData(ByVal bounceListInTO As BounceListTO) As DataTable
        Dim table As DataTable
        table = dgBounceList.DataSource

        Dim i As Integer = 0
        Dim bounceRO As BounceListRO
        Dim newRow As DataRow

        While i <= bounceListInTO.ActiveRecordCount - 1
            bounceRO = bounceListInTO.ActiveRecord(i)
            newRow = table.NewRow
            newRow(BounceListRO.FN_EMAIL) = bounceRO.FLD_EMAIL
            ' The date is stored already formatted by ToDispDate, so this column holds display
            ' text, not a date value.
            newRow(BounceListRO.FN_LAST_MODIFY_DTTM) = Infrastructure.Formatter.ToDispDate(bounceRO.FLD_LAST_MODIFY_DTTM)
            newRow(BounceListRO.FN_COUNT_HARD_BOUNCE) = bounceRO.FLD_COUNT_HARD_BOUNCE
            Dim countTot As Integer
            ' Example: 2 hard and 3 soft bounces give 5, stored in the soft-bounce column that is
            ' shown as the total, while the raw hard count goes into the hidden column.
            countTot = bounceRO.FLD_COUNT_HARD_BOUNCE + bounceRO.FLD_COUNT_SOFT_BOUNCE
            newRow(BounceListRO.FN_COUNT_SOFT_BOUNCE) = countTot
            newRow(BounceListRO.FN_EMAIL_SUBJECT) = bounceRO.FLD_EMAIL_SUBJECT
            newRow(BounceListRO.FN_EMAIL_CONTENT) = bounceRO.FLD_EMAIL_CONTENT
            newRow(BounceListRO.FN_BOUNCE_TYPE) = bounceRO.FLD_BOUNCE_TYPE
            table.Rows.Add(newRow)

            i = i + 1
        End While

        Return table
    End Function

    ''' <summary>
    ''' Same pattern as LoadBounceListData, applied to the undetermined grid's table, plus a
    ''' computed file path for each mail.
    ''' </summary>
    Public Function LoadBounceUndetermineListData(ByVal bounceListInTO As BounceUndetermineListTO) As DataTable
        Dim table As DataTable
        table = dgUndetermine.DataSource

        Dim UndeterminemailRo As BounceUndetermineListRO
        Dim newRow As DataRow
        Dim fileSystemUtil As New Infrastructure.FileSystemUtility

        Dim i As Integer = 0

        While i <= bounceListInTO.ActiveRecordCount - 1
            UndeterminemailRo = bounceListInTO.ActiveRecord(i)
            newRow = table.NewRow
            newRow(BounceUndetermineListRO.FN_EMAIL_ID) = UndeterminemailRo.FLD_EMAIL_ID
            newRow(BounceUndetermineListRO.FN_EMAIL_CONTENT) = UndeterminemailRo.FLD_EMAIL_CONTENT
            newRow(BounceUndetermineListRO.FN_EMAIL_SENT_FROM) = UndeterminemailRo.FLD_EMAIL_SENT_FROM
            newRow(BounceUndetermineListRO.FN_EMAIL_SUBJECT) = UndeterminemailRo.FLD_EMAIL_SUBJECT
            ' Example: mail id 42 gives GetAppPath() & "..\Bounce_Undetermine\42.eml"; the text is
            ' appended directly to whatever GetAppPath returns. ReadEmail opens this path, and
            ' DeleteUndetermineRecord queues it for deletion.
            newRow("Path") = fileSystemUtil.GetAppPath() & "..\Bounce_Undetermine\" & UndeterminemailRo.FLD_EMAIL_ID & ".eml"

            table.Rows.Add(newRow)
            i = i + 1
        End While

        Return table
    End Function

    Private Sub CmdMarkDead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' When the bounce table is empty, message 73 is shown instead of acting; the DataSource is
        ' read late-bound through rows.count.
        Try
            'Check if row is avai
            If dgBounceList.DataSource.rows.count < 1 Then
                Message.MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Information, Message.MessageHelper.GetMessageText(73))
            Else
                DoUpdateEditAction()
            End If

        Catch ex As Exception
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while no action is chosen. Index 0 saves the table as it stands and copies the
    ''' Action ticks onto the main form's emails. Indexes 1 to 4 pass the whole table and the index
    ''' to DeleteBounceList, which chooses the rows. Both paths then reload both grids from the
    ''' handler.
    ''' </summary>
    Protected Sub DoUpdateEditAction()
        If CbxAction.SelectedIndex <> -1 Then
            Dim Handler As App.BounceList.Handler.BounceListHandler = Nothing
            Try
                Dim dtGrid As DataTable = dgBounceList.DataSource
                Handler = New App.BounceList.Handler.BounceListHandler(m_MELRANIXSession)

                If CbxAction.SelectedIndex = 0 Then
                    ' The whole table goes to the handler, ticked rows and unticked rows alike,
                    ' each with its Action value.
                    Handler.UpdateMailList(dtGrid)

                    'Check for action
                    RefreshMainScreen(dtGrid)

                    Message.MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Information, Message.MessageHelper.GetMessageText(58))
                ElseIf CbxAction.SelectedIndex >= 1 Then
                    Handler.DeleteBounceList(dtGrid, CbxAction.SelectedIndex)
                    Message.MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Information, Message.MessageHelper.GetMessageText(84))
                End If

                'Load Grid Again
                Dim dt As DataTable = dgBounceList.DataSource
                dt.Clear()
                dgBounceList.DataSource = dt

                'Call Load data to Grid 
                LoadDataToGrid()

                ' Setting CbxSelect to -1 fires SelectedIndexChanged, but SelectionChange has no
                ' branch for -1, so the reloaded rows keep their default Action of "0".
                CbxAction.SelectedIndex = -1
                CbxSelect.SelectedIndex = -1

            Catch ex As Exception
                Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            Finally
                Handler.Remove()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Overload without a type filter: every row gets the same tick state.
    ''' </summary>
    Private Sub CheckAllAction(ByVal value As Boolean)
        CheckAllAction(value, Nothing)
    End Sub
    ''' <summary>
    ''' With a matchType, rows whose bounce type equals it are set to value and every other row to
    ''' the opposite, so choosing dead email ticks the hard bounces and unticks all the rest rather
    ''' than leaving them alone. The literal "Bounce_Type" must be the column name that
    ''' BuildDTStructure creates from BounceListRO.FN_BOUNCE_TYPE.
    ''' </summary>
    Private Sub CheckAllAction(ByVal value As Boolean, ByVal matchType As String)
        Dim dt As DataTable = dgBounceList.DataSource
        Dim i As Integer
        For i = 0 To dt.Rows.Count - 1
            If matchType Is Nothing Then
                dt.Rows(i)("Action") = Infrastructure.Formatter.ConvertBooleanToDecimal(value).ToString
            Else
                ' String.Compare with two arguments is case-sensitive, so a type that differs only
                ' in letter case counts as no match.
                If String.Compare(dt.Rows(i)("Bounce_Type"), matchType) = 0 Then
                    dt.Rows(i)("Action") = Infrastructure.Formatter.ConvertBooleanToDecimal(value).ToString
                Else
                    dt.Rows(i)("Action") = Infrastructure.Formatter.ConvertBooleanToDecimal(Not value).ToString
                End If
            End If
        Next i
    End Sub


    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Try
            'Close Screen
            Me.Close()
        Catch ex As Exception
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Shows the full subject (column 6) or content (column 7) of the hovered cell as a tooltip,
    ''' since those columns are narrow. The empty Catch means a failed cell read leaves the tooltip
    ''' as it was.
    ''' </summary>
    Private Sub dgBounceList_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgBounceList.MouseMove
        Dim ht As DataGrid.HitTestInfo = dgBounceList.HitTest(New Point(e.X, e.Y))
        If ht.Type = DataGrid.HitTestType.Cell Then
            If ht.Column = 6 Or ht.Column = 7 Then
                Try
                    ToolTip.SetToolTip(dgBounceList, dgBounceList(ht.Row, ht.Column).ToString)
                Catch

                End Try
            End If
        End If
    End Sub


    Private Sub CmdBounceTypeMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


    ''' <summary>
    ''' Opens the bounce-type explanation form modally, so this form waits until it is closed.
    ''' </summary>
    Private Sub ShowBounceTypeMessage()
        Try
            Dim bounceMsgForm As New BounceTypeMessageForm(MELRANIXSession)
            bounceMsgForm.ShowDialog()
        Catch ex As Exception
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the table has rows. The indexes follow the CbxSelect order set in InitCombox,
    ''' and -1 or any other index changes nothing.
    ''' </summary>
    Private Sub SelectionChange()
        Dim dtTable As DataTable = dgBounceList.DataSource
        If Not dtTable Is Nothing AndAlso dtTable.Rows.Count > 0 Then
            If CbxSelect.SelectedIndex = 0 Then
                CheckAllAction(True)
            ElseIf CbxSelect.SelectedIndex = 1 Then
                CheckAllAction(False)
            ElseIf CbxSelect.SelectedIndex = 2 Then
                CheckAllAction(True, Infrastructure.InfConstant.BOUNCE_HARD_TYPE) ' dead email
            ElseIf CbxSelect.SelectedIndex = 3 Then
                CheckAllAction(True, Infrastructure.InfConstant.BOUNCE_SOFT_TYPE) 'Soft Bounce
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order: rows present, action chosen, user confirms message 83; only then does
    ''' DoUpdateEditAction run. Each early Return still passes through Finally, so the cursor is
    ''' restored on every exit.
    ''' </summary>
    Private Sub CmdConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdConfirm.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            'Check if row is avai
            If dgBounceList.DataSource.rows.count < 1 Then
                Message.MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Information, Message.MessageHelper.GetMessageText(73))
                Return
            End If

            'Check for selection
            If CbxAction.SelectedIndex < 0 Then
                ' Message 2 is a format string whose placeholder receives the action label.
                Message.MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Information, String.Format(Message.MessageHelper.GetMessageText(2), m_CommonLabel.GetString("LblAction")))
                Return
            End If

            'Check for Action confirm
            If Message.MessageHelper.ConfirmMsg(Message.MessageHelper.GetMessageText(83), MessageBoxButtons.YesNo) = MsgBoxResult.Yes Then
                DoUpdateEditAction()
            End If
        Catch ex As Exception
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub CbxSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbxSelect.SelectedIndexChanged
        SelectionChange()
    End Sub


    Private Sub CmdShowBounceMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowBounceTypeMessage()
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        DoSaveAsEditAction()
    End Sub

    ''' <summary>
    ''' Returns False when the user declines message 100, leaving the handler and the files
    ''' untouched. On Yes it sends the edited table together with the TO loaded earlier, then
    ''' deletes the queued files.
    ''' </summary>
    Protected Function DoSaveAsEditAction() As Boolean
        Dim Handler As New App.BounceList.Handler.BounceListHandler(MELRANIXSession)
        Dim dtGrid As DataTable = dgUndetermine.DataSource
        Dim mailRO As New BounceUndetermineListRO

        Dim UndeterminemailTO As New BounceUndetermineListTO
        Dim miResult As Integer
        Dim miCount As Long

        Infrastructure.GUI.UIUtility.ApplyDataGridChanges(dgUndetermine)

        miResult = Message.MessageHelper.ConfirmMsg(Message.MessageHelper.GetMessageText(100), MessageBoxButtons.YesNo)

        If miResult = DialogResult.Yes Then
            Handler.UpdateUndetermineBounceEmailList(CType(dgUndetermine.DataSource, DataTable), m_BounceUndetermineListTO)

            'clear file

            Dim fileSystemUtil As New Infrastructure.FileSystemUtility
            Dim strPath As String
            ' Each queued path goes through ReplaceNullString and is skipped if empty. Files are
            ' deleted only after UpdateUndetermineBounceEmailList returns, so an exception from
            ' the handler leaves them on disk.
            For miCount = 0 To m_EmailClear.Count - 1
                strPath = (m_EmailClear(miCount))
                strPath = Infrastructure.Formatter.ReplaceNullString(strPath)
                If String.Compare(strPath, "") <> 0 Then
                    fileSystemUtil.DeleteFile(strPath)
                End If

            Next
            Message.MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Information, Message.MessageHelper.GetMessageText(4))
            Handler.Remove()

            Return True
        Else
            Return False
        End If
    End Function

    Private Sub CmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDelete.Click
        DeleteUndetermineRecord()
    End Sub

    ''' <summary>
    ''' Removes the grid's current row from the table only; its .eml path is queued, and nothing
    ''' reaches the handler or the disk until Save is confirmed. With an empty table, message 91 is
    ''' shown instead.
    ''' </summary>
    Private Sub DeleteUndetermineRecord()
        Try
            If dgUndetermine.DataSource.Rows.Count > 0 Then
                ' The binding manager's Current is the DataRowView under the grid's cursor, so the
                ' row removed is the focused one.
                Dim currencyManager As System.Windows.Forms.BindingManagerBase = dgUndetermine.BindingContext(dgUndetermine.DataSource, dgUndetermine.DataMember)
                Dim row As DataRow = CType(currencyManager.Current, DataRowView).Row
                Dim strPath As String
                strPath = row("Path")
                ' Trim strips surrounding blanks, so a path of only whitespace counts as empty and
                ' is not queued.
                strPath = Infrastructure.Formatter.ReplaceNullString(strPath).Trim

                If String.Compare(strPath, "") <> 0 Then
                    m_EmailClear.Add(strPath)
                End If

                dgUndetermine.DataSource.Rows.Remove(row)

            Else
                Message.MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Warning, Message.MessageHelper.GetMessageText(91))
            End If
        Catch ex As Exception
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same tooltip scheme as the bounce grid; here columns 2 and 3 are subject and content.
    ''' </summary>
    Private Sub dgUndetermine_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgUndetermine.MouseMove
        Dim ht As DataGrid.HitTestInfo = dgUndetermine.HitTest(New Point(e.X, e.Y))
        If ht.Type = DataGrid.HitTestType.Cell Then
            If ht.Column = 2 Or ht.Column = 3 Then
                Try
                    ToolTip.SetToolTip(dgUndetermine, dgUndetermine(ht.Row, ht.Column).ToString)
                Catch

                End Try
            End If
        End If
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_MainForm.dtEmail.Rows(0).Item(0) = "0"
    End Sub

    'Function use to refresh after update data
    Private Sub RefreshMainScreen(ByVal dtBounceEmail As DataTable)

        ' For every bounce row with a non-empty address, scans all rows of the main form's email
        ' table and compares addresses ignoring letter case. Each match takes the bounce row's
        ' Action value as its dead-email flag, and an Action of "1" also sets its status to "3".
        ' Example: a ticked row matching two main rows marks both dead with status "3", while an
        ' unticked row sets the flag to "0" and leaves the status unchanged. CalTotalCount runs
        ' once, after every row is copied.
        Dim i As Long = 0
        Dim j As Long = 0
        Dim strEmail As String
        Dim action As String

        For i = 0 To dtBounceEmail.Rows.Count - 1
            strEmail = dtBounceEmail.Rows(i)(BounceListRO.FN_EMAIL)
            action = dtBounceEmail.Rows(i)("Action")

            If String.Compare(strEmail, "") <> 0 Then
                For j = 0 To m_MainForm.dtEmail.Rows.Count - 1
                    If String.Compare(strEmail, Infrastructure.Formatter.ReplaceNullString(m_MainForm.dtEmail.Rows(j)(App.Campaign.Entity.CampaignDtlImportRO.FN_EMAIL)), True) = 0 Then
                        m_MainForm.dtEmail.Rows(j)(App.Campaign.Entity.CampaignDtlRO.FN_DEAD_EMAIL) = action

                        'kickout email
                        If String.Compare(dtBounceEmail.Rows(i)("Action"), "1") = 0 Then
                            m_MainForm.dtEmail.Rows(j)(App.Campaign.Entity.CampaignDtlRO.FN_STATUS) = "3"        '(3)Ignore = kickout email
                        End If
                    End If
                Next
            End If
        Next
        m_MainForm.CalTotalCount()
    End Sub
End Class
End Namespace
