Imports System.Net.Mail
Imports Infrastructure.Resource

Namespace Web.Mail
''' <summary>
''' Fills SMTP and message defaults from the MAIL_* configuration keys, only where a value is still
''' missing. FillMailDefault returns the SMTP client it filled.
''' </summary>
Public Class MailManager

  Public Shared Function FillMailDefault() As SmtpClient

    Dim smtpClient As Object

    smtpClient = New SmtpClient

    ' 取得 SMTP_SERVER 的值 ; 如果未設定, 則使用預設值.
    If smtpClient.Host Is Nothing OrElse smtpClient.Host.Length = 0 Then
      ' The config key is used only when the client has no host yet, such as from the mail
      ' settings in the application config.
      smtpClient.Host = ConfigManager.GetConfig("MAIL_SMTP_SERVER")
    End If

    Return smtpClient
  End Function

  Public Shared Sub FillMessageDefault(ByVal msg As System.Net.Mail.MailMessage)

    ' 取得 SENDER_ADDR 的值 ; 如果未設定, 則使用預設值.
    If msg.From Is Nothing Then
      msg.From = New System.Net.Mail.MailAddress(ConfigManager.GetConfig("MAIL_SENDER_ADDR"))
    End If

    ' 取得 MAIL_MSG_ENCODING 的值 ; 如果未設定, 則使用預設值.
    Select Case ConfigManager.GetConfig("MAIL_MSG_ENCODING")
      Case "ASCII"
        msg.BodyEncoding = System.Text.Encoding.ASCII
      Case "UNICODE"
        msg.BodyEncoding = System.Text.Encoding.Unicode
      Case "UTF8"
        msg.BodyEncoding = System.Text.Encoding.UTF8
      ' A missing or unknown encoding name falls back to ASCII.
      Case Else
        msg.BodyEncoding = System.Text.Encoding.ASCII
    End Select

    ' 取得 MAIL_MSG_FORMAT 的值 ; 如果未設定, 則使用預設值.
    Select Case ConfigManager.GetConfig("MAIL_MSG_FORMAT")
      Case "PLAIN"
        msg.IsBodyHtml = False
      Case "HTML"
        msg.IsBodyHtml = True
      ' Any value other than "HTML", including none, gives a plain-text body.
      Case Else
        msg.IsBodyHtml = False
    End Select

  End Sub
End Class
End Namespace
