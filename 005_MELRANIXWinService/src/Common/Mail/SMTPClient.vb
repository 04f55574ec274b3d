' Sends mail over a raw TCP socket using plain SMTP commands, with optional LOGIN authentication.
' The endpoint must be set through the constructor or RemoteServerAddress before Connect, which
' reads the server greeting and sends HELO. After that, AuthLogin, SendMail, Reset and Quit all go
' through SendCommand, which writes one line and reads the whole reply via ReadReply.
' CorrectedResponse then judges each reply by the first digit of its code.
Option Explicit On 
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.Mail
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Threading


Namespace Common.Mail

	Public Class SMTPClient
		''' <summary>
		''' Connect replaces this socket whenever it is not connected, because a closed socket
		''' cannot be opened again.
		''' </summary>
		Protected sockSMTP As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
		Protected m_Port As Int16 = 25

		Protected m_Remote As IPEndPoint 'Remote IP and port number. Use port number 25
		'for SMTP type transaction
		'User Name to Logon
		Protected m_User As String
		'Password to Logon
		Protected m_Pass As String
		'Don't Change The value below this line
		Protected m_WaitBeforeReceive As Boolean

		'Literals used
		Protected Const BufferLength As Int16 = 1024
		Protected Const ProductInformation As String = "QMailClient.SMTPClient Library 0.9.3"


		''' <summary>
		''' Visual Basic array bounds are upper indexes, so this holds BufferLength + 1 bytes.
		''' </summary>
		Private bufferReceive(BufferLength) As Byte
		Public Property RemoteServerAddress() As String
			Get
				Return m_Remote.Address.ToString()
			End Get
			Set(ByVal Value As String)
				Try
					' The endpoint takes the current port.
					m_Remote = New IPEndPoint(Dns.Resolve(Value).AddressList(0), m_Port)
				Catch exIP As Exception
					Throw New Exception("Invalid server address" & vbCrLf & exIP.Message)
				End Try
			End Set
		End Property

		Public Property RemoteServerPort() As Int16
			Get
				Return m_Port
			End Get
			Set(ByVal Value As Int16)
				m_Port = Value
				' If the port is set after the address, the existing endpoint is updated in place;
				' if it is set before, the address setter picks it up from m_Port.
				If m_Remote Is Nothing = False Then
					m_Remote.Port = m_Port
				End If
			End Set
		End Property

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

		Public Property IncreaseNetworkCompatible() As Boolean
			Get
				Return m_WaitBeforeReceive
			End Get
			Set(ByVal Value As Boolean)
				m_WaitBeforeReceive = Value
			End Set
		End Property

		Public ReadOnly Property Statue() As ConnectionState
			Get
				' Reports only what the socket last saw, with no round trip to the server.
				If sockSMTP.Connected = True Then
					Return ConnectionState.Open
				Else
					Return ConnectionState.Closed
				End If
			End Get
		End Property

		Sub New()

		End Sub

		Sub New(ByVal UserName As String, ByVal Password As String)
			m_User = UserName
			m_Pass = Password
		End Sub

		''' <summary>
		''' The endpoint is built from the RemoteServerPort argument, and m_Port is then set to
		''' match, so both agree from the start.
		''' </summary>
		Sub New(ByVal RemoteServer As String, ByVal UserName As String, ByVal Password As String, Optional ByVal RemoteServerPort As Int16 = 25)
			Try
				m_Remote = New IPEndPoint(Dns.Resolve(RemoteServer).AddressList(0), RemoteServerPort)
			Catch exIP As Exception
				Throw New Exception("Invalid server address" & vbCrLf & exIP.Message)
			End Try
			m_Port = RemoteServerPort
			m_User = UserName
			m_Pass = Password
		End Sub

		Sub Reset()
			SendCommand("RSET")
		End Sub

		''' <summary>
		''' Each address in To, Cc and Bcc is separated by ";" and gets its own RCPT TO. Any refusal
		''' sends RSET and throws, so later recipients are never offered. The method returns 1 if
		''' the body is accepted and 0 if it is refused.
		''' </summary>
		Function SendMail(ByVal MailToSend As EMail) As Int16
			Dim i As Integer
			Dim MailAddresses() As String = MailToSend.To.Split(";")
			Dim CCAddresses() As String
			Dim BCCAddresses() As String
			If CorrectedResponse(SendCommand("MAIL FROM:" & MailToSend.From)) = False Then
				Reset()
				Throw New Exception("Invalid MailFrom address")
			End If
			For i = 0 To MailAddresses.Length - 1
				If CorrectedResponse(SendCommand("RCPT TO:" & MailAddresses(i))) = False Then
					Reset()
					Throw New Exception("Invalid MailTo address or MailTo address not allowed")
				End If
			Next
			If MailToSend.Cc <> "" Then
				CCAddresses = MailToSend.Cc.Split(";")
				For i = 0 To CCAddresses.Length - 1
					If CorrectedResponse(SendCommand("RCPT TO:" & CCAddresses(i))) = False Then
						Reset()
						Throw New Exception("Invalid MailCc address")
					End If
				Next
			End If
			If MailToSend.Bcc <> "" Then
				BCCAddresses = MailToSend.Bcc.Split(";")
				For i = 0 To BCCAddresses.Length - 1
					If CorrectedResponse(SendCommand("RCPT TO:" & BCCAddresses(i))) = False Then
						Reset()
						Throw New Exception("Invalid MailBcc address")
					End If
				Next
			End If
			If CorrectedResponse(SendCommand("DATA")) = True Then
				' The custom header is added before EncodeMail is called, and SourceCode is read
				' only after both of them.
				MailToSend.AddCustomHeaderField("SMTP-Client", ProductInformation)
				MailToSend.EncodeMail()
				' A line holding only "." ends the DATA section, which is why it follows the body
				' on its own line.
				If CorrectedResponse(SendCommand(MailToSend.SourceCode & vbCrLf & ".")) Then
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

		''' <summary>
		''' The socket is closed only when QUIT is accepted; otherwise it stays open, and
		''' CloseForcedly can close it.
		''' </summary>
		Function Quit() As Boolean
			If CorrectedResponse(SendCommand("QUIT")) = False Then
				Return False
			Else
				sockSMTP.Close()
				Return True
			End If
		End Function
		''' <summary>
		''' The replies to EHLO and AUTH LOGIN are not checked; only the Base64 user name and
		''' password replies are. For example, "ab" is sent as "YWI=". When the socket is not
		''' connected, the function returns its default value, False.
		''' </summary>
		Function AuthLogin() As Boolean
			If sockSMTP.Connected = True Then
				SendCommand("EHLO " & RemoteServerAddress)
				SendCommand("AUTH LOGIN")
				If CorrectedResponse(SendCommand(Convert.ToBase64String(Encoding.ASCII.GetBytes(UserName)))) = True Then

					If CorrectedResponse(SendCommand(Convert.ToBase64String(Encoding.ASCII.GetBytes(Password)))) Then
						Return True
					Else
						Reset()
						Return False
					End If
				Else
					Reset()
					Return False
				End If
			End If
		End Function

		Function AuthLogin(ByVal UserName As String, ByVal Password As String) As Boolean
			Me.UserName = UserName
			Me.Password = Password
			Return AuthLogin()
		End Function

		Sub CloseForcedly()
			sockSMTP.Close()
		End Sub

		Private bufferSend() As Byte
		''' <summary>
		''' Returns the whole reply, all its lines, as read by ReadReply.
		''' </summary>
		Private Function SendCommand(ByVal Command As String) As Byte()
			' Every failure, whether in sending or reading, is rethrown as one exception with the
			' cause's message appended.
			Try
				'Convet string command to byte array
				bufferSend = Encoding.ASCII.GetBytes(Command & vbCrLf)
				'Send command
				sockSMTP.Send(bufferSend)
				'Wait arbitary time:
				If m_WaitBeforeReceive Then
					Thread.Sleep(1000)
				End If
				'Get response
				Return ReadReply()
			Catch ex As Exception
				Throw New Exception("Error In Sending Command To Server:" & vbCrLf & ex.Message)
			End Try
		End Function

		''' <summary>
		''' Reads until the last line of the reply has no "-" after its code, so a multi-line or
		''' fragmented reply is taken whole.
		''' </summary>
		Private Function ReadReply() As Byte()
			' Example: "250-A\r\n250 OK\r\n" splits into "250-A" and "250 OK", and the last line
			' has a space at index 3, so reading stops. If only "250-A\r\n" has arrived so far,
			' the "-" keeps the loop reading.
			Dim received As New MemoryStream
			Do
				Array.Clear(bufferReceive, 0, BufferLength)
				Dim count As Integer = sockSMTP.Receive(bufferReceive)
				If count <= 0 Then Exit Do
				received.Write(bufferReceive, 0, count)
				Dim text As String = Encoding.ASCII.GetString(received.ToArray())
				If text.EndsWith(vbCrLf) Then
					Dim lines() As String = text.Substring(0, text.Length - 2).Split(New String() {vbCrLf}, StringSplitOptions.None)
					Dim last As String = lines(lines.Length - 1)
					If last.Length < 4 OrElse last.Chars(3) <> "-"c Then Exit Do
				End If
			Loop
			' If the server closes the connection before sending anything, the cleared receive
			' buffer is returned instead of an empty array.
			If received.Length = 0 Then Return bufferReceive
			Return received.ToArray()
		End Function


		'This function return boolean type if 
		' the response code 250,200 for general commands
		' Procceed for sending
		'False is returnal determine to close the connection
		Private Function CorrectedResponse(ByVal ReceivedBytes() As Byte, Optional ByRef Message As String = "") As Boolean
			Dim decResponse As String = Encoding.ASCII.GetString(ReceivedBytes)
			Message = decResponse
			' The first character is compared with numbers, so replies starting 1, 2 or 3 count as
			' success. For example, "354" after DATA passes, while any 4xx or 5xx reply fails.
			Select Case decResponse.Substring(0, 1)
				Case 1, 2, 3
					Return True
				Case 4, 5
					Return False
			End Select
		End Function

		Function Connect() As Boolean
			Try
				If sockSMTP.Connected = True Then
					Return True
				End If
				sockSMTP.Close()
				sockSMTP = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
				' m_Remote must already be set here; the server greeting is then read before HELO
				' so that it is not taken as the HELO reply.
				sockSMTP.Connect(m_Remote)
				If sockSMTP.Connected = True Then
					ReadReply()
					SendCommand("HELO " & RemoteServerAddress)
					Return True
				Else
					Return False
				End If
			Catch ex As Exception
				' The socket is closed after any failure; the next Connect opens a new one.
				sockSMTP.Close()
				Throw New Exception("Failed to Connect Host:" & vbCrLf & ex.Message)
			End Try
		End Function
	End Class

End Namespace
