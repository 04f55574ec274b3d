' Fills the email and user-name mapping combo boxes from an import header record, and handles the
' charset, back, cancel, opt-out and overwrite/append controls of the import form. Both combo
' boxes are rebuilt together, so they always offer the same column choices in the same order.
' Changing the charset re-runs the preview with the encoding from ImportEncodingHandler, and
' GetEncodingCharSet reads the same selection, so both keep the form-level charSet field current.
' Excel worksheet names are read through an ADO connection that is closed in a Finally block.
' IsDuplicateEmail lets the caller track emails already seen across rows by passing in one shared
' list.
Imports System.Text
Imports Infrastructure
Imports Infrastructure.Web.UI
Imports MELRANIX.App.Campaign.Entity
Imports System.Data.OleDb
Imports System.Data
Imports MELRANIX.WinsForm.Common.Message


Namespace Main
Partial Public Class ImportFileForm
    Inherits MELRANIX.WinsForm.Base.BaseForm

    ''' <summary>
    ''' Rebuilds both combo boxes from the header labels in ro. Each of the 32 fields (email, user
    ''' name, custom 1 to 30) whose label is non-empty after Formatter.ReplaceNullString becomes one
    ''' ListBoxItem, with the label as Text and the matching CampaignDtlImportRO field-name constant
    ''' as Value. For example, if only FLD_EMAIL = "Mail" and FLD_CUSTOM_3 = "City" are filled, each
    ''' list ends up as "", Mail (FN_EMAIL), City (FN_CUSTOM_3).
    ''' </summary>
    Private Sub LoadColumnNameToDropdownList(ByVal ro As CampaignDtlImportRO)
        ' Clearing both lists first means repeated calls do not pile up earlier entries.
        CbxEmail.Items.Clear()
        CbxUserName.Items.Clear()

        'Load blank item on the begin of the list
        CbxEmail.Items.Add("")
        ' The blank entry is a plain String while every later entry is a ListBoxItem, so code that
        ' reads the selection must handle both item types.
        CbxUserName.Items.Add("")
        ' One variable is reused, but each block assigns a fresh ListBoxItem, so every field has
        ' its own item object.
        Dim lstbx_Item As ListBoxItem

        ' String.Compare returning 0 means the label equals "", so a field is listed only when it
        ' has a non-empty label.
        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_EMAIL), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_EMAIL
            lstbx_Item.Value = CampaignDtlImportRO.FN_EMAIL
            CbxEmail.Items.Add(lstbx_Item)
            ' The same ListBoxItem instance is added to both combo boxes, so a given column has
            ' the same Value whichever box it is picked from.
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_USER_NAME), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_USER_NAME
            lstbx_Item.Value = CampaignDtlImportRO.FN_USER_NAME
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        ' The custom columns follow the same pattern in numeric order, so list order follows field
        ' number and not the order of the source file.
        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_1), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_1
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_1
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_2), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_2
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_2
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_3), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_3
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_3
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_4), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_4
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_4
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_5), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_5
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_5
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_6), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_6
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_6
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_7), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_7
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_7
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_8), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_8
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_8
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_9), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_9
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_9
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_10), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_10
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_10
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_11), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_11
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_11
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_12), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_12
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_12
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_13), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_13
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_13
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_14), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_14
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_14
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_15), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_15
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_15
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_16), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_16
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_16
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_17), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_17
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_17
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_18), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_18
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_18
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_19), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_19
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_19
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_20), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_20
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_20
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_21), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_21
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_21
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_22), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_22
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_22
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_23), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_23
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_23
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_24), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_24
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_24
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_25), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_25
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_25
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_26), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_26
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_26
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_27), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_27
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_27
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_28), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_28
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_28
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_29), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_29
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_29
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If

        If Not String.Compare(Formatter.ReplaceNullString(ro.FLD_CUSTOM_30), "") = 0 Then
            lstbx_Item = New ListBoxItem
            lstbx_Item.Text = ro.FLD_CUSTOM_30
            lstbx_Item.Value = CampaignDtlImportRO.FN_CUSTOM_30
            CbxEmail.Items.Add(lstbx_Item)
            CbxUserName.Items.Add(lstbx_Item)
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the preview when the user picks another charset. VisibleColumns gets the current
    ''' preview table first; CType yields Nothing if the grid has no DataSource. The charset index
    ''' is then turned into an Encoding, stored in charSet, and passed on.
    ''' </summary>
    Private Sub CbxCharSet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles CbxCharSet.SelectedIndexChanged
        Try
            Dim encdHandler As New ImportEncodingHandler
            VisibleColumns(CType(dgPreview.DataSource, DataTable))
            charSet = encdHandler.Item(CbxCharSet.SelectedIndex)
            ' A Nothing encoding from the handler means the preview is loaded through the
            ' ImportPreview overload that takes no encoding argument.
            If charSet Is Nothing Then
                ImportPreview()
            Else
                ImportPreview(charSet)
            End If
        Catch ex As Exception
            ' Any error is shown to the user and logged with this form's name instead of leaving
            ' the handler.
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the encoding for the current charset selection and also overwrites the charSet field
    ''' as a side effect. When the handler gives Nothing, it falls back to
    ''' System.Text.Encoding.Default.
    ''' </summary>
    Private Function GetEncodingCharSet() As Encoding
        Dim encdHandler As New ImportEncodingHandler
        charSet = encdHandler.Item(CbxCharSet.SelectedIndex)
        If charSet Is Nothing Then
            Return System.Text.Encoding.Default
        Else
            Return charSet
        End If
    End Function

    ''' <summary>
    ''' Returns from the preview step to the import step. VisibleColumns is called on the preview
    ''' table before the preview group is hidden.
    ''' </summary>
    Private Sub CmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles CmdBack.Click
        Try
            VisibleColumns(CType(dgPreview.DataSource, DataTable))
            GrpPreview.Visible = False
            GrpImport.Visible = True
        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closing is wrapped so that any exception raised while the form closes is shown and logged.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles CmdCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' For Excel input the opt-out import needs a worksheet. IsWorkSheetSelected already shows a
    ''' warning when none is chosen, so this handler simply returns. Other file types go straight to
    ''' ImportOptOut.
    ''' </summary>
    Private Sub CmdOptOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles CmdOptOut.Click
        Try
            If RadExcel.Checked Then
                If Not IsWorkSheetSelected() Then
                    Return
                End If
            End If
            ImportOptOut()
        Catch ex As Exception
            MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the worksheet combo box with sheet names from the file in TxtFilePath. The path is
    ''' first passed to m_objForm.SetPathLocation, then to the ADO data source, before the
    ''' connection is opened.
    ''' </summary>
    Private Sub GetWorkSheetsFromADO()
        ' The DAO is created outside the Try, so a failure in its constructor skips the Finally
        ' that closes the connection.
        Dim adoConnection As New MELRANIX.App.ADOConnection.Dao.ADOConnectionDao(False, True)
        m_objForm.SetPathLocation(TxtFilePath.Text)
        Try
            Try
                Dim lstWorkSeets As New ArrayList
                adoConnection.SetDataSource(TxtFilePath.Text)
                adoConnection.MakeConnection()
                lstWorkSeets = adoConnection.GetWorkSheetList()
                ' An empty sheet list shows error message 86 but does not stop. The combo box is
                ' still cleared below and so stays empty.
                If lstWorkSeets.Count < 1 Then
                    MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Error, MessageHelper.GetMessageText(86))
                End If
                ' If opening the connection or reading the sheets throws, execution never reaches
                ' this Clear, so the old sheet names stay in the list.
                CbxXLSWrokSheet.Items.Clear()
                Dim i As Integer
                For i = 0 To lstWorkSeets.Count - 1
                    CbxXLSWrokSheet.Items.Add(lstWorkSeets(i))
                Next
            Catch ex As Exception
                Throw ex
            End Try
        Finally
            ' Runs on success and on failure, so the connection opened by MakeConnection is closed
            ' before any exception reaches the caller.
            adoConnection.CloseConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when Excel is chosen, the sheet list has items, and the selected item's
    ''' text is non-empty; in the other Excel cases it shows warning 85 and returns False. When
    ''' Excel is not chosen, no Return runs, so Visual Basic's default False comes back with no
    ''' message.
    ''' </summary>
    Private Function IsWorkSheetSelected() As Boolean
        If RadExcel.Checked Then
            If CbxXLSWrokSheet.Items.Count > 0 Then
                ' GetItemText gives an empty string when nothing is selected, so "no selection"
                ' and "blank sheet name" are both treated as not selected.
                If Not String.Compare(CbxXLSWrokSheet.GetItemText(CbxXLSWrokSheet.SelectedItem), "") = 0 Then
                    Return True
                End If
            End If
            MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Warning, MessageHelper.GetMessageText(85))
            Return False
        End If
    End Function

    Private Sub RadOverwrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles RadOverwrite.Click
        ' Overwrite and Append set EnableAppendOption in opposite senses: a checked Overwrite
        ' passes False, and a checked Append passes True.
        EnableAppendOption(Not RadOverwrite.Checked)
    End Sub

    Private Sub RadAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles RadAppend.Click
        EnableAppendOption(RadAppend.Checked)
    End Sub

    Private Function IsDuplicateEmail(ByVal emailValue As String, ByRef seenEmails As ArrayList) As Boolean
        ' Normalizing before both the lookup and the Add makes the check ignore case and
        ' surrounding spaces.
        emailValue = emailValue.Trim().ToLower()
        If seenEmails.Contains(emailValue) Then
            Return True
        End If
        ' Only the first occurrence of each email is stored. The caller must pass the same list
        ' for every row of one import and start a new list for the next import.
        seenEmails.Add(emailValue)
        Return False
    End Function

End Class
End Namespace
