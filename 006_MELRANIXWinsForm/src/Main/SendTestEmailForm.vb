Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message

Namespace Main
    ''' <summary>
    ''' Sends the message composed on the main form to one address typed here, merged for that
    ''' address (with its grid row's fields when it is one of the recipients).
    ''' </summary>
    Public Class SendTestEmailForm
        Inherits MELRANIX.WinsForm.Base.BaseForm

        Private Const MSG_TEST_EMAIL_SENT As String = "InfoTestEmailSent"
        Private Const MSG_TEST_EMAIL_NOT_SENT As String = "ErrorTestEmailNotSent"

        Public m_objform As MainForm

        Private m_MainFormLabel As New System.Resources.ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MainForm).Assembly)
        Private LblEmailAddress As Label
        Friend WithEvents TxtEmailAddress As TextBox
        Friend WithEvents CmdSend As Button
        Friend WithEvents CmdClose As Button

        Public Sub New(ByVal session As MELRANIXSession)
            MyBase.New(session)
            LblEmailAddress = New Label With {.Name = "LblEmailAddress", .Location = New Point(12, 17), .Size = New Size(110, 20)}
            TxtEmailAddress = New TextBox With {.Name = "TxtEmailAddress", .Location = New Point(124, 14), .Size = New Size(250, 20), .MaxLength = 255}
            CmdSend = New Button With {.Name = "CmdSend", .Location = New Point(206, 48), .Size = New Size(82, 24)}
            CmdClose = New Button With {.Name = "CmdClose", .Location = New Point(292, 48), .Size = New Size(82, 24)}
            Me.Controls.AddRange(New Control() {LblEmailAddress, TxtEmailAddress, CmdSend, CmdClose})
            Me.ClientSize = New Size(388, 84)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.AcceptButton = CmdSend
            Me.CancelButton = CmdClose
        End Sub

        Protected Overrides Sub InitLabels()
            Me.Text = m_MainFormLabel.GetString("CmdSendTest")
            LblEmailAddress.Text = m_CommonLabel.GetString("LblEmailAddress")
            CmdSend.Text = m_MainFormLabel.GetString("CmdSend")
            CmdClose.Text = m_CommonLabel.GetString("LblClose")
        End Sub

        Private Sub CmdSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdSend.Click
            Dim v_messageList As New MessageList
            If Not Validator.chkEmail(TxtEmailAddress.Text, LblEmailAddress.Text, True, v_messageList) Then
                MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Warning, v_messageList)
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            Dim sent As Boolean = m_objform.SendTestEmail(TxtEmailAddress.Text.Trim)
            Me.Cursor = Cursors.Default
            If sent Then
                MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Info, String.Format(MessageHelper.GetMessageText(MSG_TEST_EMAIL_SENT), TxtEmailAddress.Text.Trim))
            Else
                MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Warning, MessageHelper.GetMessageText(MSG_TEST_EMAIL_NOT_SENT))
            End If
        End Sub

        Private Sub CmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdClose.Click
            Me.Close()
        End Sub
    End Class
End Namespace
