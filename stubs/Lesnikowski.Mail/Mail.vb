' Stand-in for Lesnikowski Mail.dll, namespaces Lesnikowski.Mail and Lesnikowski.Mail.Headers (message builder,
' parsed message, MIME parts, mailboxes): only the members MELRANIX calls; MIME is done by MimeKit.
Imports MimeKit

Namespace Lesnikowski.Mail

    Public Class MailException
        Inherits Exception
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Interface ISmtpMail
        ''' <summary>The whole message as it goes over SMTP (eml text).</summary>
        Function GetSmtpData() As String
    End Interface

    Public Interface ISimpleMailMessage
        Inherits ISmtpMail
        ReadOnly Property Subject() As String
        ReadOnly Property From() As IList(Of Headers.MailBox)
        ReadOnly Property [To]() As IList(Of Headers.MailBox)
        ReadOnly Property Cc() As IList(Of Headers.MailBox)
        ReadOnly Property Bcc() As IList(Of Headers.MailBox)
        ReadOnly Property ReplyTo() As IList(Of Headers.MailBox)
        ReadOnly Property [Date]() As DateTime
        ReadOnly Property InReplyTo() As String
        ''' <summary>The HTML part, Nothing when there is none.</summary>
        ReadOnly Property HtmlData() As MimeData
        ReadOnly Property HtmlDataString() As String
        ReadOnly Property TextDataString() As String
        ReadOnly Property Attachments() As IList(Of MimeData)
    End Interface

    ''' <summary>One MIME part (an attachment or a body part).</summary>
    Public Class MimeData
        Private ReadOnly m_Part As MimePart
        Friend Sub New(ByVal part As MimePart)
            m_Part = part
        End Sub
        Public ReadOnly Property FileName() As String
            Get
                Return m_Part.FileName
            End Get
        End Property
        Public Sub Save(ByVal path As String)
            Using fs As System.IO.FileStream = System.IO.File.Create(path)
                m_Part.Content.DecodeTo(fs)
            End Using
        End Sub
    End Class

    ''' <summary>A message, built or parsed, over a MimeKit MimeMessage.</summary>
    Public Class SimpleMailMessage
        Implements ISimpleMailMessage
        Friend ReadOnly MimeMessage As MimeMessage

        Friend Sub New(ByVal message As MimeMessage)
            MimeMessage = message
        End Sub

        Private Shared Function Boxes(ByVal list As InternetAddressList) As IList(Of Headers.MailBox)
            Dim result As New List(Of Headers.MailBox)
            For Each a As MailboxAddress In list.Mailboxes
                result.Add(New Headers.MailBox(a.Name, a.Address))
            Next
            Return result
        End Function

        Public ReadOnly Property Subject() As String Implements ISimpleMailMessage.Subject
            Get
                Return MimeMessage.Subject
            End Get
        End Property
        Public ReadOnly Property From() As IList(Of Headers.MailBox) Implements ISimpleMailMessage.From
            Get
                Return Boxes(MimeMessage.From)
            End Get
        End Property
        Public ReadOnly Property [To]() As IList(Of Headers.MailBox) Implements ISimpleMailMessage.To
            Get
                Return Boxes(MimeMessage.To)
            End Get
        End Property
        Public ReadOnly Property Cc() As IList(Of Headers.MailBox) Implements ISimpleMailMessage.Cc
            Get
                Return Boxes(MimeMessage.Cc)
            End Get
        End Property
        Public ReadOnly Property Bcc() As IList(Of Headers.MailBox) Implements ISimpleMailMessage.Bcc
            Get
                Return Boxes(MimeMessage.Bcc)
            End Get
        End Property
        Public ReadOnly Property ReplyTo() As IList(Of Headers.MailBox) Implements ISimpleMailMessage.ReplyTo
            Get
                Return Boxes(MimeMessage.ReplyTo)
            End Get
        End Property
        Public ReadOnly Property [Date]() As DateTime Implements ISimpleMailMessage.Date
            Get
                Return MimeMessage.Date.LocalDateTime
            End Get
        End Property
        Public ReadOnly Property InReplyTo() As String Implements ISimpleMailMessage.InReplyTo
            Get
                Return MimeMessage.InReplyTo
            End Get
        End Property
        Public ReadOnly Property HtmlData() As MimeData Implements ISimpleMailMessage.HtmlData
            Get
                Dim part As TextPart = FindHtml()
                Return If(part Is Nothing, Nothing, New MimeData(part))
            End Get
        End Property
        ''' <summary>The HTML body; a message without one gives its text body converted to HTML.</summary>
        Public ReadOnly Property HtmlDataString() As String Implements ISimpleMailMessage.HtmlDataString
            Get
                If MimeMessage.HtmlBody Is Nothing AndAlso MimeMessage.TextBody IsNot Nothing Then Return New MimeKit.Text.TextToHtml().Convert(MimeMessage.TextBody)
                Return MimeMessage.HtmlBody
            End Get
        End Property
        Public ReadOnly Property TextDataString() As String Implements ISimpleMailMessage.TextDataString
            Get
                Return MimeMessage.TextBody
            End Get
        End Property
        Public ReadOnly Property Attachments() As IList(Of MimeData) Implements ISimpleMailMessage.Attachments
            Get
                Dim result As New List(Of MimeData)
                For Each part As MimeEntity In MimeMessage.Attachments
                    If TypeOf part Is MimePart Then result.Add(New MimeData(CType(part, MimePart)))
                Next
                Return result
            End Get
        End Property
        Public Function GetSmtpData() As String Implements ISmtpMail.GetSmtpData
            Return MimeMessage.ToString()
        End Function

        Private Function FindHtml() As TextPart
            For Each part As MimeEntity In MimeMessage.BodyParts
                Dim text As TextPart = TryCast(part, TextPart)
                If text IsNot Nothing AndAlso Not text.IsAttachment AndAlso text.IsHtml Then Return text
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>Builds a new message, or parses one from eml data.</summary>
    Public Class SimpleMailMessageBuilder
        Public Subject As String
        Public ReadOnly From As New List(Of Headers.MailBox)
        Public ReadOnly [To] As New List(Of Headers.MailBox)
        Private ReadOnly m_Body As New BodyBuilder()

        Public Sub SetHtmlData(ByVal html As String)
            m_Body.HtmlBody = html
        End Sub
        Public Function AddAttachment(ByVal path As String) As MimeData
            Return New MimeData(CType(m_Body.Attachments.Add(path), MimePart))
        End Function
        Public Function Create() As ISimpleMailMessage
            Dim message As New MimeMessage()
            message.Subject = Subject
            For Each m As Headers.MailBox In From
                message.From.Add(New MailboxAddress(m.Name, m.Address))
            Next
            For Each m As Headers.MailBox In [To]
                message.To.Add(New MailboxAddress(m.Name, m.Address))
            Next
            message.Body = m_Body.ToMessageBody()
            Return New SimpleMailMessage(message)
        End Function
        Public Function CreateFromEml(ByVal eml As Byte()) As ISimpleMailMessage
            Try
                Using ms As New System.IO.MemoryStream(eml)
                    Return New SimpleMailMessage(MimeMessage.Load(ms))
                End Using
            Catch ex As FormatException
                Throw New MailException(ex.Message, ex)
            End Try
        End Function
    End Class

End Namespace

Namespace Lesnikowski.Mail.Headers
    Public Class MailBox
        Public Name As String
        Public Address As String
        Public Sub New(ByVal name As String, ByVal address As String)
            Me.Name = name
            Me.Address = address
        End Sub
    End Class
End Namespace
