' Validates each imported email record, removes invalid or duplicate ones and logs them, and
' matches imported column titles to the email grid's columns. ValidateEmail keeps its results in
' the form's shared counters. GetColumnMapping first fills one slot per non-system grid column,
' then overwrites slots by title position.
Imports Infrastructure
Imports Infrastructure.Data
Imports Infrastructure.Logging
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.WinsForm.Base
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message
Imports Exception = System.Exception
Imports System.Web

Namespace Main

    Partial Public Class ImportFileForm
        Inherits BaseForm

#Region "private member"
#End Region

#Region "Private Method"
        ''' <summary>
        ''' Returns the same optTO after its failed records are removed; results also land in
        ''' m_totalRecordCount, m_failCount, m_ignoreCount, m_successCount and m_failEmail.
        ''' </summary>
        Private Function ValidateEmail(ByVal optTO As Object, ByVal optRO As Object)
            Dim objMsgList As New MessageList

            Dim failstr As String
            Dim failList As New ArrayList
            Dim successList As New ArrayList

            m_totalRecordCount = optTO.ActiveRecordCount - 1
            Dim i As Long = 1
            Dim totRecord As Long = optTO.ActiveRecordCount - 1

            ' Record 0 is skipped, so only indexes 1 to ActiveRecordCount - 1 are validated and
            ' counted.
            For i = 1 To totRecord

                optRO = optTO.ActiveRecord(i)

                optRO.FLD_EMAIL = Formatter.ReplaceNullString(optRO.FLD_EMAIL).Trim

                ' Or does not short-circuit, so all three validators always run and each may add
                ' its own message to objMsgList.
                If Not Validator.chkEmail(optRO.FLD_EMAIL, optRO.FN_EMAIL, True, objMsgList) Or _
                       Not Validator.ChkEmpty(optRO.FLD_EMAIL, optRO.FN_EMAIL, objMsgList) Or _
                       Not Validator.ChkLength(optRO.FLD_EMAIL, Infrastructure.InfConstant.LENGTH_EMAIL, optRO.FN_EMAIL, objMsgList) Then

                    failList.Add(optRO)
                    m_failCount += 1
                    m_failEmail = m_failEmail & optRO.FLD_EMAIL & vbNewLine

                    ' The row number written is i + 1, so record 3 holding a@b logs as 4,'a@b',
                    ' Invalid Email Format.
                    failstr = failstr & (i + 1) & "," & "'" & optRO.FLD_EMAIL & "'" & ", Invalid Email Format" & vbNewLine
                ElseIf IsDuplicateEmail(optRO.FLD_EMAIL, successList) Then
                    'Check duplicate email
                    failList.Add(optRO)
                    m_ignoreCount += 1
                    failstr = failstr & (i + 1) & "," & "'" & optRO.FLD_EMAIL & "'" & ", Duplicate Email Address" & vbNewLine
                Else
                    m_successCount += 1
                End If
            Next

            If Not String.Compare(Formatter.ReplaceNullString(m_failEmail), "") = 0 Then
                m_failEmail = "Failed Email:" & vbNewLine & m_failEmail
            End If

            ' Deletion waits until the scan ends so that removing records cannot shift the indexes
            ' still being read through ActiveRecord(i).
            For i = 0 To failList.Count - 1
                optTO.DeleteRecord(failList(i))
            Next

            ' The header is prepended and the log written only when at least one row failed.
            If Not String.Compare(Formatter.ReplaceNullString(failstr), "") = 0 Then
                failstr = ExcelErrorLogFileHeader() & failstr

                ExceptionLogger.ExcelErrorLog(failstr)
            End If

            Return optTO
        End Function
        ''' <summary>
        ''' Slot positions follow colTitle's field order, so the list built by the first loop must
        ''' be at least as long as colTitle.DataFieldValues or assigning columnMapping(j) throws.
        ''' </summary>
        Private Function GetColumnMapping(ByVal colTitle As RecordObject, ByVal IsAppendMode As Boolean) As ArrayList
            Dim i, j As Integer
            Dim columnMapping As New ArrayList
            Dim cboColumn As Integer = 0
            Dim headerText As String
            Dim mappingName As String
            Dim columnTemplateStyle As DataGridColumnStyle

            'one by one assign the columnMapping for email Import data 
            For i = 0 To m_objForm.dtEmail.Columns.Count - 1

                ' Subscribe, dead email, status, email and user name columns get no slot; each
                ' other column starts as -1 in append mode, or as its own index otherwise.
                If Not (m_objForm.dtEmail.Columns(i).ColumnName = CampaignDtlRO.FN_SUBSCRIBE Or m_objForm.dtEmail.Columns(i).ColumnName = CampaignDtlRO.FN_DEAD_EMAIL _
                Or m_objForm.dtEmail.Columns(i).ColumnName = CampaignDtlRO.FN_STATUS Or m_objForm.dtEmail.Columns(i).ColumnName = CampaignDtlImportRO.FN_EMAIL Or _
                m_objForm.dtEmail.Columns(i).ColumnName = CampaignDtlImportRO.FN_USER_NAME) Then
                    If IsAppendMode Then
                        columnMapping.Add(-1)
                    Else
                        columnMapping.Add(i)
                    End If
                End If
            Next

            For i = 0 To m_objForm.dtEmail.Columns.Count - 1
                headerText = m_objForm.dgEmail.TableStyles(0).GridColumnStyles(i).HeaderText
                mappingName = m_objForm.dgEmail.TableStyles(0).GridColumnStyles(i).MappingName
                If Not mappingName = CampaignDtlRO.FN_SUBSCRIBE And _
                       Not mappingName = CampaignDtlRO.FN_DEAD_EMAIL And _
                       Not mappingName = CampaignDtlRO.FN_STATUS And _
                       Not mappingName = CampaignDtlImportRO.FN_EMAIL And _
                       Not mappingName = CampaignDtlImportRO.FN_USER_NAME Then
                    For j = 0 To colTitle.DataFieldValues.Length - 1
                        If Not colTitle.DataFieldNames(j) = UCase(CampaignDtlImportRO.FN_EMAIL) And _
                               Not colTitle.DataFieldNames(j) = UCase(CampaignDtlImportRO.FN_USER_NAME) Then
                            ' A blank title forces -1, so that title maps to no grid column.
                            If String.Compare(Formatter.ReplaceNullString(colTitle.DataFieldValues(j)), "") = 0 Then
                                columnMapping(j) = -1
                            ElseIf String.Compare(colTitle.DataFieldValues(j).ToString.Trim.ToLower, headerText.ToString.Trim.ToLower, True) = 0 Then
                                ' Headers are compared trimmed and case-insensitively, so title "
                                ' Company" matches header "company" and the slot becomes i; if
                                ' several headers match, the last one wins.
                                columnMapping(j) = i
                            End If
                        End If
                    Next
                End If
            Next


            Return columnMapping
        End Function
#End Region

    End Class
End Namespace
