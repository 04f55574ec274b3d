' A dialog that exports campaign mail data or opt-out addresses to a CSV, tab-delimited,
' custom-delimited or Excel file. The caller sets m_objForm, m_isWhichTmpl and m_CampaignName
' before showing it. m_isWhichTmpl picks both the window title and which export routine runs.
' Pressing OK runs in order: check the delimiter, check the extension, record the path on the main
' form, confirm overwriting, set the separator, export, then re-enable the main form and close.
' Every export builds a transfer object whose first record holds the header values and writes it
' through a layout object chosen by the format radio buttons.
Imports Infrastructure
Imports Infrastructure.Web.UI.ScreenMessage
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message

Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.OptOut.Entity
Imports Infrastructure.Data
Imports MELRANIX.App.OptOut.BLL

Namespace Main

Public Class ExportFileForm
    Inherits MELRANIX.WinsForm.Base.BaseForm

    ''' <summary>
    ''' Main form that supplies the header record, the mail table, its grid, the opt-out list and
    ''' the saved path; every export path dereferences it, so it must be set before OK is pressed.
    ''' </summary>
    Public m_objForm As MainForm
    ''' <summary>
    ''' Mode selector: "" exports the mail list, and "ExportTemplate", "ExportOptOut" and
    ''' "ExportOptOutTemplate" pick the other exports; any other value gives no title change and no
    ''' export.
    ''' </summary>
    Public m_isWhichTmpl As String = ""
    Private Const csvExten As String = ".csv"
    Private Const txtExten As String = ".txt"
    ''' <summary>
    ''' Stays a comma for CSV and is overwritten only by SetColumnSeperater for the tab and
    ''' custom-delimiter formats.
    ''' </summary>
    Private m_column_Separater As Char = ","c
    ''' <summary>
    ''' Assigned to the layout object only when CSV is chosen, so tab and custom-delimited output
    ''' gets no text identifier from this form.
    ''' </summary>
    Private m_TextIdentifier As Char = """"c

    Private m_MainFormLabel As New Resources.ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MELRANIX.WinsForm.Base.BaseForm).Assembly)
    Private m_ExportOptOut As MELRANIX.App.OptOut.Entity.OptOutTO

    Public Sub New(ByVal session As MELRANIXSession)
        MyBase.New(session)
        'Constructor of the Export as TO
        Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
        InitializeComponent()
    End Sub

    Private Sub ExportFileForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'load all label from resource file
            LoadLabel()
            ' Cuts the campaign name to at most 30 characters before it reaches the Excel writer,
            ' e.g. a 45-character name keeps its first 30.
            m_CampaignName = Strings.Left(m_CampaignName, 30)
        Catch ex As System.Exception
            'write to log
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub
    Private Sub LoadLabel()
        LoadHeaderText()
        LblFileFormat.Text = m_CommonLabel.GetString("LblFileFormat")
        LblPath.Text = m_CommonLabel.GetString("LblPath")
        CmdOpen.Text = m_CommonLabel.GetString("CmdOpen")
        CmdExportFileExit.Text = m_CommonLabel.GetString("LblCancel")
        CmdExportFileOK.Text = m_CommonLabel.GetString("CmdExportFileOK")
        RadCSV.Text = m_CommonLabel.GetString("RadCSV")
        RadTAB.Text = m_CommonLabel.GetString("RadTAB")
        RadDelim.Text = m_CommonLabel.GetString("RadDelim")
    End Sub
    ''' <summary>
    ''' Chooses the window title from m_isWhichTmpl, so that field has to be set before Load fires;
    ''' an unknown mode leaves the designer title in place.
    ''' </summary>
    Private Sub LoadHeaderText()
        Dim menuLabel As New Resources.ResourceManager("MELRANIX.WinsForm.MenuLabel", GetType(MainForm).Assembly)
        Select Case m_isWhichTmpl
            Case ""
                Me.Text = menuLabel.GetString("MenuExportMail")
            Case "ExportTemplate"
                Me.Text = menuLabel.GetString("MenuExportMailTemp")
            Case "ExportOptOut"
                Me.Text = menuLabel.GetString("MenuExportOptOut")
            Case "ExportOptOutTemplate"
                Me.Text = menuLabel.GetString("MenuExportOptOutTemp")
        End Select
    End Sub
    ''' <summary>
    ''' If the Excel check fails, the Excel option is disabled and CSV is selected in its place, so
    ''' a later extension check expects ".csv".
    ''' </summary>
    Private Sub DisableExcel4NotExist()         'not allow to export excel if it is not installed
        Dim verApp As New Infrastructure.VerifyMSApplicationExist
        If verApp.IsExcelExistWithVersion10() = False Then
            RadExcel.Enabled = False
            RadCSV.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' On cancel the path box keeps its previous text.
    ''' </summary>
    Private Sub CmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOpen.Click
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            TxtFilePath.Text = SaveFileDialog1.FileName
        Else
            Return
        End If
    End Sub
    'exit exportfile form
    Private Sub CmdExportFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExportFileExit.Click
        Try
            ' Re-enables the main form before this form closes, so it becomes usable again even
            ' when the user cancels.
            EnabledFocus()
            Me.Close()
        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The argument is ignored and the dispatch reads the field itself. The mode is reset to ""
    ''' afterwards, so reusing this instance without setting it again runs the mail-list export.
    ''' </summary>
    Private Sub ExportFile(ByVal str As String)
        Select Case m_isWhichTmpl
            Case ""
                ConfirmExportFile()
            Case "ExportTemplate"
                ExportTemplate()
            Case "ExportOptOut"
                ExportOptOutList()
            Case "ExportOptOutTemplate"
                ExportOptOutTmpl()
        End Select
        m_isWhichTmpl = ""
    End Sub
    ' call from template - export opt out column
    Public Sub ExportOptOutTmpl()
        ' Builds a transfer object with a single record whose email field takes the main form's
        ' email header value, so the file holds only a heading row.
        Dim optOutRO As New OptOutRO
        Dim tmplTO As New OptOutTO
        optOutRO.FLD_EMAIL = m_objForm.m_CampaignDtlHeaderRO.FLD_EMAIL
        tmplTO.AddRecord(optOutRO)
        ExportOptOut(tmplTO)
    End Sub
    ' call from exportOPtOutList = export data in Opt Out MAIN Screen Grid
    'call from template screen - export opt out template's first row only
    Private Sub ExportOptOut(ByVal tmplTO As OptOutTO)
        ' The CSV, tab and delimited formats share one text layout object and differ only in the
        ' separator and text identifier set here. Any error is shown and logged here rather than
        ' passed on to the caller.
        Try
            Dim flo As FileLayoutObject
            If RadExcel.Checked Then
                Dim xflo As New MELRANIX.App.OptOut.Entity.OptOutXFLO
                WriteXLS(xflo, tmplTO)
            Else
                flo = New MELRANIX.App.OptOut.Entity.OptOutFLO

                flo.ColumnSeparater = m_column_Separater
                'to import text identifier if existed
                If RadCSV.Checked Then flo.TextIdentifier = m_TextIdentifier
                Write(flo, tmplTO)
            End If
        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        Finally
            SetDefaultCursor()
        End Try
    End Sub
    ' call from main or template screen - export opt out list
    Public Sub ExportOptOutList()
        ' Puts the email heading first and then appends the main form's current opt-out records
        ' after it. The list is kept in m_ExportOptOut.
        Dim tmplTO As New OptOutTO
        'add the header
        Dim optOutRO As New OptOutRO
        optOutRO.FLD_EMAIL = m_objForm.m_CampaignDtlHeaderRO.FLD_EMAIL
        tmplTO.AddRecord(optOutRO)
        'add all optout from main
        m_ExportOptOut = m_objForm.GetMainOptOut
        tmplTO.AppendFrom(m_ExportOptOut, True)
        ExportOptOut(tmplTO)
    End Sub
    ' call from template screen - export data template

    Public Sub ExportTemplate()
        ' Writes only the header record, as a template with no data rows, in the same formats as
        ' the full mail export.
        Dim flo As CampaignDtlExportFLO
        Try
            Dim tmplRO As New CampaignDtlExportRO
            Dim tmplTO As New CampaignDtlExportTO
            SetWaitingCursor()
            tmplTO = AddHeaderToTO(tmplTO)

            'for Excel
            If RadExcel.Checked Then
                Dim iXFLO As New CampaignDtlExportXFLO
                WriteXLS(iXFLO, tmplTO)
            Else
                'others
                flo = New CampaignDtlExportFLO

                flo.ColumnSeparater = m_column_Separater
                'to import text identifier if existed
                If RadCSV.Checked Then flo.TextIdentifier = m_TextIdentifier
                Write(flo, tmplTO)
            End If
        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        Finally
            SetDefaultCursor()
        End Try
    End Sub
    ''' <summary>
    ''' Both parameters are Object, so Write is bound late at run time, and any layout object given
    ''' here must have a four-argument Write that takes the path, data, a flag and the campaign
    ''' name.
    ''' </summary>
    Private Sub WriteXLS(ByVal xlsflo As Object, ByVal tmplTO As Object)
        Try
            ' Success message 47 is shown only when the write returns without throwing; an error
            ' goes to the calling export method, which logs it.
            xlsflo.Write(TxtFilePath.Text, tmplTO, False, m_CampaignName)
            MessageHelper.ShowMsg(ScreenMessageType.InfoMessage, MessageHelper.GetMessageText(47))
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Same late-bound pattern as WriteXLS, but the text layout's Write takes three arguments and
    ''' no campaign name.
    ''' </summary>
    Private Sub Write(ByVal flo As Object, ByVal tmplTO As Object)
        Try
            'CSV and TXT now share the same objects FLO
            flo.Write(TxtFilePath.Text, tmplTO, True)
            MessageHelper.ShowMsg(ScreenMessageType.InfoMessage, MessageHelper.GetMessageText(47))
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub SetWaitingCursor()
        Me.Cursor = Cursors.WaitCursor
    End Sub
    Private Sub SetDefaultCursor()
        Me.Cursor = Cursors.Default
    End Sub
    Public Sub ConfirmExportFile()

        ' An empty mailing list shows a message and writes nothing. An existing file is left as
        ' it is.
        If m_objForm.dtEmail.Rows.Count <= 0 Then
            MessageHelper.ShowMsg(ScreenMessageType.InfoMessage, MessageHelper.GetMessageText(46))
            Return
        End If
        Try
            SetWaitingCursor()
            Dim flo As FileLayoutObject
            Dim tmplTO As CampaignDtlExportTO
            ' The rebuilt object holds the header record followed by one record per row of the
            ' main form's mail table.
            tmplTO = RebuildExportTO()

            'for Excel
            If RadExcel.Checked Then
                Dim iXFLO As New CampaignDtlExportXFLO
                WriteXLS(iXFLO, tmplTO)
            Else
                'others
                flo = New CampaignDtlExportFLO

                flo.ColumnSeparater = m_column_Separater
                'to import text identifier if existed
                If RadCSV.Checked Then flo.TextIdentifier = m_TextIdentifier
                Write(flo, tmplTO)
            End If
        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Copies a header value into the export record only for the header fields the export record
    ''' also defines, with DBNull values passed through Formatter.ReplaceDBNull. It adds that record
    ''' to the given object and returns the same object.
    ''' </summary>
    Private Function AddHeaderToTO(ByVal iTO As CampaignDtlExportTO)
        Dim iRO As New CampaignDtlExportRO
        Dim maxCol As Int64 = m_objForm.m_CampaignDtlHeaderRO.DataFieldNames.Length - 1

        For i As Int64 = 0 To maxCol
            If iRO.HasDataField(m_objForm.m_CampaignDtlHeaderRO.DataFieldNames(i)) Then
                iRO.DataFieldValue(m_objForm.m_CampaignDtlHeaderRO.DataFieldNames(i)) = Formatter.ReplaceDBNull(m_objForm.m_CampaignDtlHeaderRO.DataFieldValues(i))
            End If
        Next

        'add the header together
        iTO.AddRecord(iRO)
        Return iTO
    End Function
    ''' <summary>
    ''' Turns each mail-table row into an export record: the subscribe and dead-email flags become
    ''' "Y" or "N", and the status code becomes its display text.
    ''' </summary>
    Private Function RebuildExportTO() As CampaignDtlExportTO
        'handle the status values, convert to list verfication name
        Dim iTO As New CampaignDtlExportTO
        iTO = AddHeaderToTO(iTO)
        ' The status text comes from the data source of the grid's status combo column, which
        ' requires the first table style to contain a column keyed by FN_STATUS.
        Dim statusGridColSty As Dalsadex.WinForms.DataGridComboBoxColumn = _
            m_objForm.dgEmail.TableStyles.Item(0).GridColumnStyles(CampaignDtlExportRO.FN_STATUS)
        Dim statusTBL As DataTable = statusGridColSty.DataSource

        For i As Int64 = 0 To m_objForm.dtEmail.Rows.Count - 1
            Dim iRO As New CampaignDtlExportRO
            For j As Int64 = 0 To iRO.DataFieldNames.Length - 1
                ' Only a value equal to the string "1" becomes "Y"; "0", an empty cell or DBNull
                ' becomes "N".
                If String.Compare(iRO.DataFieldNames(j), CampaignDtlExportRO.FN_SUBSCRIBE, True) = 0 Then
                    If String.Compare(CType(Formatter.ReplaceDBNull(m_objForm.dtEmail.Rows(i).Item(iRO.DataFieldNames(j))), String), "1") = 0 Then
                        iRO.DataFieldValue(iRO.DataFieldNames(j)) = "Y"
                    Else
                        iRO.DataFieldValue(iRO.DataFieldNames(j)) = "N"
                    End If
                ElseIf String.Compare(iRO.DataFieldNames(j), CampaignDtlExportRO.FN_DEAD_EMAIL, True) = 0 Then
                    If String.Compare(CType(Formatter.ReplaceDBNull(m_objForm.dtEmail.Rows(i).Item(iRO.DataFieldNames(j))), String), "1") = 0 Then
                        iRO.DataFieldValue(iRO.DataFieldNames(j)) = "Y"
                    Else
                        iRO.DataFieldValue(iRO.DataFieldNames(j)) = "N"
                    End If
                ElseIf String.Compare(iRO.DataFieldNames(j), CampaignDtlExportRO.FN_STATUS, True) = 0 Then
                    ' The stored status is used as a row index into the combo table, and the text
                    ' comes from its second column, e.g. status 2 reads statusTBL.Rows(2)(1). A
                    ' DBNull status makes the CInt conversion throw.
                    iRO.DataFieldValue(iRO.DataFieldNames(j)) =
                        CType(Formatter.ReplaceDBNull(statusTBL.Rows(CInt(m_objForm.dtEmail.Rows(i).Item(iRO.DataFieldNames(j))))(1)), String)
                Else
                    iRO.DataFieldValue(iRO.DataFieldNames(j)) =
                        CType(Formatter.ReplaceDBNull(m_objForm.dtEmail.Rows(i).Item(iRO.DataFieldNames(j))), String)
                End If
            Next

            Try
                iTO.AddRecord(iRO)
            Catch ex As Exception
                'not necessry, for display warning.
            End Try

        Next

        Return iTO
    End Function

    ''' <summary>
    ''' Each validation failure exits with the form still open so the user can correct the input.
    ''' </summary>
    Private Sub CmdExportFileOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExportFileOK.Click
        If Me.RadDelim.Checked = True Then
            ' A delimiter made only of spaces fails the Trim test and is rejected with message 1,
            ' which is formatted with the option's label.
            If TxtDelimiter.Text.Length < 1 Or Trim(TxtDelimiter.Text) = "" Then
                MessageHelper.ShowMsg(ScreenMessageType.InfoMessage, _
                    String.Format(MessageHelper.GetMessageText(1), RadDelim.Text))
                Exit Sub
            End If

        End If


        ' The path is recorded on the main form only after the extension matches the chosen
        ' format.
        If CheckFileExtentsion() Then
            m_objForm.SetPathLocation(TxtFilePath.Text)
        Else
            Exit Sub
        End If

        'delete the file if exists
        If Not (m_isWhichTmpl = "" AndAlso m_objForm.dtEmail.Rows.Count <= 0) AndAlso Not DeleteExistedFile() Then
            ' Reached when the user declines the overwrite or the delete fails. A default export
            ' of an empty mail list skips the prompt, so ConfirmExportFile can report the empty
            ' list without touching any file.
            Exit Sub
        End If
        ' Must run after validation and before export because the export methods read
        ' m_column_Separater.
        SetColumnSeperater()

        ExportFile(m_isWhichTmpl)

        EnabledFocus()
        Me.Close()
    End Sub
    'delete file if exists, should prompt first.
    Private Function DeleteExistedFile() As Boolean
        ' Returns True when no file exists or the user confirms and the delete succeeds. A "No"
        ' answer or a failed delete returns False, and a failure is also shown and logged.
        Try
            If System.IO.File.Exists(TxtFilePath.Text) Then
                If MessageHelper.ConfirmMsg(MessageHelper.GetMessageText(29), _
                MessageBoxButtons.YesNo) = MsgBoxResult.Yes Then
                    System.IO.File.Delete(TxtFilePath.Text)
                    Return True
                End If
            Else
                Return True
            End If
        Catch ex As System.Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
        Return False
    End Function
    Private Function CheckFileExtentsion() As Boolean
        ' The extension is lowercased first, so "List.CSV" passes the CSV check; Excel accepts
        ' only ".xls", so "book.xlsx" is rejected.
        Dim extension As String = System.IO.Path.GetExtension(TxtFilePath.Text).ToLower
        If RadCSV.Checked Then                                              '.csv
            If String.Compare(csvExten, extension) = 0 Then Return True
        ElseIf RadTAB.Checked Or RadDelim.Checked Then                      '.txt
            If String.Compare(txtExten, extension) = 0 Then Return True
        ElseIf RadExcel.Checked Then
            If String.Compare(".xls", extension) = 0 Then Return True
        End If
        ' Also reached when no format radio button is checked, or when the path has no extension.
        MessageHelper.ShowMsg(ScreenMessageType.Error, MessageHelper.GetMessageText(43))
        Return False
    End Function
    Private Sub SetColumnSeperater()
        ' Converting the delimiter text to Char keeps only its first character, e.g. ";;" gives
        ' ';'.
        If RadDelim.Checked Then
            m_column_Separater = CType(TxtDelimiter.Text, Char)
        ElseIf RadTAB.Checked Then
            m_column_Separater = ControlChars.Tab
        End If
    End Sub
    Private Sub EnabledFocus()
        'set campaign setup screen Enable=true
        m_objForm.Enabled = True
        m_objForm.Focus()
    End Sub
    Private Sub RadCSV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadCSV.CheckedChanged
        Try
            OpenDialog("CSV File (*.csv)|*.csv", False)
        Catch ex As System.Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the save dialog's filter for the chosen format; only the custom-delimiter option
    ''' enables the delimiter box.
    ''' </summary>
    Private Sub OpenDialog(ByVal dialogFilter As String, ByVal enable As Boolean)
        SaveFileDialog1.Filter = dialogFilter
        TxtDelimiter.Enabled = enable
    End Sub

    Private Sub RadTAB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadTAB.CheckedChanged
        Try
            OpenDialog("Text Files (*.txt)|*.txt|All Files|*.*", False)
        Catch ex As System.Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub
    Private Sub RadDelim_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadDelim.CheckedChanged
        Try
            OpenDialog("Text Files (*.txt)|*.txt|All Files|*.*", True)
        Catch ex As System.Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

    Private Sub RdoExcel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadExcel.CheckedChanged
        Try
            OpenDialog("Excel File (*.xls)|*.xls", False)
        Catch ex As System.Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Passed only to the Excel writer, after the Load handler has cut it to 30 characters.
    ''' </summary>
    Public m_CampaignName As String = ""


End Class
End Namespace
