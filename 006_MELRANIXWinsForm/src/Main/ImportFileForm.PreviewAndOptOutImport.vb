' Builds the preview grid layout for imported campaign mail lists and runs the opt-out import from
' an Excel worksheet, a CSV file or a delimited text file. ImportOptOut drives the flow: it checks
' the path, reads the file into an OptOutTO with a reader chosen by the file-type radio buttons,
' validates the emails, saves the records, then steps the progress window and reports success,
' failure and ignored counts. The duplicate lookup and TO rebuild helpers both work on the form's
' dtEmail table, reached through m_objForm. The progress helpers share m_progress and the
' m_importing counter, so ProgressBarSetting has to run before ProgressBarStatus is called.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Text.Encoding
Imports System.Resources
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message
Imports Infrastructure.Formatter
Imports Infrastructure.Collections
Imports MELRANIX.App.Common
Imports MELRANIX.App.Mail
Imports Infrastructure.Data
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.WinsForm.Base
Imports MELRANIX.App.Campaign.Entity
Imports Infrastructure.GUI
Imports Infrastructure.Web.UI.ScreenMessage

Namespace Main
Partial Public Class ImportFileForm
    Inherits BaseForm


#Region "MELRANIX4 DataGrid Style Function"

    ''' <summary>
    ''' Replaces dgPreview's table style with one that shows the email column, the user name column
    ''' and custom columns 1 to 30, in that order, each 150 pixels wide. Each caption comes from the
    ''' matching field of the header record passed in, so the grid headings follow the imported
    ''' file's header row rather than fixed labels.
    ''' </summary>
    Public Sub BuildPreviewGridStyle(ByVal campaignDtlHeaderRO As CampaignDtlRO)
        Dim mailListtStyle As New DataGridTableStyle
        Dim checkbox As New Dalsadex.WinForms.DataGridCheckBoxColumn
        Dim combobox As New Dalsadex.WinForms.DataGridComboBoxColumn

        Dim TextCol As New System.Windows.Forms.DataGridTextBoxColumn
        TextCol = New DataGridTextBoxColumn
        ' A DataGrid only shows a column style whose MappingName matches a column of the bound
        ' table, so these constants must match the preview table's column names.
        TextCol.MappingName = CampaignDtlImportRO.FN_EMAIL
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_EMAIL
        TextCol.Width = 150
        ' An empty NullText shows null cells as blank instead of the DataGrid default text.
        TextCol.NullText = ""

        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_USER_NAME
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_USER_NAME
        TextCol.Width = 150
        TextCol.NullText = ""

        mailListtStyle.GridColumnStyles.Add(TextCol)

        ' The custom columns 1 to 30 below repeat the same pattern; their order here is the order
        ' the user sees in the preview.
        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_1
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_1
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_2
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_2
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_3
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_3
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_4
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_4
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_5
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_5
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_6
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_6
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_7
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_7
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_8
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_8
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_9
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_9
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_10
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_10
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_11
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_11
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_12
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_12
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_13
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_13
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_14
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_14
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_15
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_15
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_16
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_16
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_17
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_17
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_18
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_18
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_19
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_19
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_20
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_20
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_21
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_21
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_22
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_22
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_23
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_23
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_24
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_24
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_25
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_25
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_26
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_26
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_27
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_27
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_28
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_28
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_29
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_29
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = CampaignDtlImportRO.FN_CUSTOM_30
        TextCol.HeaderText = campaignDtlHeaderRO.FLD_CUSTOM_30
        TextCol.Width = 150
        TextCol.NullText = ""
        mailListtStyle.GridColumnStyles.Add(TextCol)

        ' Clearing first lets this method run again for a new file, since the style collection
        ' does not accept two styles with the same mapping name.
        dgPreview.TableStyles.Clear()
        dgPreview.TableStyles.Add(mailListtStyle)
        UIUtility.ApplyDataGridFormatToTableStyle(dgPreview, False)
    End Sub
    ''' <summary>
    ''' Lays out a DataTable with a subscribe column defaulting to "1", followed by one column per
    ''' entry in the header record's DataFieldNames, in the same order.
    ''' </summary>
    Private Sub BuildDTStructure(ByVal titleRO As CampaignDtlImportRO)
        Dim dt As New DataTable
        dt.Columns.Add(CampaignDtlRO.FN_SUBSCRIBE)
        dt.Columns(CampaignDtlRO.FN_SUBSCRIBE).DefaultValue = "1"
        Dim i As Long

        For i = 0 To titleRO.DataFieldNames.Length - 1
            dt.Columns.Add(titleRO.DataFieldNames.GetValue(i))
        Next

        ' The status column must be among DataFieldNames; if it is missing, the Columns lookup
        ' returns Nothing and setting DefaultValue throws.
        dt.Columns(CampaignDtlRO.FN_STATUS).DefaultValue = "1"
    End Sub

