Imports System.Net
Imports System.Net.Sockets

Namespace Common.Mail
Public Class SMTPClient
    Protected sockSMTP As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
    Protected m_Port As Int16 = 25
    Protected m_Remote As IPEndPoint

    Protected m_User, m_Pass As String
    Protected m_WaitBeforeReceive As Boolean

    Protected Const BufferLength As Int16 = 1024
    Protected Const ProductInformation As String = "QMailClient.SMTPClient Library 0.9.3"

    Private bufferReceive(BufferLength) As Byte
    Private bufferSend() As Byte
#Region "RemoteServerAddress"
    Public Property RemoteServerAddress() As String
        Get
            Return m_Remote.Address.ToString
        End Get
        Set(ByVal Value As String)
            Try
                m_Remote = New System.Net.IPEndPoint(Dns.Resolve(Value).AddressList(0), m_Port)
            Catch ex As Exception
                Throw New Exception("Invalid server address" & vbCrLf & ex.Message)
            End Try

        End Set
    End Property
#End Region

#Region "RemoteServerPort"
    ''' <summary>RemoteServerPort</summary>
    ''' <value>Default Value of RemoteServerPort Is 25 </value>
    ''' <remarks>As a security measure,some SMTP Servers turn off the port 25</remarks>
    Public Property RemoteServerPort() As Int16
        Get
            Return m_Port
        End Get
        Set(ByVal Value As Int16)
            m_Port = Value
            If Not m_Remote Is Nothing Then m_Remote.Port = m_Port
        End Set
    End Property
#End Region

#Region "User Name And Password,Might Be Used To SMTP AUTH"
    Public Property UserName() As String
        Get
            Return m_User
        End Get
        Set(ByVal Value As String)
            m_User = Value
        End Set
    End Property


    Public Property Password() As String
        Get
            Return m_Pass
        End Get
        Set(ByVal Value As String)
            m_Pass = Value
        End Set
    End Property
#End Region

#Region "IncreaseNetworkCompatible"
    Public Property IncreaseNetworkCompatible() As Boolean
        Get
            Return m_WaitBeforeReceive
        End Get
        Set(ByVal Value As Boolean)
            m_WaitBeforeReceive = Value
        End Set
    End Property
#End Region

#Region "Socket State"
    Public ReadOnly Property Statue() As ConnectionState
        Get
            If sockSMTP.Connected Then
                Return ConnectionState.Open
            Else
                Return ConnectionState.Closed
            End If
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New()
    End Sub

    Public Sub New(ByVal UserName As String, ByVal Password As String)
        m_User = UserName
        m_Pass = Password
    End Sub

    Public Sub New(ByVal RemoteServer As String, ByVal UserName As String, ByVal Password As String, Optional ByVal RemoteServerPort As Int16 = 25)
        Try
            m_Remote = New System.Net.IPEndPoint(Dns.Resolve(RemoteServer).AddressList(0), RemoteServerPort)
        Catch ex As Exception
            Throw New Exception("Invalid server address" & vbCrLf & ex.Message)
        End Try

        m_Port = RemoteServerPort
        m_User = UserName
        m_Pass = Password
    End Sub
#End Region

#Region "SMTPClient"
    Public Sub Reset()
        SendCommand("RSET")
    End Sub

    Public Function SendMail(ByVal MailToSend As EMail) As Int16
        Dim strReceiver() As String
        strReceiver = MailToSend.To.Split(";")

        Dim strCcAddress() As String

        Dim strBcAddress() As String

        Dim SMTPResponse As String

        Dim i As Int32


        ' Sets the From Address Of The Mail
        If HasLineBreak(MailToSend.From) OrElse Not (CorrectedResponse(SendCommand("MAIL FROM:" & MailToSend.From), SMTPResponse)) Then
            Reset()
            Throw New Exception("Invalid MailFrom address")
        End If

        ' Sets the To Address Of The Mail
        For i = 0 To strReceiver.Length - 1
            If HasLineBreak(strReceiver(i)) OrElse Not (CorrectedResponse(SendCommand("RCPT TO:" & strReceiver(i)), SMTPResponse)) Then
                Reset()
                Throw New Exception("Invalid MailTo address or MailTo address not allowed")
            End If
        Next

        ' Sets the CC Address Of The Mail
        If MailToSend.Cc <> "" Then
            strCcAddress = MailToSend.Cc.Split(";")
            For i = 0 To strCcAddress.Length - 1
                If HasLineBreak(strCcAddress(i)) OrElse Not (CorrectedResponse(SendCommand("RCPT TO:" & strCcAddress(i)), SMTPResponse)) Then
                    Reset()
                    Throw New Exception("Invalid MailCc address")
                End If
            Next
        End If

        ' Sets the Bcc Address Of The Mail
        If MailToSend.Bcc <> "" Then
            strBcAddress = MailToSend.Bcc.Split(";")
            For i = 0 To strBcAddress.Length - 1
                If HasLineBreak(strBcAddress(i)) OrElse Not (CorrectedResponse(SendCommand("RCPT TO:" & strBcAddress(i)), SMTPResponse)) Then
                    Reset()
                    Throw New Exception("Invalid MailBcc address")
                End If
            Next
        End If

        ' Transfers Mail Data
        If (CorrectedResponse(SendCommand("DATA"), SMTPResponse)) Then

            MailToSend.AddCustomHeaderField("SMTP-Client", ProductInformation)
            MailToSend.EncodeMail()

            If (CorrectedResponse(SendCommand(MailToSend.SourceCode & vbCrLf & "."), SMTPResponse)) Then
                Return 1
            Else
                Reset()
                Return 0
            End If
        Else
            Reset()
            Throw New Exception("Server refuse data")
        End If
    End Function

    Public Function Quit() As Boolean
        Dim SMTPResponse As String

        If CorrectedResponse(SendCommand("QUIT"), SMTPResponse) Then
            sockSMTP.Close()

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>This Function Provides A Very Simple Way To AUTH SMTP With The Given User Name And Password</summary>
    ''' <remarks>For Authentication You Can Change Your User And Password Info Before Calling This Function</remarks>
    ''' <returns>True Means The Login Successed,False Means Failed</returns>
    Public Function AuthLogin() As Boolean
        If sockSMTP.Connected Then
            SendCommand("EHLO " & RemoteServerAddress)
            SendCommand("AUTH LOGIN")

            Dim Response1, Response2 As String
            If CorrectedResponse(SendCommand(Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(UserName))), Response1) Then
                If CorrectedResponse(SendCommand(Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(Password))), Response2) Then
                    Return True
                Else
                    Reset()
                    Return False
                End If
            Else
                Reset()
                Return False
            End If
        Else
            Exit Function
        End If
    End Function

    Public Function AuthLogin(ByVal UserName As String, ByVal Password As String) As Boolean
        Me.UserName = UserName
        Me.Password = Password
        Return AuthLogin()
    End Function

    Public Sub CloseForcedly()
        sockSMTP.Close()
    End Sub



#End Region

#Region "Socket"

    Private Shared Function HasLineBreak(ByVal Value As String) As Boolean
        Return Value IsNot Nothing AndAlso Value.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf}) >= 0
    End Function

    Private Function SendCommand(ByVal Command As String) As Byte()
        Try
            bufferSend = System.Text.Encoding.ASCII.GetBytes(Command & vbCrLf)
            sockSMTP.Send(bufferSend)
            If m_WaitBeforeReceive Then Threading.Thread.Sleep(1000)

            Return ReadReply()
        Catch ex As Exception
            Throw New Exception("Error In Sending Command To Server:" & vbCrLf & ex.Message)
        End Try
    End Function

    Private Function ReadReply() As Byte()
        Dim received As New System.IO.MemoryStream
        Do
            Array.Clear(bufferReceive, 0, BufferLength)
            Dim count As Integer = sockSMTP.Receive(bufferReceive)
            If count <= 0 Then Exit Do
            received.Write(bufferReceive, 0, count)
            Dim text As String = System.Text.Encoding.ASCII.GetString(received.ToArray())
            If text.EndsWith(vbCrLf) Then
                Dim lines() As String = text.Substring(0, text.Length - 2).Split(New String() {vbCrLf}, StringSplitOptions.None)
                Dim last As String = lines(lines.Length - 1)
                If last.Length < 4 OrElse last.Chars(3) <> "-"c Then Exit Do
            End If
        Loop
        If received.Length = 0 Then Return bufferReceive
        Return received.ToArray()
    End Function

    Private Function CorrectedResponse(ByVal ReceivedBytes() As Byte, Optional ByRef Message As String = "") As Boolean
        Dim strMessage As String = System.Text.Encoding.ASCII.GetString(ReceivedBytes)

        Message = strMessage

        Select Case strMessage.Substring(0, 1)
            Case 1, 2, 3
                Return True
            Case 4, 5
                Return False
        End Select
    End Function

    Public Function Connect() As Boolean
        Try
            If sockSMTP.Connected Then Return True
            sockSMTP.Close()
            sockSMTP = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            sockSMTP.Connect(m_Remote)
            If sockSMTP.Connected Then
                ReadReply()
                SendCommand("HELO " & RemoteServerAddress)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            sockSMTP.Close()
            Throw New Exception("Failed to Connect Host:" & vbCrLf & ex.Message)
        End Try
    End Function
#End Region
End Class
End Namespace
