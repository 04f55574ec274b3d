Namespace Main
    Partial Public Class MainForm

#Region "Compose the e-mail"
        ''' <summary>
        ''' The body is kept as HTML in both formats: LoadDetail puts the saved content into the
        ''' editor before it sets the format, and a plain-text e-mail is sent as the body's text.
        ''' Switching to plain text therefore leaves the body only its text (as HTML without
        ''' markup), so that the editor shows what will be sent; switching back keeps that text.
        ''' </summary>
        Private Sub RadFormat_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadHTML.CheckedChanged, RadPlain.CheckedChanged
            HtmlEditorControl.ToolbarVisible = RadHTML.Checked
            If RadPlain.Checked Then
                HtmlEditorControl.InnerText = HtmlEditorControl.InnerText
            End If
        End Sub

        ''' <summary>
        ''' Loads an HTML page or a Word document (converted to HTML) into the body. The dialog
        ''' asks for the file itself and hands back its preview when OK is pressed.
        ''' </summary>
        Private Sub CmdLoadHTML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdLoadHTML.Click
            Dim v_openHtmlForm As New OpenHtmlForm(MELRANIXSession)
            If v_openHtmlForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                HtmlEditorControl.BodyHtml = v_openHtmlForm.GetHtmlContent
            End If
            HtmlEditorControl.Focus()
        End Sub
#End Region

    End Class
End Namespace
