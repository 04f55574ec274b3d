' Builds the form's shared email DataTable from a set of imported records. Record 0 is treated as
' the header: it feeds the column mapping, and data is read from record 1 onward. Each data record
' has its email checked first. A valid email is then looked up among existing rows and either
' added, used to update the matched row, or skipped, depending on which import radio button is
' checked. Success, fail and ignore counters are updated along the way. Rejected rows are written
' to an error log, the progress window is closed, and the same form table is returned.
Imports System.Runtime.InteropServices
Imports MELRANIX.App.Campaign.DA
Imports MELRANIX.App.Campaign.BO
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.WinsForm.Base
Imports MELRANIX.WinsForm.Control
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message
Imports System.Windows.Forms.VisualStyles
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar

Imports System.Runtime.InteropServices.Marshal
Imports Infrastructure
Imports Infrastructure.Formatter
Imports Infrastructure.Logging

Namespace Main
    Partial Public Class ImportFileForm
        Inherits BaseForm

#Region "Declarations "

#End Region

#Region "BuildDataTable"

        ''' <summary>
        ''' This function build the data table
        ''' </summary>
        Private Function BuildDataTable(ByVal optTO As Object, ByVal optRO As Object) As DataTable
            Dim msgList As New MessageList
            ' Collects one line per rejected record in the form "row,'email',reason", and is
            ' written to the error log only if something was added.
            Dim invalidRow As String
            Dim row As DataRow
            Dim arrDuplicatePosition As ArrayList
            Dim columnMapping As ArrayList


            ' Outside append mode the table starts empty. In append mode the existing rows are
            ' kept, so the new records are added to them.
            If Not IsAppendMode() Then
                m_objForm.dtEmail.Rows.Clear()
            End If

            ' Excludes the header record. For example, 101 records give 100 data rows, which
            ' matches the loop from 1 to ActiveRecordCount - 1.
            m_totalRecordCount = optTO.ActiveRecordCount - 1
            If Not m_isOptOut Then
                Call ProgressBarSetting(m_totalRecordCount)
            End If


            ' Built from header record 0. In append mode each entry gives the target column for
            ' the matching position in DataFieldValues.
            columnMapping = GetColumnMapping(optTO.ActiveRecord(0), IsAppendMode())

            For i As Long = 1 To optTO.ActiveRecordCount - 1

                ' The optRO argument is overwritten on each pass, so the value passed in by the
                ' caller is not used.
                optRO = optTO.ActiveRecord(i)
                ' Replaces a null email before validation so the validators and string operations
                ' get a string.
                If optRO.FLD_EMAIL Is Nothing Then
                    optRO.FLD_EMAIL = ReplaceNullString(optRO.FLD_EMAIL).Trim    ' Set FLD_EMAIL = N"" instead of Null
                End If

                'Validate email format +  Check email Is empty Or not + chkMaxLength On email
                If Not Validator.chkEmail(optRO.FLD_EMAIL, optRO.FN_EMAIL, True, msgList, Nothing) _
                    Or Not Validator.ChkEmpty(optRO.FLD_EMAIL, optRO.FN_EMAIL, msgList) _
                    Or Not Validator.ChkLength(optRO.FLD_EMAIL, Infrastructure.InfConstant.LENGTH_EMAIL, optRO.FN_EMAIL, msgList) Then

                    ' Failed emails are also gathered one per line in m_failEmail, alongside the
                    ' counter.
                    m_failCount += 1
                    m_failEmail = m_failEmail & optRO.FLD_EMAIL & vbNewLine

                    ' The reported row number is i + 1, so data record 1 is written as row 2 and
                    ' the header counts as row 1.
                    invalidRow = invalidRow & CStr(i + 1) & "," & "'" & optRO.FLD_EMAIL & "'" & ", Invalid Email Format" & vbNewLine
                Else
                    ' The key is cut to LENGTH_EMAIL, the same limit used when the email is
                    ' stored, so a stored value and its incoming record compare alike.
                    Dim emailKey As String = Strings.Left(ReplaceNullString(optRO.FLD_EMAIL), Infrastructure.InfConstant.LENGTH_EMAIL)
                    arrDuplicatePosition = GetDuplicatePosition(emailKey)

                    If arrDuplicatePosition.Count > 0 Then
                        ' With a duplicate found, Overwrite and the default branch both only count
                        ' the record as ignored. AppendReplace takes the first matching row so it
                        ' can be edited in place, and counts it as a success here.
                        If RadOverwrite.Checked Then
                            m_ignoreCount += 1

                            invalidRow = invalidRow & CStr(i + 1) & "," & "'" & optRO.FLD_EMAIL & "'" & ", Duplicate Email Address" & vbNewLine
                        ElseIf RadAppendReplace.Checked Then
                            m_successCount += 1
                            row = m_objForm.dtEmail.Rows(arrDuplicatePosition(0))
                        Else
                            m_ignoreCount += 1
                            invalidRow = invalidRow & CStr(i + 1) & "," & "'" & optRO.FLD_EMAIL & "'" & ", Duplicate Email Address" & vbNewLine
                        End If
                    Else
                        row = m_objForm.dtEmail.NewRow
                    End If

                    ' Writes fields only when the record is new or is replacing a row. It skips
                    ' this when AppendIgnoreDup or Overwrite is checked and a duplicate exists.
                    If Not ((RadAppendIgnoreDup.Checked OrElse RadOverwrite.Checked) AndAlso arrDuplicatePosition.Count > 0) Then

                        row.Item(CampaignDtlImportRO.FN_EMAIL) = Strings.Left(Trim(optRO.FLD_EMAIL), Infrastructure.InfConstant.LENGTH_EMAIL)
                        row.Item(CampaignDtlImportRO.FN_USER_NAME) = Strings.Left(Trim(optRO.FLD_USER_NAME), 255)

                        If IsAppendMode() Then
                            ' A mapping of -1 marks a source column with no target, and that value
                            ' is dropped. Every mapped value is trimmed and cut to 255 characters.
                            For p As Integer = 0 To columnMapping.Count - 1
                                If Not columnMapping(p) = -1 Then
                                    row.Item(columnMapping(p)) = Strings.Left(Trim(optRO.DataFieldValues(p)), 255)
                                End If
                            Next
                        Else
                            ' Without append mode the thirty fixed custom fields are copied
                            ' directly, each trimmed and cut to 255 characters.
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_1) = Strings.Left(Trim(optRO.FLD_CUSTOM_1), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_2) = Strings.Left(Trim(optRO.FLD_CUSTOM_2), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_3) = Strings.Left(Trim(optRO.FLD_CUSTOM_3), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_4) = Strings.Left(Trim(optRO.FLD_CUSTOM_4), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_5) = Strings.Left(Trim(optRO.FLD_CUSTOM_5), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_6) = Strings.Left(Trim(optRO.FLD_CUSTOM_6), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_7) = Strings.Left(Trim(optRO.FLD_CUSTOM_7), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_8) = Strings.Left(Trim(optRO.FLD_CUSTOM_8), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_9) = Strings.Left(Trim(optRO.FLD_CUSTOM_9), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_10) = Strings.Left(Trim(optRO.FLD_CUSTOM_10), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_11) = Strings.Left(Trim(optRO.FLD_CUSTOM_11), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_12) = Strings.Left(Trim(optRO.FLD_CUSTOM_12), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_13) = Strings.Left(Trim(optRO.FLD_CUSTOM_13), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_14) = Strings.Left(Trim(optRO.FLD_CUSTOM_14), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_15) = Strings.Left(Trim(optRO.FLD_CUSTOM_15), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_16) = Strings.Left(Trim(optRO.FLD_CUSTOM_16), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_17) = Strings.Left(Trim(optRO.FLD_CUSTOM_17), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_18) = Strings.Left(Trim(optRO.FLD_CUSTOM_18), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_19) = Strings.Left(Trim(optRO.FLD_CUSTOM_19), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_20) = Strings.Left(Trim(optRO.FLD_CUSTOM_20), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_21) = Strings.Left(Trim(optRO.FLD_CUSTOM_21), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_22) = Strings.Left(Trim(optRO.FLD_CUSTOM_22), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_23) = Strings.Left(Trim(optRO.FLD_CUSTOM_23), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_24) = Strings.Left(Trim(optRO.FLD_CUSTOM_24), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_25) = Strings.Left(Trim(optRO.FLD_CUSTOM_25), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_26) = Strings.Left(Trim(optRO.FLD_CUSTOM_26), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_27) = Strings.Left(Trim(optRO.FLD_CUSTOM_27), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_28) = Strings.Left(Trim(optRO.FLD_CUSTOM_28), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_29) = Strings.Left(Trim(optRO.FLD_CUSTOM_29), 255)
                            row.Item(CampaignDtlImportRO.FN_CUSTOM_30) = Strings.Left(Trim(optRO.FLD_CUSTOM_30), 255)
                        End If

                        ' Only newly created rows are added and counted here. A replaced row
                        ' already belongs to the table and was counted when it was chosen, so
                        ' adding it again is avoided.
                        If Not RadAppendReplace.Checked OrElse arrDuplicatePosition.Count = 0 Then
                            m_objForm.dtEmail.Rows.Add(row)
                            m_successCount += 1
                        End If
                    End If
                End If
                ' Runs for every record, including failed and ignored ones, so the bar advances
                ' once per data row up to m_totalRecordCount.
                If Not m_isOptOut Then
                    Call ProgressBarStatus(m_totalRecordCount)
                End If
            Next


            ' The header is prepended only when at least one row was rejected. Otherwise no log
            ' entry is written.
            If String.Compare(ReplaceNullString(invalidRow), "") <> 0 Then
                invalidRow = ExcelErrorLogFileHeader() + invalidRow
                ExceptionLogger.ExcelErrorLog(invalidRow)

            End If

            ' Marks the progress window as stopped before closing it. The returned table is the
            ' form's own dtEmail, changed in place rather than copied.
            m_progress.stopButtonClicked = True
            m_progress.Close()
            Return m_objForm.dtEmail

        End Function

#End Region

    End Class
End Namespace
