' Stand-in for Lesnikowski Mail.dll, namespace Lesnikowski.Client (Pop3, Smtp, HeloType, ServerException):
' only the members MELRANIX calls; the protocol work is done by MailKit.
Imports MailKit.Security

Namespace Lesnikowski.Client

    Public Enum HeloType
        Helo
        Ehlo
    End Enum

    ''' <summary>A protocol or server error of a POP3 or SMTP session.</summary>
    Public Class ServerException
        Inherits Exception
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>Shared by Pop3 and Smtp: runs a MailKit call, turning its errors into ServerException.</summary>
    Friend Module Guard
        Friend Sub Run(ByVal action As Action)
            Try
                action()
            Catch ex As Exception When TypeOf ex Is MailKit.ProtocolException OrElse TypeOf ex Is MailKit.CommandException _
                OrElse TypeOf ex Is AuthenticationException OrElse TypeOf ex Is IO.IOException _
                OrElse TypeOf ex Is Net.Sockets.SocketException OrElse TypeOf ex Is SslHandshakeException
                Throw New ServerException(ex.Message, ex)
            End Try
        End Sub
        ''' <summary>
        ''' A valid certificate, or any certificate of a server on this machine (loopback), whose certificate
        ''' is self-signed.
        ''' </summary>
        Friend Function Trust(ByVal host As String, ByVal errors As Net.Security.SslPolicyErrors) As Boolean
            Dim ip As Net.IPAddress = Nothing
            Return errors = Net.Security.SslPolicyErrors.None OrElse String.Compare(host, "localhost", True) = 0 _
                OrElse (Net.IPAddress.TryParse(host, ip) AndAlso Net.IPAddress.IsLoopback(ip))
        End Function
    End Module

    ''' <summary>POP3 client; messages are numbered from 1.</summary>
    Public Class Pop3
        Private ReadOnly m_Client As New MailKit.Net.Pop3.Pop3Client()
        Public User As String
        Public Password As String
        Private m_Count As Integer

        Public Sub ConnectSSL(ByVal host As String)
            ConnectSSL(host, 995)
        End Sub
        Public Sub ConnectSSL(ByVal host As String, ByVal port As Integer)
            m_Client.ServerCertificateValidationCallback = Function(sender, cert, chain, errors) Trust(host, errors)
            Run(Sub() m_Client.Connect(host, port, SecureSocketOptions.SslOnConnect))
        End Sub
        ''' <summary>Plain POP3 (no TLS) to host:port.</summary>
        Public Sub Connect(ByVal host As String, ByVal port As Integer)
            Run(Sub() m_Client.Connect(host, port, SecureSocketOptions.None))
        End Sub
        Public Sub Login()
            Run(Sub() m_Client.Authenticate(User, Password))
        End Sub
        Public Sub GetAccountStat()
            Run(Sub() m_Client.NoOp())
            m_Count = m_Client.Count
        End Sub
        Public ReadOnly Property MessageCount() As Integer
            Get
                Return m_Count
            End Get
        End Property
        ''' <summary>The whole message (eml) as bytes.</summary>
        Public Function GetMessage(ByVal number As Integer) As Byte()
            Dim result As Byte() = Nothing
            Run(Sub()
                    Using s As IO.Stream = m_Client.GetStream(number - 1)
                        Using ms As New IO.MemoryStream()
                            s.CopyTo(ms)
                            result = ms.ToArray()
                        End Using
                    End Using
                End Sub)
            Return result
        End Function
        ''' <summary>Marks the message; the server removes it when the session ends with QUIT.</summary>
        Public Sub DeleteMessage(ByVal number As Integer)
            Run(Sub() m_Client.DeleteMessage(number - 1))
        End Sub
        Public Sub Close()
            Close(True)
        End Sub
        ''' <summary>Ends the session with QUIT in both cases, so that deleted messages go.</summary>
        Public Sub Close(ByVal forceQuit As Boolean)
            If m_Client.IsConnected Then Run(Sub() m_Client.Disconnect(True))
        End Sub
    End Class

    ''' <summary>
    ''' SMTP client. Connect, Ehlo and StartTLS only note what to do: MailKit greets and starts TLS when it
    ''' connects, which happens at Login (or at the first SendMessage).
    ''' </summary>
    Public Class Smtp
        Private ReadOnly m_Client As New MailKit.Net.Smtp.SmtpClient()
        Public User As String
        Public Password As String
        Private m_Host As String
        Private m_Port As Integer = 25
        Private m_StartTls As Boolean

        Public Sub Connect(ByVal host As String)
            m_Host = host
            m_Client.ServerCertificateValidationCallback = Function(sender, cert, chain, errors) Trust(host, errors)
        End Sub
        Public Sub Connect(ByVal host As String, ByVal port As Integer)
            Connect(host)
            m_Port = port
        End Sub
        Public Sub Ehlo(ByVal type As HeloType, ByVal name As String)
            m_Client.LocalDomain = name
        End Sub
        Public Sub StartTLS()
            m_StartTls = True
        End Sub
        Public Sub Login()
            Open()
            Run(Sub() m_Client.Authenticate(User, Password))
        End Sub
        Public Sub SendMessage(ByVal message As Lesnikowski.Mail.ISimpleMailMessage)
            Open()
            Run(Sub() m_Client.Send(CType(message, Lesnikowski.Mail.SimpleMailMessage).MimeMessage))
        End Sub
        Public Sub Close()
            If m_Client.IsConnected Then Run(Sub() m_Client.Disconnect(True))
        End Sub
        Private Sub Open()
            If m_Client.IsConnected Then Return
            Run(Sub() m_Client.Connect(m_Host, m_Port, If(m_StartTls, SecureSocketOptions.StartTls, SecureSocketOptions.None)))
        End Sub
    End Class

End Namespace
