' Stand-in for DotNetOpenMail: only the members MELRANIX's SMTPEmailHandler calls. The message is built with
' MimeKit and sent over plain SMTP (AUTH when a token is set, no TLS) with MailKit.
Imports MimeKit

Namespace DotNetOpenMail

    ''' <summary>Transfer encodings, numbered as System.Net.Mime.TransferEncoding (the callers pass that number).</summary>
    Public Enum EncodingType
        QuotedPrintable = 0
        Base64 = 1
        SevenBit = 2
        EightBit = 3
    End Enum

    Friend Module Mime
        Friend Function ToContentEncoding(ByVal e As EncodingType) As ContentEncoding
            Select Case e
                Case EncodingType.Base64 : Return ContentEncoding.Base64
                Case EncodingType.SevenBit : Return ContentEncoding.SevenBit
                Case EncodingType.EightBit : Return ContentEncoding.EightBit
                Case Else : Return ContentEncoding.QuotedPrintable
            End Select
        End Function
    End Module

    Public Class EmailAddress
        Private ReadOnly m_Mailbox As MailboxAddress
        Public Sub New(ByVal address As String, ByVal name As String, ByVal encoding As EncodingType, ByVal charSet As System.Text.Encoding)
            m_Mailbox = New MailboxAddress(charSet, If(name, ""), address)
        End Sub
        Friend ReadOnly Property Mailbox() As MailboxAddress
            Get
                Return m_Mailbox
            End Get
        End Property
        ''' <summary>The address as a header value, the name encoded where needed.</summary>
        Public Function ToDataString() As String
            Return m_Mailbox.ToString(FormatOptions.Default, True)
        End Function
    End Class

    Public Class EmailAddressCollection
        Inherits List(Of EmailAddress)
        Public Sub AddCollection(ByVal other As EmailAddressCollection)
            AddRange(other)
        End Sub
    End Class

    ''' <summary>A text body part (plain or HTML).</summary>
    Public MustInherit Class Attachment
        Public Encoding As EncodingType = EncodingType.QuotedPrintable
        Public CharSet As System.Text.Encoding = System.Text.Encoding.UTF8
        Protected m_Text As String
        Protected MustOverride ReadOnly Property SubType() As String
        Friend Function ToPart() As TextPart
            Dim part As New TextPart(SubType)
            part.SetText(CharSet, If(m_Text, ""))
            part.ContentTransferEncoding = ToContentEncoding(Encoding)
            Return part
        End Function
    End Class

    Public Class TextAttachment
        Inherits Attachment
        Public Sub New(ByVal text As String)
            m_Text = text
        End Sub
        Protected Overrides ReadOnly Property SubType() As String
            Get
                Return "plain"
            End Get
        End Property
    End Class

    Public Class HtmlAttachment
        Inherits Attachment
        Public Sub New(ByVal html As String)
            m_Text = html
        End Sub
        Protected Overrides ReadOnly Property SubType() As String
            Get
                Return "html"
            End Get
        End Property
    End Class

    ''' <summary>A file sent as an attachment, or as a related part named by its content id.</summary>
    Public Class FileAttachment
        Private ReadOnly m_File As System.IO.FileInfo
        Private ReadOnly m_ContentId As String
        Public ContentType As String = "application/octet-stream"
        Public Sub New(ByVal file As System.IO.FileInfo)
            Me.New(file, Nothing)
        End Sub
        Public Sub New(ByVal file As System.IO.FileInfo, ByVal contentId As String)
            m_File = file
            m_ContentId = contentId
        End Sub
        Friend Function ToPart() As MimePart
            Dim part As New MimePart(MimeKit.ContentType.Parse(ContentType))
            part.Content = New MimeContent(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(m_File.FullName)))
            part.ContentTransferEncoding = ContentEncoding.Base64
            If m_ContentId Is Nothing Then
                part.ContentDisposition = New ContentDisposition(ContentDisposition.Attachment)
            Else
                part.ContentDisposition = New ContentDisposition(ContentDisposition.Inline)
                part.ContentId = m_ContentId
            End If
            part.FileName = m_File.Name
            Return part
        End Function
    End Class

    Public Class SmtpServer
        Public ReadOnly Host As String
        Public ReadOnly Port As Integer
        Public SmtpAuthToken As SmtpAuth.SmtpAuthToken
        Public Sub New(ByVal host As String, ByVal port As Integer)
            Me.Host = host
            Me.Port = port
        End Sub
    End Class

    Public Class EmailMessage
        Public FromAddress As EmailAddress
        Public HeaderCharSet As System.Text.Encoding = System.Text.Encoding.UTF8
        ' MimeKit chooses how each header is encoded; the setting is kept for the callers.
        Public HeaderEncoding As EncodingType = EncodingType.QuotedPrintable
        Public Subject As String
        Public ReadOnly ToAddresses As New EmailAddressCollection
        Public TextPart As TextAttachment
        Public HtmlPart As HtmlAttachment
        Private ReadOnly m_Headers As New List(Of KeyValuePair(Of String, String))
        Private ReadOnly m_Mixed As New List(Of FileAttachment)
        Private ReadOnly m_Related As New List(Of FileAttachment)

        Public Sub AddCustomHeader(ByVal name As String, ByVal value As String)
            m_Headers.Add(New KeyValuePair(Of String, String)(name, value))
        End Sub
        Public Sub AddMixedAttachment(ByVal attachment As FileAttachment)
            m_Mixed.Add(attachment)
        End Sub
        Public Sub AddRelatedAttachment(ByVal attachment As FileAttachment)
            m_Related.Add(attachment)
        End Sub

        ''' <summary>The message in MIME form: mixed(alternative-or-related body, attachments).</summary>
        Friend Function ToMimeMessage() As MimeMessage
            Dim message As New MimeMessage()
            message.From.Add(FromAddress.Mailbox)
            For Each a As EmailAddress In ToAddresses
                message.To.Add(a.Mailbox)
            Next
            message.Headers.Replace(HeaderId.Subject, HeaderCharSet, If(Subject, ""))
            For Each h As KeyValuePair(Of String, String) In m_Headers
                message.Headers.Add(h.Key, h.Value)
            Next
            Dim body As MimeEntity
            If HtmlPart IsNot Nothing Then
                body = HtmlPart.ToPart()
                If m_Related.Count > 0 Then
                    Dim related As New MultipartRelated()
                    related.Add(body)
                    For Each r As FileAttachment In m_Related
                        related.Add(r.ToPart())
                    Next
                    body = related
                End If
            ElseIf TextPart IsNot Nothing Then
                body = TextPart.ToPart()
            Else
                body = New TextAttachment("").ToPart()
            End If
            If m_Mixed.Count > 0 Then
                Dim mixed As New Multipart("mixed")
                mixed.Add(body)
                For Each m As FileAttachment In m_Mixed
                    mixed.Add(m.ToPart())
                Next
                body = mixed
            End If
            message.Body = body
            Return message
        End Function

        Public Function Send(ByVal server As SmtpServer) As Boolean
            Using client As New MailKit.Net.Smtp.SmtpClient()
                client.Connect(server.Host, server.Port, MailKit.Security.SecureSocketOptions.None)
                If server.SmtpAuthToken IsNot Nothing Then
                    client.Authenticate(server.SmtpAuthToken.UserName, server.SmtpAuthToken.Password)
                End If
                client.Send(ToMimeMessage())
                client.Disconnect(True)
            End Using
            Return True
        End Function
    End Class

End Namespace

Namespace DotNetOpenMail.SmtpAuth
    Public Class SmtpAuthToken
        Public ReadOnly UserName As String
        Public ReadOnly Password As String
        Public Sub New(ByVal userName As String, ByVal password As String)
            Me.UserName = userName
            Me.Password = password
        End Sub
    End Class
End Namespace