#End Region

    ''' <summary>
    ''' Reports how many records were collected in m_nullRecordList, using message 38 with the count
    ''' filled in; nothing is shown when the list is empty.
    ''' </summary>
    Private Sub ShowNullRecordCount()
        If m_nullRecordList.Count > 0 Then
            MessageHelper.ShowMsg(ScreenMessageType.Information, String.Format(MessageHelper.GetMessageText(38), m_nullRecordList.Count))
        End If
        ' The list is cleared whether or not a message was shown, so the next import starts
        ' counting from zero.
        m_nullRecordList.Clear()
    End Sub

    'Reuse the Progress Window method - ProgressBarSetting, ProgressBarStatus, ProgressStopped 
    Private Sub ProgressBarSetting(ByVal max As Integer)
        ' Every button is hidden because the opt-out import never lets the user pause, stop or
        ' hide the window once it has started.
        m_progress.CmdOK.Visible = False
        m_progress.CmdStop.Visible = False
        m_progress.CmdParse.Visible = False
        m_progress.CmdResume.Visible = False
        m_progress.CmdHide.Visible = False

        ' The maximum is the number of steps ProgressBarStatus will be called for; for example, 5
        ' active records means five Increment calls fill the bar.
        m_progress.SetMaximum(max)

        m_progress.Show()

        m_progress.SetSuccessFail(String.Format(m_MainFormLabel.GetString("Loading")))
    End Sub

    ''' <summary>
    ''' Advances the bar one step and shows the grand total next to the running count held in
    ''' m_importing. This method never resets m_importing, so the count carries on from whatever
    ''' value the field already holds.
    ''' </summary>
    Private Sub ProgressBarStatus(ByVal total As Long)
        m_progress.Increment()
        m_importing += 1
        m_progress.SetText(String.Format(m_MainFormLabel.GetString("ImportProcessTotal"), total))
        m_progress.SetSuccessFail(String.Format(m_MainFormLabel.GetString("ImportProcess"), m_importing))
    End Sub

    Private Function GetDuplicatePosition(ByVal strEmail As String) As ArrayList
        Dim intPos As Long
        Dim arrDup As New ArrayList
        For intPos = 0 To m_objForm.dtEmail.Rows.Count - 1
            If (String.Compare(ReplaceNullString(m_objForm.dtEmail.Rows(intPos).Item(CampaignDtlImportRO.FN_EMAIL)).Trim, strEmail.Trim, True) = 0) Then
                arrDup.Add(intPos)
            End If
        Next
        Return arrDup
    End Function

    ''' <summary>
    ''' True when the append option is selected rather than the other import mode.
    ''' </summary>
    Private Function IsAppendMode() As Boolean
        Return RadAppend.Checked

    End Function

    ' find the column name 
    ' for example.. in excel file - the first column is subscribe , second column is name 

    Private Function FindColIndexName(ByVal findFromRO As CampaignDtlImportRO, ByVal findBy As String) As String
        ' Finds the column whose header text equals findBy, ignoring case, and returns the field
        ' name stored at the same position in DataFieldNames. The first match wins. An empty
        ' findBy, or one that matches nothing, gives "". This relies on DataFieldNames being at
        ' least as long as DataFieldValues.
        Dim intPos As Long
        If String.Compare(ReplaceNullString(findBy), "") <> 0 Then
            For intPos = 0 To findFromRO.DataFieldValues.Length - 1
                If String.Compare(findFromRO.DataFieldValues(intPos), findBy, True) = 0 Then
                    Return findFromRO.DataFieldNames(intPos)
                End If
            Next
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Turns the given record into a header row by putting the email field name in its email slot,
    ''' then adds it to the TO and returns that same TO.
    ''' </summary>
    Private Function AddHeaderToTO(ByVal ro As CampaignDtlImportRO, ByVal iTO As CampaignDtlImportTO)
        ro.FLD_EMAIL = CampaignDtlImportRO.FN_EMAIL
        iTO.AddRecord(ro)
        Return (iTO)
    End Function

    ''' <summary>
    ''' Creates a fresh import TO from dtEmail: a header record comes first, then one record per
    ''' table row that carries only the email. For example, a table with 3 rows gives 4 records,
    ''' with the header at position 0 and the rows after it in table order.
    ''' </summary>
    Private Function RebuildImportTO()
        Dim intPos As Long
        Dim ro As New CampaignDtlImportRO

        Dim iTO As New CampaignDtlImportTO
        iTO = AddHeaderToTO(ro, iTO)

        For intPos = 0 To m_objForm.dtEmail.Rows.Count - 1
            Dim newro As New CampaignDtlImportRO
            ' DB null emails are passed through ReplaceDBNull before being stored, so a DBNull
            ' value never reaches the record.
            newro.FLD_EMAIL = ReplaceDBNull(m_objForm.dtEmail.Rows(intPos).Item(CampaignDtlImportRO.FN_EMAIL))
            iTO.AddRecord(newro)
        Next
        Return iTO
    End Function

    Private Sub ImportOptOut()
        ' The separator is set before any reading, because the text-file branch below hands
        ' m_column_Separater to its reader.
        SetColumnSeperater()

        Me.Cursor = Cursors.WaitCursor
        Try
            Dim strCount As String
            ' Exit Sub inside this Try skips the cursor reset at the end of the method, so each
            ' early exit restores the cursor itself.
            If CheckFilePath() Then
                m_objForm.SetPathLocation(TxtFilePath.Text)
            Else : Me.Cursor = Cursors.Default : Exit Sub
            End If

            Dim eRo As New OptOutRO
            Dim eTO As New OptOutTO


            'Excel
            If RadExcel.Checked Then
                ' An Excel import cannot go ahead until a worksheet is chosen; if none is chosen,
                ' the import stops without a message from this method.
                If IsWorkSheetSelected() Then
                    Dim eLO As New OptOutXFLO
                    eLO.Read(GetXLSDataSetFromWorkSheet(), eTO, True, 0)
                Else
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            ElseIf RadCSV.Checked Then

                ' CSV input is first loaded into a DataTable and then read by the same table-based
                ' reader as Excel, not by the delimited-text reader.
                Dim eLO As New OptOutXFLO
                eLO.Read(GetCSVDataTable(), eTO, True, 0)

            Else
                ' Plain text files use the separator, text qualifier and encoding chosen on the
                ' form.
                Dim eLO As New OptOutFLO
                eLO.ColumnSeparater = m_column_Separater
                eLO.TextIdentifier = m_TextIdentifier
                eLO.Read(TxtFilePath.Text, eTO, True, GetEncodingCharSet)
            End If


            ' Validation may return Nothing, which the check below treats the same as having no
            ' usable records.
            eTO = ValidateEmail(eTO, eRo)
            ' A count of one or less is treated as nothing to import, so saving and the progress
            ' window are skipped.
            If eTO Is Nothing OrElse eTO.ActiveRecordCount <= 1 Then
                MessageHelper.ShowMsg(ScreenMessageType.Information, MessageHelper.GetMessageText(44))
                Me.Cursor = Cursors.Default
                Exit Sub

            End If

            ' All records are saved before the progress window is opened, so the bar is stepped
            ' afterwards and does not follow the save as it happens.
            SaveOptOutRecords(eTO)
            ProgressBarSetting(eTO.ActiveRecordCount)

            Dim i As Long
            For i = 0 To eTO.ActiveRecordCount - 1
                ProgressBarStatus(eTO.ActiveRecordCount)
            Next
            ' The window is marked as stopped before Close is called, and only then is this form
            ' closed and the error log shown.
            m_progress.stopButtonClicked = True
            m_progress.Close()
            Me.Close()
            ShowExcelErrorLogFile()
            ' This method does not set the counters; success is derived from them. For example, a
            ' total of 100 with 3 failed and 2 ignored reports 95 successes, 3 failed and 2
            ' ignored.
            strCount = m_MainFormLabel.GetString("LblImportSuccessCount") & " " & m_totalRecordCount - m_failCount - m_ignoreCount & ", " + m_MainFormLabel.GetString("LblImportFailCount") + " " & m_failCount & ",  " + m_MainFormLabel.GetString("LblImportIgnoreCount") + " " & m_ignoreCount
            MessageHelper.ShowMsg(ScreenMessageType.Information, strCount)

        Catch ex As Exception
            ' Any error from reading, validating or saving is logged and shown instead of being
            ' rethrown, and the cursor is still reset below.
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
        Me.Cursor = Cursors.Default
    End Sub


End Class
End Namespace
