Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Namespace Common.Mail

    ''' <summary>
    ''' POP3 over plain TCP, of the same mail client family as SMTPClient: USER/PASS, the message list
    ''' with unique ids (UIDL), RETR, DELE and QUIT. Messages are handed out as EMail objects, parsed
    ''' with MimeKit.
    ''' </summary>
    Public Class POP3Client
        Protected m_Host As String
        Protected m_Port As Int16 = 110
        Protected m_User As String
        Protected m_Pass As String
        Protected m_WaitBeforeReceive As Boolean

        Private m_Client As TcpClient
        Private m_Reader As StreamReader
        Private m_Stream As NetworkStream
        Private m_Numbers As New Hashtable

        Sub New(ByVal RemoteServer As String, ByVal UserName As String, ByVal Password As String, Optional ByVal RemoteServerPort As Int16 = 110)
            m_Host = RemoteServer
            m_Port = RemoteServerPort
            m_User = UserName
            m_Pass = Password
        End Sub

        ''' <summary>Waits longer (60 s instead of 15 s) for each server reply, for slow networks.</summary>
        Public Property IncreaseNetworkCompatible() As Boolean
            Get
                Return m_WaitBeforeReceive
            End Get
            Set(ByVal Value As Boolean)
                m_WaitBeforeReceive = Value
            End Set
        End Property

        ''' <summary>Connects, reads the greeting and logs in with USER/PASS; True when the server accepts.</summary>
        Function Login() As Boolean
            m_Client = New TcpClient(m_Host, m_Port)
            m_Client.ReceiveTimeout = IIf(m_WaitBeforeReceive, 60000, 15000)
            m_Stream = m_Client.GetStream()
            m_Reader = New StreamReader(m_Stream, Encoding.UTF8)
            If Not IsOK(m_Reader.ReadLine()) Then Return False
            Return IsOK(SendCommand("USER " & m_User)) AndAlso IsOK(SendCommand("PASS " & m_Pass))
        End Function

        ''' <summary>The messages in the mailbox as EMail objects carrying only their UniqueID (the service passes False).</summary>
        Function GetMailList(ByVal retrieveContent As Boolean) As ArrayList
            Dim list As New ArrayList
            CheckOK(SendCommand("UIDL"))
            m_Numbers.Clear()
            For Each line As String In ReadMultiLine().Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim parts() As String = line.Split(" "c)
                m_Numbers(parts(1)) = parts(0)
                Dim mail As New EMail
                mail.UniqueID = parts(1)
                list.Add(mail)
            Next
            Return list
        End Function

        ''' <summary>Retrieves the message with this unique id (RETR) and parses it into an EMail.</summary>
        Function RetrieveMail(ByVal uniqueID As String) As EMail
            CheckOK(SendCommand("RETR " & GetNumber(uniqueID)))
            Dim source As String = ReadMultiLine()
            Dim message As MimeKit.MimeMessage
            Using data As New MemoryStream(Encoding.UTF8.GetBytes(source))
                message = MimeKit.MimeMessage.Load(data)
            End Using
            Dim mail As New EMail
            mail.UniqueID = uniqueID
            mail.m_SourceCode = source
            mail.From = JoinAddresses(message.From)
            mail.To = JoinAddresses(message.To)
            mail.Cc = JoinAddresses(message.Cc)
            mail.Bcc = JoinAddresses(message.Bcc)
            mail.ReplyTo = JoinAddresses(message.ReplyTo)
            mail.Subject = IIf(message.Subject Is Nothing, "", message.Subject)
            mail.Date = message.Date.LocalDateTime
            mail.InReplyTo = message.InReplyTo
            mail.Body = IIf(message.TextBody Is Nothing, IIf(message.HtmlBody Is Nothing, "", message.HtmlBody), message.TextBody)
            mail.BodyContent = mail.Body
            Return mail
        End Function

        Sub DeleteMail(ByVal uniqueID As String)
            CheckOK(SendCommand("DELE " & GetNumber(uniqueID)))
        End Sub

        ''' <summary>Ends the session (deletions take effect) and closes the connection.</summary>
        Function Quit() As Boolean
            Try
                Return IsOK(SendCommand("QUIT"))
            Finally
                m_Client.Close()
            End Try
        End Function

        Private Function GetNumber(ByVal uniqueID As String) As String
            If Not m_Numbers.ContainsKey(uniqueID) Then Throw New Exception("No message with unique id " & uniqueID)
            Return m_Numbers(uniqueID)
        End Function

        Private Function SendCommand(ByVal command As String) As String
            Dim data() As Byte = Encoding.ASCII.GetBytes(command & vbCrLf)
            m_Stream.Write(data, 0, data.Length)
            Return m_Reader.ReadLine()
        End Function

        ''' <summary>Reads a multi-line reply up to the "." line, undoing the dot-stuffing.</summary>
        Private Function ReadMultiLine() As String
            Dim text As New StringBuilder
            Dim line As String = m_Reader.ReadLine()
            Do Until line Is Nothing OrElse line = "."
                If line.StartsWith("..") Then line = line.Substring(1)
                text.Append(line).Append(vbCrLf)
                line = m_Reader.ReadLine()
            Loop
            Return text.ToString()
        End Function

        Private Shared Function IsOK(ByVal response As String) As Boolean
            Return response IsNot Nothing AndAlso response.StartsWith("+OK")
        End Function

        Private Shared Sub CheckOK(ByVal response As String)
            If Not IsOK(response) Then Throw New Exception("POP3 server error:" & vbCrLf & response)
        End Sub

        Private Shared Function JoinAddresses(ByVal list As MimeKit.InternetAddressList) As String
            Dim text As String = ""
            For Each address As MimeKit.MailboxAddress In list.Mailboxes
                text = text & address.Address & ";"
            Next
            Return text
        End Function
    End Class

End Namespace
