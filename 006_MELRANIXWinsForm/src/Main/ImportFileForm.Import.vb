' Imports a mail list or an opt-out file chosen in this dialog into the owning form `m_objForm`.
' The OK handler runs the steps in a fixed order: check the delimiter, check the path and
' extension, fix the separator and quote settings, then import. The import reads Excel and CSV
' data through one reader and other text files through a second reader. Either reader fills a
' `CampaignDtlImportTO`, which is turned into the owner's `dtEmail` table. The radio-button
' handlers only change the file-dialog filter and whether the delimiter box can be edited.
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Member.Entity
Imports System.IO
Imports Infrastructure
Imports Infrastructure.Data
Imports MELRANIX.WinsForm.Common.Message
Imports System.Data.OleDb
Imports System.Text
Imports MELRANIX.WinsForm.Common.Lookup
Imports Infrastructure.Caching
Imports Infrastructure.Data.Base
Imports Infrastructure.Web.UI
Imports Infrastructure.Logging
Imports Infrastructure.Security
Imports MELRANIX.WinsForm.Templete.TempleteObject
Imports MELRANIX.WinsForm.Common.TextResource

Namespace Main
    Partial Public Class ImportFileForm
        Inherits MELRANIX.WinsForm.Base.BaseForm

        ''' <summary>
        ''' The dialog closes with OK only when the import returns True. Any failure shows a message
        ''' and leaves the dialog open so the user can correct the input.
        ''' </summary>
        Private Sub CmdImportFileOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdImportFileOK.Click
            Try
                If RadDelim.Checked Then
                    ' A delimiter made only of spaces is rejected as well as an empty one, because
                    ' the trimmed text is also tested.
                    If TxtDelimiter.Text.Length < 1 Or Trim(TxtDelimiter.Text) = "" Then
                        MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Information, String.Format(MessageHelper.GetMessageText(1), RadDelim.Text))
                        Exit Sub
                    End If
                End If

                If CheckFilePath() Then
                    ' The path is passed to the owner form before the import runs, so the owner
                    ' keeps it even if the import later fails.
                    m_objForm.SetPathLocation(TxtFilePath.Text)
                Else
                    Exit Sub
                End If
                SetColumnSeperater()
                If ConfirmImportFile() Then
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                End If

            Catch ex As Exception
                MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Returns True only for an existing file whose extension matches the selected mode. An
        ''' empty path shows message 82, a missing file shows 42, and a wrong extension shows 43.
        ''' </summary>
        Private Function CheckFilePath() As Boolean
            If String.Compare(Formatter.ReplaceNullString(TxtFilePath.Text.Trim), "") = 0 Then
                MessageHelper.ShowMsg(MessageHelper.SCRMSG_ERROR, MessageHelper.GetMessageText(82))
                Return False
            End If
            ' The extension is lowercased before comparison, so "LIST.CSV" and "list.csv" are
            ' treated the same.
            Dim exten As String = Path.GetExtension(TxtFilePath.Text).ToLower
            If Not File.Exists(TxtFilePath.Text) Then
                MessageHelper.ShowMsg(MessageHelper.SCRMSG_ERROR, MessageHelper.GetMessageText(42))
                Return False
            End If
            If RadCSV.Checked Then
                If String.Compare(csvExten, exten) = 0 Then
                    Return True
                End If
            ElseIf RadTAB.Checked Or RadDelim.Checked Then
                If String.Compare(txtExten, exten) = 0 Or String.Compare(csvExten, exten) = 0 Then
                    Return True
                End If
            ElseIf RadExcel.Checked Then
                If String.Compare(xlsExten, exten) = 0 Then
                    Return True
                End If
            End If
            MessageHelper.ShowMsg(MessageHelper.SCRMSG_ERROR, MessageHelper.GetMessageText(43))
            Return False
        End Function

        Private Sub EnabledFocus()
            m_objForm.Enabled = True
            m_objForm.Focus()
        End Sub

        ''' <summary>
        ''' Sets the file-picker filter and enables the delimiter box, which only the
        ''' custom-delimiter mode passes True for.
        ''' </summary>
        Private Sub OpenDialog(ByVal dialogFilter As String, ByVal enable As Boolean)
            Me.OpenFileDialog1.Filter = dialogFilter
            Me.TxtDelimiter.Enabled = enable
        End Sub

        Private Sub RadCSV_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadCSV.CheckedChanged
            Try
                OpenDialog("CSV File (*.csv)|*.csv", False)
            Catch ex As Exception
                MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        Private Sub SetColumnSeperater()
            ' Clears the quote character first, so a value left from an earlier mode does not
            ' carry over into delimiter or Excel mode.
            m_TextIdentifier = Nothing
            If RadDelim.Checked Then
                ' CChar keeps only the first character, so a typed "|;" gives "|" as the
                ' separator.
                m_column_Separater = CChar(TxtDelimiter.Text)
            ElseIf RadTAB.Checked Then
                m_column_Separater = vbTab
                m_TextIdentifier = """"
            ElseIf RadCSV.Checked Then
                ' CSV mode sets only the quote character, because CSV data is read through
                ' GetCSVDataTable rather than the separator-based reader.
                m_TextIdentifier = """"
            End If
        End Sub

        Private Sub RadTAB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadTAB.CheckedChanged
            Try
                OpenDialog("Text Files (*.txt)|*.txt|All Files|*.*", False)
            Catch ex As Exception
                MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        Private Sub RadDelim_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadDelim.CheckedChanged
            Try
                OpenDialog("Text Files (*.txt)|*.txt|All Files|*.*", True)
            Catch ex As Exception
                MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The opt-out path always reports success after ImportOptOut. The mail-list path returns
        ''' whatever ImportMailList decides.
        ''' </summary>
        Private Function ConfirmImportFile() As Boolean
            If m_isOptOut Then
                ImportOptOut()
            Else
                Return ImportMailList()
            End If
            Return True
        End Function

        ''' <summary>
        ''' The checks run in this order: an email column must be chosen (message 71), it must
        ''' differ from the user-name column (70), and an empty user-name column needs the user's
        ''' Yes to continue (77). After an exception the catch block shows the error and the
        ''' function ends with the default False.
        ''' </summary>
        Private Function ImportMailList() As Boolean
            Try
                If Not CheckEmptyComboValue() Then
                    MessageHelper.ShowMsg(MessageHelper.SCRMSG_ERROR, MessageHelper.GetMessageText(71))
                    Return False
                End If
                If Not CheckComboValue() Then
                    MessageHelper.ShowMsg(MessageHelper.SCRMSG_ERROR, MessageHelper.GetMessageText(70))
                    Return False
                End If

                If Not CheckEmptyUserNameComboValue() Then
                    If MessageHelper.ConfirmMsg(MessageHelper.GetMessageText(77), MessageBoxButtons.YesNo) = MsgBoxResult.No Then
                        Return False
                    End If
                End If
                Me.Cursor = Cursors.WaitCursor

                Dim campaignDtlImportTO As New CampaignDtlImportTO
                If RadExcel.Checked Then
                    Dim xlsImportFL As New CampaignDtlImportXFLO
                    ' Excel and CSV both go through CampaignDtlImportXFLO, fed with an
                    ' already-built data source. Only plain text modes use the separator, the
                    ' quote character and the encoding.
                    xlsImportFL.Read(GetXLSDataSetFromWorkSheet(), campaignDtlImportTO, True, 0)
                ElseIf RadCSV.Checked Then
                    Dim CSVImportFL As New CampaignDtlImportXFLO
                    CSVImportFL.Read(GetCSVDataTable(), campaignDtlImportTO, True, 0)
                Else
                    Dim flImportFL As New CampaignDtlImportFLO
                    flImportFL.ColumnSeparater = m_column_Separater
                    flImportFL.TextIdentifier = m_TextIdentifier
                    flImportFL.Read(TxtFilePath.Text, campaignDtlImportTO, True, GetEncodingCharSet())
                End If
                If campaignDtlImportTO Is Nothing Then
                    MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Information, MessageHelper.GetMessageText(44))
                    Me.Cursor = Cursors.Default
                    Return False
                End If
                ' Columns are rearranged only when either combo has moved past its first entry.
                If CbxEmail.SelectedIndex > 0 Or CbxUserName.SelectedIndex > 0 Then
                    SwapROData(campaignDtlImportTO)
                End If
                Dim campaignDtlImportRO As New CampaignDtlImportRO
                ' More than one record is required, and record 0 supplies header names when not
                ' appending. A file with just one record returns False without a message.
                If campaignDtlImportTO.ActiveRecordCount > 1 Then
                    Dim cols As New ArrayList
                    If Not IsAppendMode() Then
                        BuildHeaderName(campaignDtlImportTO.ActiveRecord(0), m_objForm.m_CampaignDtlHeaderRO)
                    End If
                    m_objForm.dtEmail = BuildDataTable(campaignDtlImportTO, campaignDtlImportRO)
                    ShowNullRecordCount()
                    m_objForm.CalTotalCount()
                    Me.Cursor = Cursors.Default
                    ' Success is total minus failed minus ignored. For example, 100 records with 3
                    ' failures and 2 ignored report 95 successes. The counters are read after
                    ' BuildDataTable and ShowNullRecordCount have run.
                    Dim total As String = m_MainFormLabel.GetString("LblImportSuccessCount") & " " & CStr(m_totalRecordCount - m_failCount - m_ignoreCount) & _
                        ", " & m_MainFormLabel.GetString("LblImportFailCount") & " " & CStr(m_failCount) & ",  " & _
                        m_MainFormLabel.GetString("LblImportIgnoreCount") & " " & CStr(m_ignoreCount)
                    ' The error log is shown before the summary message, and only when something
                    ' failed or was ignored.
                    ShowExcelErrorLogFile()
                    MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Information, total)
                    m_objForm.StatusPanel1.Text = total
                    Return True
                End If
                Me.Cursor = Cursors.Default
                Return False
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Function

        Private Sub ShowExcelErrorLogFile()
            If m_failCount > 0 Or m_ignoreCount > 0 Then
                ExceptionLogger.ShowExcelErrorLog()
            End If
        End Sub

        ''' <summary>
        ''' Builds the header row of the comma-separated error log, ending with CRLF so the data
        ''' rows start on a new line.
        ''' </summary>
        Private Function ExcelErrorLogFileHeader() As String
            Return "Row No, Email Address, Error Description" & vbCrLf
        End Function


        ''' <summary>
        ''' Returns False when the selected email entry shows empty text, meaning no email column
        ''' has been chosen.
        ''' </summary>
        Private Function CheckEmptyComboValue() As Boolean
            If String.Compare(CbxEmail.GetItemText(CbxEmail.SelectedItem), "", True) = 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Returns False when the selected user-name entry's text is empty. The caller treats that
        ''' as optional and asks the user to confirm.
        ''' </summary>
        Private Function CheckEmptyUserNameComboValue() As Boolean
            If String.Compare(CbxEmail.GetItemText(CbxUserName.SelectedItem), "", True) = 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Compares the two selections without regard to case. Picking the same column for both
        ''' email and user name returns False.
        ''' </summary>
        Private Function CheckComboValue() As Boolean
            If String.Compare(CbxEmail.GetItemText(CbxEmail.SelectedItem), _
            CbxUserName.GetItemText(CbxUserName.SelectedItem), True) = 0 Then
                Return False
            Else
                Return True
            End If
        End Function

#Region " Designer Code "

#End Region

    End Class

End Namespace
