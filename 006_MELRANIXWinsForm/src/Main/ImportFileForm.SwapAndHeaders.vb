' Reorders imported campaign detail rows so that chosen source columns land in the EMAIL and
' USER_NAME fields, and copies the thirty custom header labels into a detail header record.
' SwapROData reads the column choices from the CbxEmail and CbxUserName combo boxes once, then
' walks the active records of the import transfer object and swaps values in place. When no
' user-name column is chosen, it instead moves the user name into Custom1 and shifts each custom
' field up one slot. BuildHeaderName reads none of the form's controls and copies header labels
' field for field. The two methods share no fields in this file.
Imports System.Web
Imports System.Data.OleDb

Imports Infrastructure
Imports Infrastructure.Shared
Imports Infrastructure.Data
Imports Infrastructure.Web.Shared
Imports Infrastructure.WinForm.Shared
Imports MELRANIX.App.Host.Entity
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.WinsForm.Base
Imports MELRANIX.App.Campaign.Repository
Imports MELRANIX.App.Host.Repository

Namespace Main
    Partial Public Class ImportFileForm
        Inherits BaseForm

#Region "Swap Email, UserName"
        ''' <summary>
        ''' Changes roTO's records in place and returns roTO after the loop. Set the combo
        ''' selections before calling, because every row is handled against the column names read at
        ''' the top. With an ActiveRecordCount of zero the loop never runs and roTO comes back
        ''' unchanged.
        ''' </summary>
        Public Function SwapROData(ByVal roTO As CampaignDtlImportTO) As CampaignDtlImportTO
            Dim strEmail As String
            Dim strUserName As String
            Dim strTemp As String
            Dim strTemp1 As String
            Dim strTemp2 As String

            Dim i As Long

            ' Index 0 counts as no choice and leaves strEmail Nothing. Any later index supplies
            ' the ListBoxItem Value, which is used as a column key into each record.
            If CbxEmail.SelectedIndex > 0 Then
                strEmail = CType(CbxEmail.SelectedItem, ListBoxItem).Value
            End If

            ' The user-name source column follows the same rule: index 0 leaves strUserName
            ' Nothing.
            If CbxUserName.SelectedIndex > 0 Then
                strUserName = CType(CbxUserName.SelectedItem, ListBoxItem).Value
            End If

            ' Picking the email entry as the user-name source redirects the user name to whatever
            ' column was chosen for email. This comparison is case-sensitive and uses FN_EMAIL as
            ' written, while record fields are addressed by the upper-cased name. If email is also
            ' at index 0, strUserName becomes Nothing and the shift branch below runs.
            If String.Compare(strUserName, CampaignDtlImportRO.FN_EMAIL) = 0 Then
                strUserName = strEmail
            End If

            For i = 0 To roTO.ActiveRecordCount - 1
                ' Swaps the EMAIL field with the selected source column so both values are kept.
                ' For example, EMAIL="e" and COL3="a@x" with COL3 selected ends as EMAIL="a@x" and
                ' COL3="e". If the selected Value is the same key as the upper-cased email name,
                ' the row is left unchanged.
                If String.Compare(Formatter.ReplaceNullString(strEmail), "") <> 0 Then
                    strTemp = CStr(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_EMAIL.ToUpper))
                    ' The source key is read again from CbxEmail.SelectedItem for each row rather
                    ' than taken from strEmail, but both come from the same selection.
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_EMAIL.ToUpper) = roTO.ActiveRecord(i).DataFieldValue(CType(CbxEmail.SelectedItem, ListBoxItem).Value)
                    roTO.ActiveRecord(i).DataFieldValue(CType(CbxEmail.SelectedItem, ListBoxItem).Value) = strTemp
                End If

                ' Runs when no user-name column was chosen; ReplaceNullString lets the Nothing
                ' from index 0 match the empty string here. The user name is kept by moving it
                ' into Custom1 and moving Custom1 through Custom29 each up one slot, and USER_NAME
                ' is blanked at the end. The former Custom30 value is overwritten and not stored
                ' anywhere.
                If String.Compare(Formatter.ReplaceNullString(strUserName), "") = 0 Then
                    ' strTemp1 and strTemp2 take turns as carriers: each step saves the next field
                    ' before overwriting it with the value saved one step earlier. Example:
                    ' USER_NAME="u", Custom1="a", Custom2="b", Custom3="c" ends as Custom1="u",
                    ' Custom2="a", Custom3="b", and so on up to Custom30.
                    strTemp1 = CStr(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_1.ToUpper))
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_1.ToUpper) _
                                                = roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_USER_NAME.ToUpper)

                    '!!! Capture the changes on column Custom1-30
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_2.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_2.ToUpper) = strTemp1
                    ' From here on the pattern repeats: read field n+1 into one carrier, then
                    ' write the other carrier into field n. Keep that alternation if a step is
                    ' added or removed, or a value will be duplicated or lost.
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_3.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_3.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_4.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_4.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_5.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_5.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_6.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_6.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_7.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_7.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_8.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_8.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_9.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_9.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_10.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_10.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_11.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_11.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_12.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_12.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_13.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_13.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_14.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_14.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_15.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_15.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_16.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_16.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_17.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_17.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_18.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_18.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_19.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_19.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_20.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_20.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_21.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_21.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_22.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_22.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_23.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_23.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_24.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_24.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_25.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_25.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_26.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_26.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_27.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_27.ToUpper) = strTemp2
                    strTemp2 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_28.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_28.ToUpper) = strTemp1
                    strTemp1 = CType(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_29.ToUpper), String)
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_29.ToUpper) = strTemp2
                    ' Custom30 gets the old Custom29 value, which strTemp1 has held since the
                    ' Custom29 step. The old Custom30 is never read.
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_CUSTOM_30.ToUpper) = strTemp1
                    ' USER_NAME is blanked only after Custom1 has taken its value. Moving this
                    ' line earlier would put an empty string into Custom1.
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_USER_NAME.ToUpper) = ""

                ElseIf String.Compare(Formatter.ReplaceNullString(strUserName), "") <> 0 _
                    And String.Compare(strUserName, CampaignDtlImportRO.FN_USER_NAME) <> 0 Then
                    ' Runs when a user-name column was chosen and it is not USER_NAME itself,
                    ' compared case-sensitively against FN_USER_NAME as written. The swap runs
                    ' after the email swap for the same row. So if strUserName was redirected to
                    ' the email source column, it reads that column's post-swap content, which in
                    ' the example above is the former EMAIL value "e".
                    strTemp = CStr(roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_USER_NAME.ToUpper))
                    roTO.ActiveRecord(i).DataFieldValue(CampaignDtlImportRO.FN_USER_NAME.ToUpper) = roTO.ActiveRecord(i).DataFieldValue(strUserName)
                    roTO.ActiveRecord(i).DataFieldValue(strUserName) = strTemp
                End If
            Next

            Return roTO
        End Function
