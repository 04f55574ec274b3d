' Saves imported opt-out addresses and drives the preview step of the import form. Clicking
' Preview checks the delimiter, file path, worksheet and character set, then ImportPreview reads a
' capped number of rows from an Excel sheet, a CSV file or a delimited text file into a
' CampaignDtlImportTO. It rejects headers whose columns repeat a name, binds the rows to dgPreview
' and hides columns that are empty in the first row. SaveOptOutRecords wraps AddOptOutListTO and
' the optional batched update of campaign import rows in one handler transaction. OptOutEmail
' gathers the imported rows that match valid opt-out addresses.
Imports MELRANIX.App.OptOut.Handler
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.App.Common.Data
Imports MELRANIX.App.DataHandler
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign.Handler
Imports Infrastructure.Data
Imports Infrastructure.Web.UI
Imports System.IO

Namespace Main
Partial Public Class ImportFileForm
    Inherits Base.BaseForm

    ''' <summary>
    ''' Builds a fresh OptOutTO with one record per input email and saves it through SaveDetail. An
    ''' email that already has a key gets its stored record re-marked as a user opt-out with
    ''' Modify(). Any other email goes in as a new record. Every record in one call shares a single
    ''' system timestamp.
    ''' </summary>
    Private Function AddOptOutListTO(ByVal optTO As OptOutTO) As OptOutTO
        Dim optAddTO As New OptOutTO

        Dim sysDateTime As Date

        sysDateTime = Infrastructure.SystemUtility.GetSystemDateTime
        Dim intOptOutType As Object = Infrastructure.InfConstant.OPTOUT_TYPE_BY_USER

        ' The handler is released in the Finally block, so it is freed even when SaveDetail
        ' throws.
        Dim optHandler As New OptOutHandler(m_MELRANIXSession)

        Try
            Dim i As Long
            Dim rec As OptOutRO

            For i = 0 To optTO.ActiveRecordCount - 1
                'check duplicate Record?
                'add fld_opt_out_type

                rec = New OptOutRO
                rec.FLD_EMAIL = optTO.ActiveRecord(i).FLD_EMAIL.ToString

                ' If FindByPrimaryKey returns Nothing, no fields are set on that entry before it
                ' is added below.
                If optHandler.KeyExist(rec) Then
                    rec = optHandler.FindByPrimaryKey(rec)

                    If Not rec Is Nothing Then
                        rec.FLD_OPT_OUT_TYPE = intOptOutType
                        rec.FLD_LAST_MODIFY_DTTM = sysDateTime

                        rec.Modify()

                    End If

                Else
                    rec.FLD_OPT_OUT_TYPE = intOptOutType
                    rec.FLD_LAST_MODIFY_DTTM = sysDateTime

                End If

                optAddTO.AddRecord(rec)

            Next

            optHandler.SaveDetail(optAddTO)

        Finally
            optHandler.Remove()
        End Try

    End Function

    Private Function SynOptOutToMailList() As Boolean
        Return ChkSynAllMailList.Checked
    End Function

    ''' <summary>
    ''' Removes the first record, stores the rest as opt-outs and, if the sync checkbox is ticked,
    ''' marks matching campaign import emails. The transaction is rolled back on any exception and
    ''' the error is shown to the user, not rethrown.
    ''' </summary>
    Private Function SaveOptOutRecords(ByVal optTO As OptOutTO)

        Dim optHandler As New OptOutHandler(MELRANIXSession)
        Dim campHandler As New CampaignHandler(MELRANIXSession)
        Dim strQueryEmail(0), strQueryEmailSQL(0), strParam(0) As String
        Dim optRO As New OptOutRO

        Dim appMsgList As New MELRANIX.WinsForm.Common.Message.MessageList

        optHandler.Transaction.BeginTrans()
        Try
            ' The first record is discarded before saving, so it is never written as an opt-out
            ' and plays no part in the sync filter.
            optTO.RemoveRecord(0)

            AddOptOutListTO(optTO)

            If SynOptOutToMailList() Then
                If optTO.ActiveRecordCount > 0 Then

                    Dim i As Integer
                    Dim batchCount As Integer
                    ' " 1=2 " is always false, so each email can be appended with " or ..."
                    ' without a special first case. A batch with no emails matches no rows.
                    Dim strFilter As String = " 1=2 "

                    For i = 0 To optTO.ActiveRecordCount - 1
                        ' ToSQLString is applied to every email before it is joined into the
                        ' filter text.
                        strFilter &= " or " & CampaignDtlImportRO.FN_EMAIL & " = " & Infrastructure.Formatter.ToSQLString(optTO.ActiveRecord(i).FLD_EMAIL)
                        batchCount += 1

                        ' This keeps each OR chain under SQL_OR_MAXIMUM_COUNT terms. With a limit
                        ' of 3 and 7 emails, UpdateOptOut runs after the 3rd and 6th email, and
                        ' the final call below handles the 7th.
                        If batchCount >= Infrastructure.InfConstant.SQL_OR_MAXIMUM_COUNT Then
                            campHandler.UpdateOptOut(strFilter)
                            batchCount = 0

                            strFilter = " 1=2 "
                        End If
                    Next

                    ' Flushes the remaining emails. If the count was an exact multiple of the
                    ' limit, this sends only " 1=2 " and updates nothing.
                    campHandler.UpdateOptOut(strFilter)
                End If
            End If


            optHandler.Transaction.CommitTrans()
        Catch ex As Exception
            optHandler.Transaction.RollbackTrans()
            MELRANIX.WinsForm.Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try

        optHandler.Remove()

    End Function

    ''' <summary>
    ''' Returns every row of iTO whose email matches an opt-out address. Addresses that fail
    ''' chkEmail are skipped, and their messages stay in the local list without being shown. An
    ''' address that appears twice in optTO adds its matches twice.
    ''' </summary>
    Private Function OptOutEmail(ByVal optTO As OptOutTO, ByVal iTO As CampaignDtlImportTO) As ArrayList
        Dim optRO As New OptOutRO
        Dim optOutEmailTO As New ArrayList
        Dim messageList As New MELRANIX.WinsForm.Common.Message.MessageList

        Dim i, y As Long

        For i = 0 To optTO.ActiveRecordCount - 1
            Dim recArray As New ArrayList

            optRO = optTO.ActiveRecord(i)

            If MELRANIX.WinsForm.Common.Validator.chkEmail(optRO.FLD_EMAIL, "", True, messageList, Nothing) Then
                recArray = iTO.Search(OptOutRO.FN_EMAIL.ToUpper, optRO.FLD_EMAIL, True)
                If recArray.Count > 0 Then
                    For y = 0 To recArray.Count - 1
                        optOutEmailTO.Add(recArray(y))
                    Next
                End If
            End If
        Next

        Return optOutEmailTO

    End Function

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, so the .xls dialog opens whichever way the
    ''' radio button changes.
    ''' </summary>
    Private Sub RadExcel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadExcel.CheckedChanged
        Try
            OpenDialog("Excel File (*.xls)|*.xls", False)
            DisableExcelGrpWorkSheet()

        Catch ex As Exception
            MELRANIX.WinsForm.Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Falls back to the system default encoding when no character set is selected.
    ''' </summary>
    Private Function ImportPreview() As Boolean
        Return ImportPreview(System.Text.Encoding.Default)
    End Function

    ''' <summary>
    ''' Returns False only when the header columns repeat a value. An empty file still returns True
    ''' with nothing bound to the grid.
    ''' </summary>
    Private Function ImportPreview(ByVal charSets As Text.Encoding) As Boolean

        ' Runs first so that m_column_Separater holds the current choice before the text reader
        ' copies it.
        SetColumnSeperater()

        Dim iTO As New CampaignDtlImportTO
        Dim headerRO As New CampaignDtlImportRO
        Dim rec As New OptOutRO

        If RadExcel.Checked Then
            Dim iFLO As New CampaignDtlImportXFLO
            ' Excel and CSV input both go through the DataTable reader, so charSets affects only
            ' the delimited text branch.
            iFLO.Read(GetXLSDataSetFromWorkSheet(), iTO, True, Infrastructure.InfConstant.PREVIEW_LIMIT_OF_RECORD)

        ElseIf RadCSV.Checked Then
            Dim iFLO As New CampaignDtlImportXFLO
            iFLO.Read(GetCSVDataTable(), iTO, True, Infrastructure.InfConstant.PREVIEW_LIMIT_OF_RECORD)

        Else
            Dim iFLO As New CampaignDtlImportFLO
            iFLO.ColumnSeparater = Me.m_column_Separater
            iFLO.TextIdentifier = Me.m_TextIdentifier
            iFLO.Read(TxtFilePath.Text, iTO, True, Infrastructure.InfConstant.PREVIEW_LIMIT_OF_RECORD, charSets)

            ' Resets the separator to a comma after each text read. SetColumnSeperater above sets
            ' it again on the next preview.
            Me.m_column_Separater = ","c
        End If

        If iTO Is Nothing Then
            MELRANIX.WinsForm.Common.Message.MessageHelper.ShowMsg(MELRANIX.WinsForm.Common.Message.MessageHelper.SCRMSG_ERROR, MELRANIX.WinsForm.Common.Message.MessageHelper.GetMessageText(44))
        Else
            If iTO.ActiveRecordCount > 0 Then
                ' The first record holds the column names. It must pass ValidateColumnName before
                ' the dropdowns and grid are filled.
                headerRO = iTO.ActiveRecord(0)

                If Not ValidateColumnName(headerRO) Then
                    MELRANIX.WinsForm.Common.Message.MessageHelper.ShowMsg(MELRANIX.WinsForm.Common.Message.MessageHelper.SCRMSG_ERROR, MELRANIX.WinsForm.Common.Message.MessageHelper.GetMessageText(89))
                    Return False
                End If

                LoadColumnNameToDropdownList(headerRO)
                BuildPreviewGridStyle(m_objForm.m_CampaignDtlHeaderRO)
                dgPreview.DataSource = iTO.ToDataTable()
                InvisibleColumns(dgPreview.DataSource)
            End If

            dgPreview.Refresh()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Compares every pair of distinct field names. It returns False when two fields hold the same
    ''' trimmed value, ignoring case. For example, "Email" and "EMAIL" fail, while two blank columns
    ''' pass. A blank column next to a filled one also passes, because the lengths differ.
    ''' </summary>
    Private Function ValidateColumnName(ByVal headerRO As CampaignDtlImportRO) As Boolean
        Dim i, y As Integer
        Dim strRef, strValue As String

        Dim isValid As Boolean = True

        For i = 0 To headerRO.DataFieldNames.Length - 1
            strRef = Infrastructure.Formatter.ReplaceNullString(headerRO.DataFieldNames(i)).Trim
            If headerRO.HasDataField(strRef) Then
                strValue = Infrastructure.Formatter.ReplaceNullString(headerRO.DataFieldValue(strRef)).Trim

                For y = 0 To headerRO.DataFieldNames.Length - 1
                    Dim strCurrent As String = Infrastructure.Formatter.ReplaceNullString(headerRO.DataFieldNames(y)).Trim
                    ' Field names are compared case-sensitively here, so a field is skipped only
                    ' when it meets itself.
                    If Not String.Compare(strRef, strCurrent) = 0 Then
                        If headerRO.HasDataField(strCurrent) Then
                            Dim strCurrentVal As String = Infrastructure.Formatter.ReplaceNullString(headerRO.DataFieldValue(strCurrent)).Trim
                            If strValue.Length > 0 Or strCurrentVal.Length > 0 Then
                                If String.Compare(strValue, strCurrentVal, True) = 0 Then
                                    Return False
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next

        Return isValid

    End Function

    ''' <summary>
    ''' The CSV's folder is the ADO data source and its file name is the table queried. The paths
    ''' are set only while RadCSV is checked, which is the only case in which ImportPreview calls
    ''' this method.
    ''' </summary>
    Private Function GetCSVDataTable() As DataTable
        Dim daoADOConnection As MELRANIX.App.ADOConnection.Dao.ADOConnectionDao
        Try
            daoADOConnection = New MELRANIX.App.ADOConnection.Dao.ADOConnectionDao(True, True)
            Dim fileName As String
            Dim fileDir As String
            If RadCSV.Checked Then
                fileDir = Path.GetDirectoryName(TxtFilePath.Text)
                fileName = Path.GetFileName(TxtFilePath.Text)
            End If

            daoADOConnection.SetDataSource(fileDir)
            daoADOConnection.MakeConnection()
            Return daoADOConnection.GetExcelCSVDataTable(fileName)
        Catch ex As Exception
            Throw ex
        Finally
            daoADOConnection.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' The whole workbook path is the data source. The table read is the worksheet name shown in
    ''' CbxXLSWrokSheet.
    ''' </summary>
    Private Function GetXLSDataSetFromWorkSheet() As DataTable
        Dim daoADOConnection As MELRANIX.App.ADOConnection.Dao.ADOConnectionDao

        Try
            daoADOConnection = New MELRANIX.App.ADOConnection.Dao.ADOConnectionDao(False, True)
            daoADOConnection.SetDataSource(TxtFilePath.Text)
            daoADOConnection.MakeConnection()
            Dim dt As DataTable = daoADOConnection.GetExcelCSVDataTable(CbxXLSWrokSheet.GetItemText(CbxXLSWrokSheet.SelectedItem))
            daoADOConnection.CloseConnection()
            Return dt
        Catch ex As Exception
            Throw ex
        Finally
            daoADOConnection.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Reverses InvisibleColumns by giving every zero-width column a width of 150. Each table
    ''' column must have a column style of the same name in table style 0.
    ''' </summary>
    Private Sub VisibleColumns(ByVal previewDataTable As DataTable)
        Dim i As Integer
        For i = 0 To previewDataTable.Columns.Count - 1
            If dgPreview.TableStyles(0).GridColumnStyles.Item(previewDataTable.Columns(i).ColumnName).Width = 0 Then
                dgPreview.TableStyles(0).GridColumnStyles.Item(previewDataTable.Columns(i).ColumnName).Width = 150
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hides any column whose first-row value is empty by setting its width to 0. ImportPreview
    ''' calls this only when there is at least one record, so Rows(0) exists there.
    ''' </summary>
    Private Sub InvisibleColumns(ByVal previewDataTable As DataTable)
        Dim i As Integer
        For i = 0 To previewDataTable.Columns.Count - 1
            If String.Compare(Infrastructure.Formatter.ReplaceNullString(previewDataTable.Rows(0).Item(i).ToString), "", True) = 0 Then
                dgPreview.TableStyles(0).GridColumnStyles.Item(previewDataTable.Columns(i).ColumnName).Width = 0
            End If
        Next
    End Sub

    Private Sub CmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPreview.Click
        Try
            If RadDelim.Checked Then
                ' Rejects both an empty delimiter and one made only of whitespace.
                If TxtDelimiter.Text.Length < 1 Or Trim(TxtDelimiter.Text) = "" Then
                    MELRANIX.WinsForm.Common.Message.MessageHelper.ShowMsg(MELRANIX.WinsForm.Common.Message.MessageHelper.SCRMSG_ERROR, String.Format(MELRANIX.WinsForm.Common.Message.MessageHelper.GetMessageText(1), RadDelim.Text))
                    Exit Sub
                End If
            End If

            ' The path is handed to the parent form only after CheckFilePath passes. Otherwise the
            ' click ends here.
            If CheckFilePath() Then m_objForm.SetPathLocation(TxtFilePath.Text) Else Exit Sub

            If RadExcel.Checked Then
                If Me.IsWorkSheetSelected() = False Then
                    Exit Sub
                End If
            End If

            Dim iCharSets As New ImportEncodingHandler

            ' A list entry of Nothing means no specific encoding is chosen, so the
            ' default-encoding overload is used.
            If iCharSets.Item(CbxCharSet.SelectedIndex) Is Nothing Then
                If Not ImportPreview() Then
                    Exit Sub
                End If
            Else
                If Not ImportPreview(iCharSets.Item(CbxCharSet.SelectedIndex)) Then
                    Exit Sub
                End If
            End If

            ' Sets the charset choice to the first entry after a preview that ran with no
            ' selection.
            If CbxCharSet.SelectedIndex = -1 Then CbxCharSet.SelectedIndex = 0

            ' The view switches from the import panel to the preview panel only when every check
            ' and the preview itself have succeeded.
            GrpImport.Visible = False
            GrpPreview.Visible = True

        Catch ex As Exception
            MELRANIX.WinsForm.Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

End Class
End Namespace
