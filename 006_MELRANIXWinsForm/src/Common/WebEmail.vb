' Collects the parts of an e-mail through setter calls and then, in SendMail, builds a
' System.Web.Mail MailMessage and sends it through SmtpMail. The To, Cc, Bcc and attachment lists
' grow with each setter call, and To, Cc and Bcc are joined with "; " when the message is built.
' SMTP settings travel as CDO configuration fields on the message. Initialize, which the
' constructor also runs, resets the subject, body, lists, format and encoding, but keeps the
' sender, server, BCC list string and SMTP settings, so one instance can send several messages.
' SendMail returns True only after SmtpMail.Send returns, and a failed send surfaces as an
' exception.
Option Strict On
Imports System.Web.Mail

Namespace Common
Public Class WebEmail

    ''' <summary>
    ''' NotSet makes SendMail leave the MailMessage's own default body format.
    ''' </summary>
    Enum sendMessageFormat
        NotSet
        PlainText
        HTML
    End Enum

    ''' <summary>
    ''' NotSet makes SendMail leave the MailMessage's own default body encoding.
    ''' </summary>
    Enum sendMessageEncoding
        NotSet
        EncodeAscII
        EncodeUnicode
        EncodeUTF8
    End Enum

    ''' <summary>
    ''' These lists are cleared only by Initialize, so repeated setter calls keep adding to them.
    ''' </summary>
    Dim sendAttachment As New ArrayList
    Dim sendFrom As String
    Dim sendTo As New ArrayList
    Dim sendCC As New ArrayList
    Dim sendBcc As New ArrayList
    Dim sendSubject As String
    Dim sendBody As String
    ''' <summary>
    ''' A single extra Bcc string, added as one entry when the message is sent; Initialize does not
    ''' clear it.
    ''' </summary>
    Dim sendBccList As String
    Dim smtpPassword As String = ""
    Dim smtpUserName As String = ""
    ''' <summary>
    ''' Kept as strings; the timeout must parse as an Integer in SendMail, and the "1" default for
    ''' auth is sent as it stands.
    ''' </summary>
    Dim smtpPort As String = "25"
    Dim smtpConnectionTimeOut As String = "30"
    Dim smtpAuth As String = CStr(1)
    Dim smtpSSL As Boolean = False
    Dim sendSmtp As String

    Dim sendFormat As sendMessageFormat
    Dim sendEncoding As sendMessageEncoding

    Public Sub SetFormat(ByVal sendFormat As sendMessageFormat)
        Me.sendFormat = sendFormat
    End Sub
    Public Sub SetEncoding(ByVal sendEncode As sendMessageEncoding)
        sendEncoding = sendEncode
    End Sub

    Public Sub SetSmtp(ByVal sendSmtp As String)
        Me.sendSmtp = sendSmtp
    End Sub

    Public Sub SetFrom(ByVal strFrom As String)
        sendFrom = strFrom
    End Sub

    Public Sub SetTo(ByVal strTo As String)
        ' Appends rather than replaces, so calling it with "a@x" and then "b@x" gives "a@x; b@x".
        sendTo.Add(strTo)
    End Sub

    Public Sub SetCC(ByVal strCC As String)
        sendCC.Add(strCC)
    End Sub

    Public Sub SetBcc(ByVal strBcc As String)
        sendBcc.Add(strBcc)
    End Sub

    Public Sub SetAttachment(ByVal strFilePath As String)
        sendAttachment.Add(strFilePath)
    End Sub

    Public Sub SetSubject(ByVal strSubject As String)
        sendSubject = strSubject
    End Sub

    Public Sub SetBody(ByVal strBody As String)
        sendBody = strBody
    End Sub

    Public Sub SetBccList(ByVal strBcc As String)
        sendBccList = strBcc
    End Sub

    Public Function GetBccList() As String
        Return sendBccList
    End Function

    Private Function GetFrom() As String
        Return sendFrom
    End Function

    Private Function GetSubject() As String
        Return sendSubject
    End Function

    Private Function GetBody() As String
        Return sendBody
    End Function

    Private Function GetList(ByVal strList As ArrayList) As String
        ' Every entry must be a String for ToArray(GetType(String)) to succeed, and an empty list
        ' gives "".
        Return String.Join("; ", CType(strList.ToArray(GetType(String)), String()))
    End Function

    Private Function GetTo() As String
        Return GetList(sendTo)
    End Function

    Private Function GetCC() As String
        Return GetList(sendCC)
    End Function

    Private Function GetBcc() As String
        Return GetList(sendBcc)
    End Function

    Private Function GetSmtp() As String
        Return sendSmtp
    End Function

    Public Function SetSmtpPassword(ByVal strPwd As String) As String
        smtpPassword = strPwd
    End Function

    Public Function SetSmtpUserName(ByVal strUsrName As String) As String
        smtpUserName = strUsrName
    End Function

    Public Function SetSmtpPort(ByVal strPort As String) As String
        smtpPort = strPort
    End Function

    Public Function SetSmtpConnTimeOut(ByVal strConnectionTimeOut As String) As String
        smtpConnectionTimeOut = strConnectionTimeOut
    End Function
    Public Function SetSmtpAuth(ByVal strAuth As String) As String
        smtpAuth = strAuth
    End Function
    Public Function SetSmtpSSL(ByVal SSL As Boolean) As Boolean
        smtpSSL = SSL
    End Function

    Private Function GetPassword() As String
        Return smtpPassword

    End Function

    Private Function GetUserName() As String
        Return smtpUserName
    End Function

    Private Function GetPort() As String
        Return smtpPort
    End Function
    Private Function GetSmtpConnTimeOut() As String
        Return smtpConnectionTimeOut
    End Function
    Private Function GetSmtpAuth() As String
        Return smtpAuth
    End Function
    Private Function GetSSL() As Boolean
        Return smtpSSL
    End Function

    Private Function GetFormat() As MailFormat
        ' Any value other than HTML maps to plain text.
        If sendFormat = sendMessageFormat.HTML Then
            Return MailFormat.Html
        Else
            Return MailFormat.Text
        End If
    End Function

    Private Function GetEncoding() As System.Text.Encoding
        ' EncodeUTF8, and any value not matched above, both map to UTF-8.
        If sendEncoding = sendMessageEncoding.EncodeAscII Then
            Return System.Text.Encoding.ASCII
        ElseIf sendEncoding = sendMessageEncoding.EncodeUnicode Then
            Return System.Text.Encoding.Unicode
        Else
            Return System.Text.Encoding.UTF8
        End If
    End Function

    Public Function SendMail() As Boolean
        Dim objMessage As MailMessage = New MailMessage
        Dim blnStatus As Boolean = False
        Dim intPos As Integer

        If Not sendSmtp Is Nothing Then
            ' SmtpServer is a Shared property of SmtpMail, so the value stays set for later sends
            ' in the same process.
            SmtpMail.SmtpServer = GetSmtp()
        End If

        If Not sendFrom Is Nothing Then
            objMessage.From = GetFrom()
        End If

        If sendFormat <> sendMessageFormat.NotSet Then
            objMessage.BodyFormat = GetFormat()
        End If

        If sendEncoding <> sendMessageEncoding.NotSet Then
            objMessage.BodyEncoding = GetEncoding()
        End If

        objMessage.To = GetTo()
        objMessage.Cc = GetCC()

        objMessage.Subject = GetSubject()
        objMessage.Body = GetBody()
        ' Copied so that adding the BCC list string never changes sendBcc, which keeps repeated
        ' sends from piling it up.
        Dim bcc As New ArrayList(sendBcc)
        If GetBccList() <> "" Then bcc.Add(GetBccList())
        objMessage.Bcc = GetList(bcc)

        objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate", GetSmtpAuth())
        objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserverport", GetPort())
        objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusername", GetUserName())
        objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendpassword", GetPassword())
        objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserver", GetSmtp())
        ' Integer.Parse throws a FormatException here if the timeout was set to non-numeric text,
        ' before anything is sent.
        objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpconnectiontimeout", Integer.Parse(GetSmtpConnTimeOut()))
        objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpusessl", GetSSL())


        For intPos = 0 To sendAttachment.Count - 1
            objMessage.Attachments.Add(New MailAttachment(CStr(sendAttachment(intPos))))
        Next

        Try
            ' An exception from the send goes back to the caller, so the code that sets blnStatus
            ' to True runs only after a send that did not throw.
            SmtpMail.Send(objMessage)
        Catch Exp As Exception
            Throw Exp
        End Try

        objMessage = Nothing
        blnStatus = True

        Return blnStatus

    End Function

    ''' <summary>
    ''' Resets one message's content so the same instance can build the next one, while the server,
    ''' sender and credentials are kept.
    ''' </summary>
    Public Sub Initialize()
        sendSubject = ""
        sendBody = ""
        sendAttachment.Clear()

        sendTo.Clear()
        sendCC.Clear()
        sendBcc.Clear()
        sendEncoding = sendMessageEncoding.NotSet
        sendFormat = sendMessageFormat.NotSet
    End Sub

    Public Sub New()
        ' Starts every list empty and sets both format and encoding to NotSet.
        Initialize()
    End Sub


End Class
End Namespace