#End Region

        ''' <summary>
        ''' Copies the thirty custom header labels from the import record onto the detail header
        ''' record, passing each through Formatter.ReplaceNullString. The labels are copied slot for
        ''' slot with no shift, so they do not follow the one-slot move that SwapROData applies to
        ''' row values when no user-name column is chosen. Only FLD_CUSTOM_1 through FLD_CUSTOM_30
        ''' are written; the other members of campaignDtlHeaderRO are left as they were.
        ''' </summary>
        Public Sub BuildHeaderName(ByVal importDataRO As CampaignDtlImportRO, _
                                ByRef campaignDtlHeaderRO As CampaignDtlRO)
            ' Slot numbers match on both sides. A new custom slot needs a line here as well as a
            ' step in the SwapROData shift chain.
            campaignDtlHeaderRO.FLD_CUSTOM_1 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_1)
            campaignDtlHeaderRO.FLD_CUSTOM_2 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_2)
            campaignDtlHeaderRO.FLD_CUSTOM_3 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_3)
            campaignDtlHeaderRO.FLD_CUSTOM_4 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_4)
            campaignDtlHeaderRO.FLD_CUSTOM_5 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_5)
            campaignDtlHeaderRO.FLD_CUSTOM_6 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_6)
            campaignDtlHeaderRO.FLD_CUSTOM_7 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_7)
            campaignDtlHeaderRO.FLD_CUSTOM_8 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_8)
            campaignDtlHeaderRO.FLD_CUSTOM_9 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_9)
            campaignDtlHeaderRO.FLD_CUSTOM_10 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_10)
            campaignDtlHeaderRO.FLD_CUSTOM_11 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_11)
            campaignDtlHeaderRO.FLD_CUSTOM_12 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_12)
            campaignDtlHeaderRO.FLD_CUSTOM_13 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_13)
            campaignDtlHeaderRO.FLD_CUSTOM_14 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_14)
            campaignDtlHeaderRO.FLD_CUSTOM_15 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_15)
            campaignDtlHeaderRO.FLD_CUSTOM_16 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_16)
            campaignDtlHeaderRO.FLD_CUSTOM_17 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_17)
            campaignDtlHeaderRO.FLD_CUSTOM_18 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_18)
            campaignDtlHeaderRO.FLD_CUSTOM_19 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_19)
            campaignDtlHeaderRO.FLD_CUSTOM_20 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_20)
            campaignDtlHeaderRO.FLD_CUSTOM_21 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_21)
            campaignDtlHeaderRO.FLD_CUSTOM_22 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_22)
            campaignDtlHeaderRO.FLD_CUSTOM_23 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_23)
            campaignDtlHeaderRO.FLD_CUSTOM_24 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_24)
            campaignDtlHeaderRO.FLD_CUSTOM_25 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_25)
            campaignDtlHeaderRO.FLD_CUSTOM_26 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_26)
            campaignDtlHeaderRO.FLD_CUSTOM_27 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_27)
            campaignDtlHeaderRO.FLD_CUSTOM_28 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_28)
            campaignDtlHeaderRO.FLD_CUSTOM_29 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_29)
            ' Custom30 is the last slot copied, which matches the last field written by the row
            ' shift in SwapROData.
            campaignDtlHeaderRO.FLD_CUSTOM_30 = Formatter.ReplaceNullString(importDataRO.FLD_CUSTOM_30)
        End Sub

    End Class
End Namespace
