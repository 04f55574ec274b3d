' Reads mail-server settings from one configuration table, keyed by server type, and hands them to
' callers as typed values through ByRef parameters. Nearly every getter goes through
' GetSMTPServerConfig, which checks the key with KeyExist and then loads the row with FindByPK, so
' each call makes two lookups on the single DAO created in the constructor. Getters return False
' and leave their outputs unassigned when no row exists, and they turn null text into strings with
' Formatter.ReplaceNullString. Generic numbered setting columns carry the meaning: for example 1,
' 2, 3 and 10 hold SMTP host, credentials and port, and 26 to 32 hold POP-before-send values.
Imports Infrastructure.Application
Imports Infrastructure

Imports MELRANIX.App.MailServerConfig.Entity
Imports MELRANIX.App.MailServerConfig.Dao

Namespace MailServerConfig.Handler

	Public Class MailServerConfigHandler
		Inherits AppHandler

		''' <summary>
		''' The only DAO this handler uses; created in the constructor and reached by the AppHandler
		''' overrides below for client info, transaction and connection close.
		''' </summary>
		Protected m_Dao As MailServerConfigDao

		Public Sub New(ByVal ci As AppSession)
			MyBase.New(ci)
			m_Dao = New MailServerConfigDao
		End Sub

		Protected Overrides Sub SetDaoClientInfo()
			m_Dao.ClientInfo = Me.ClientInfo
		End Sub

		Public Function SearchCount(ByVal criteria As MailServerConfigRO) As Long
			Return m_Dao.SelectCount(criteria.TableName, criteria, True)
		End Function

		Public Function Search(ByVal criteria As MailServerConfigRO) As DataTable
			Return m_Dao.SearchByField(criteria)
		End Function

		Public Function SearchExistByField(ByVal criteria As MailServerConfigRO) As Boolean
			Return m_Dao.SearchExistByField(criteria)
		End Function

		Public Function Search(ByVal criteria As MailServerConfigRO, ByVal orderBy As String) As DataTable
			Return m_Dao.SearchByField(criteria, orderBy)
		End Function

		Public Function KeyExist(ByVal criteria As MailServerConfigRO) As Boolean
			Return m_Dao.Exists(criteria)
		End Function

		Public Function Save(ByVal record As MailServerConfigRO) As Boolean
			m_Dao.Save(record)
			' Returns True on every path that completes, so a failed save can only surface as an
			' exception thrown from m_Dao.Save.
			Return True
		End Function

		Protected Overrides Sub RemoveDao()
			m_Dao.CloseDbConn()
		End Sub

		Protected Overrides Sub SetDaoTransaction()
			' Joins the DAO to the inherited m_AppTrans so its reads and writes share the
			' handler's transaction.
			m_Dao.SetTransaction(m_AppTrans)
		End Sub

		Public Function FindByPK(ByVal criteria As MailServerConfigRO) As MailServerConfigRO
			Return m_Dao.FindByPrimaryKey(criteria)
		End Function

		''' <summary>
		''' Only FLD_SERVER_TYPE is set on the key record, so the server type alone selects the row.
		''' When the key is missing, config is not assigned, and callers must not read it after a
		''' False result.
		''' </summary>
		Public Function GetSMTPServerConfig(ByVal serverType As String, ByRef config As MailServerConfigRO) As Boolean

			Dim keyRecord As New MailServerConfigRO
			keyRecord.FLD_SERVER_TYPE = serverType

			' The existence check comes first so FindByPK is only called for a row already known
			' to exist.
			If Me.KeyExist(keyRecord) = True Then
				' get SMTP Server Config
				config = Me.FindByPK(keyRecord)
				Return True
			Else
				Return False
			End If

		End Function

		''' <summary>
		''' Unlike the other getters, a missing row does not fail here: it yields an empty string.
		''' Reads setting 13, the same column GetOptOutEmailConfig returns as the opt-out address.
		''' </summary>
		Public Function GetOptOutDestinationAddress(ByVal recordType As String) As String

			Dim keyRec As New MailServerConfigRO
			keyRec.FLD_SERVER_TYPE = recordType
			Dim record As New MailServerConfigRO

			If Me.KeyExist(keyRec) = True Then
				record = Me.FindByPK(keyRec)
			Else
				record.FLD_SETTING_13 = ""
			End If

			Return Formatter.ReplaceNullString(record.FLD_SETTING_13)

		End Function

		''' <summary>
		''' Sender name comes from setting 16 and the from-address from setting 17; both stay
		''' unassigned when the server type has no row.
		''' </summary>
		Public Function GetNoBounceEmailConfig(ByVal serverType As String, ByRef senderName As String, ByRef sendFromAddress As String) As Boolean

			Dim config As MailServerConfigRO

			If Me.GetSMTPServerConfig(serverType, config) = True Then
				senderName = Formatter.ReplaceNullString(config.FLD_SETTING_16)
				sendFromAddress = Formatter.ReplaceNullString(config.FLD_SETTING_17)
				Return True
			Else
				Return False
			End If

		End Function

		''' <summary>
		''' Returns True for any stored value except STR_NOT_REQUEST_BOUNCE (case-insensitive), so a
		''' blank or unknown value counts as needing bounce handling. GetBouncePOP3Config sets
		''' requestBounce only on a match with STR_REQUEST_BOUNCE, so a value matching neither
		''' constant gives True here but False there.
		''' </summary>
		Public Function IsNeedBounceHandling(ByVal serverType As String) As Boolean

			Dim config As MailServerConfigRO

			If Me.GetSMTPServerConfig(serverType, config) = True Then
				If String.Compare(config.FLD_SETTING_18, InfConstant.STR_NOT_REQUEST_BOUNCE, True) = 0 Then
					Return False
				End If
				Return True
			Else
				Return False
			End If

		End Function

		Public Function GetBounceEmailConfig(ByVal serverType As String, ByRef replyToAddress As String, ByRef bounceAddress As String) As Boolean

			Dim config As MailServerConfigRO

			If Me.GetSMTPServerConfig(serverType, config) = True Then
				' Reply-to is read from setting 20 and the bounce address from setting 19, the
				' reverse of the column order.
				replyToAddress = Formatter.ReplaceNullString(config.FLD_SETTING_20)
				bounceAddress = Formatter.ReplaceNullString(config.FLD_SETTING_19)
				Return True
			Else
				Return False
			End If

		End Function

		Public Function GetOptOutEmailConfig(ByVal serverType As String, ByRef optOutSubject As String, ByRef linkDescription As String, ByRef footer As String, _
		ByRef optOutEmailAddress As String, ByRef needOptOut As Boolean) As Boolean
			Dim config As MailServerConfigRO

			If Me.GetSMTPServerConfig(serverType, config) = True Then
				optOutSubject = Formatter.ReplaceNullString(config.FLD_SETTING_23)
				linkDescription = Formatter.ReplaceNullString(config.FLD_SETTING_22)
				' needOptOut is True only when setting 21 matches STR_REQUEST_OPTOUT, ignoring
				' case; any other value, blank included, gives False.
				If String.Compare(config.FLD_SETTING_21, InfConstant.STR_REQUEST_OPTOUT, True) = 0 Then
					needOptOut = True
				Else
					needOptOut = False
				End If
				' The footer text in setting 25 is passed on only when the flag in setting 24
				' matches; otherwise footer is forced to an empty string.
				If String.Compare(config.FLD_SETTING_24, InfConstant.STR_INCLUDE_FOORTER, True) = 0 Then
					footer = Formatter.ReplaceNullString(config.FLD_SETTING_25)
				Else
					footer = ""
				End If
				optOutEmailAddress = Formatter.ReplaceNullString(config.FLD_SETTING_13)
				Return True
			Else
				Return False
			End If

		End Function

		''' <summary>
		''' The bounce mailbox uses settings 4, 5, 6, port 11 and the hard-bounce SSL flag;
		''' GetOptOutPOP3Config reads the parallel set 7, 8, 9, port 12 and the opt-out SSL flag, so
		''' column changes must be made in both.
		''' </summary>
		Public Function GetBouncePOP3Config(ByVal serverType As String, ByRef requestBounce As Boolean, ByRef pop3Address As String, ByRef pop3UserName As String, _
		ByRef pop3Pwd As String, ByRef pop3PortNo As Short, ByRef connectSSL As String) As Boolean

			Dim config As MailServerConfigRO

			Try
				If Me.GetSMTPServerConfig(serverType, config) = True Then
					' IIf evaluates both branches and returns Object, which is converted back to
					' Boolean on assignment.
					requestBounce = IIf(String.Compare(config.FLD_SETTING_18, InfConstant.STR_REQUEST_BOUNCE, True) = 0, True, False)
					pop3Address = Formatter.ReplaceNullString(config.FLD_SETTING_4)
					pop3UserName = Formatter.ReplaceNullString(config.FLD_SETTING_5)
					pop3Pwd = Formatter.ReplaceNullString(config.FLD_SETTING_6)
					' The port is assigned straight from setting 11, with no null replacement or
					' default as the string outputs get.
					pop3PortNo = config.FLD_SETTING_11
					connectSSL = Formatter.ReplaceNullString(config.FLD_HARDBOUNCESSL)
					Return True
				Else
					Return False
				End If
			Catch ex As Exception
				Throw ex
			End Try

		End Function

		Public Function GetOptOutPOP3Config(ByVal serverType As String, ByRef requestOptOut As Boolean, ByRef pop3Address As String, ByRef pop3UserName As String, _
		ByRef pop3Pwd As String, ByRef pop3PortNo As Short, ByRef connectSSL As String) As Boolean

			Dim config As MailServerConfigRO

			If Me.GetSMTPServerConfig(serverType, config) = True Then
				requestOptOut = IIf(String.Compare(config.FLD_SETTING_21, InfConstant.STR_REQUEST_OPTOUT, True) = 0, True, False)
				pop3Address = Formatter.ReplaceNullString(config.FLD_SETTING_7)
				pop3UserName = Formatter.ReplaceNullString(config.FLD_SETTING_8)
				pop3Pwd = Formatter.ReplaceNullString(config.FLD_SETTING_9)
				pop3PortNo = config.FLD_SETTING_12
				connectSSL = Formatter.ReplaceNullString(config.FLD_OUPOUTSSL)
				Return True
			Else
				Return False
			End If

		End Function

		''' <summary>
		''' Fills sendingInterval from setting 14 through Formatter.ParseLongObj; the return value
		''' only reports whether the row exists.
		''' </summary>
		Public Function GetSendingSpeedID(ByVal serverType As String, ByRef sendingInterval As Long) As Boolean

			Dim config As MailServerConfigRO

			Try
				If Me.GetSMTPServerConfig(serverType, config) = True Then
					sendingInterval = Formatter.ParseLongObj(config.FLD_SETTING_14)
					Return True
				Else
					Return False
				End If
			Catch ex As Exception
				Throw ex
			End Try

		End Function

		Public Function GetBCCRateConfig(ByVal serverType As String, ByRef bccRate As Integer) As Boolean

			Dim config As MailServerConfigRO

			Try
				If Me.GetSMTPServerConfig(serverType, config) = True Then
					' bccRate is assigned before the range check, so after a False result the
					' caller may still hold the parsed value.
					bccRate = Formatter.ParseIntObj(config.FLD_SETTING_15)
					' Accepts 1 to 100 inclusive: 0 gives False, 100 gives True, 101 gives False.
					If bccRate <= 0 OrElse bccRate > 100 Then
						Return False
					Else
						Return True
					End If
				Else
					Return False
				End If
			Catch ex As Exception
				Throw ex
			End Try

		End Function

		''' <summary>
		''' Only the listed labels match; any other value, including an empty string, gives
		''' Defaults, the same as "Default".
		''' </summary>
		Public Shared Function GetCharSetItem(ByVal item As String) As Email.Handler.EmailHandler.sendCharSet

			Select Case item
				Case "UTF-7"
					Return Email.Handler.EmailHandler.sendCharSet.UTF7
				Case "UTF-8"
					Return Email.Handler.EmailHandler.sendCharSet.UTF8
				Case "GB2312"
					Return Email.Handler.EmailHandler.sendCharSet.GB2312
				Case "ASCII"
					Return Email.Handler.EmailHandler.sendCharSet.ASCII
				Case "Unicode"
					Return Email.Handler.EmailHandler.sendCharSet.UniCodes
				Case "Big5"
					Return Email.Handler.EmailHandler.sendCharSet.Big5
				Case "Default"
					Return Email.Handler.EmailHandler.sendCharSet.Defaults
				Case Else
					Return Email.Handler.EmailHandler.sendCharSet.Defaults
			End Select

		End Function
		''' <summary>
		''' Only "Quoated Printable" and "Base64", as written, are recognised; every other value,
		''' empty included, falls back to QuotedPrintable.
		''' </summary>
		Public Shared Function GetEncodingItem(ByVal item As String) As Email.Handler.EmailHandler.sendMessageEncoding

			Select Case item
				Case "Quoated Printable"
					Return Email.Handler.EmailHandler.sendMessageEncoding.QuotedPrintable
				Case "Base64"
					Return Email.Handler.EmailHandler.sendMessageEncoding.Base64
				Case Else
					Return Email.Handler.EmailHandler.sendMessageEncoding.QuotedPrintable
			End Select

		End Function

		Public Sub GetCharSetEncoding(ByVal serverType As String, ByRef charSet As Email.Handler.EmailHandler.sendCharSet, ByRef encoding As Email.Handler.EmailHandler.sendMessageEncoding)

			' Starting both labels at an empty string means a missing row still yields Defaults
			' and QuotedPrintable, so this is the one getter that always assigns its outputs.
			Dim encod As String = ""
			Dim config As MailServerConfigRO
			Dim char_set As String = ""

			If Me.GetSMTPServerConfig(serverType, config) = True Then
				char_set = Formatter.ReplaceNullString(config.FLD_SETTING_34)
				encod = Formatter.ReplaceNullString(config.FLD_SETTING_35)
			End If

			charSet = GetCharSetItem(char_set)
			encoding = GetEncodingItem(encod)

		End Sub

		Public Function GetSMTPIncomingServerConfig(ByVal serverType As String, ByRef hostName As String, ByRef portNo As String, _
		ByRef userName As String, ByRef password As String) As Boolean

			Dim config As MailServerConfigRO

			If Me.GetSMTPServerConfig(serverType, config) = True Then
				hostName = Formatter.ReplaceNullString(config.FLD_SETTING_1)
				' A blank port column falls back to STR_DEFAULT_SMTP_PORT_N0; the port stays a
				' string here.
				If String.Compare(Formatter.ReplaceNullString(config.FLD_SETTING_10), "", True) = 0 Then
					portNo = InfConstant.STR_DEFAULT_SMTP_PORT_N0
				Else
					portNo = Formatter.ReplaceNullString(config.FLD_SETTING_10)
				End If
				' Credentials from settings 2 and 3 are passed on only when setting 33 matches
				' STR_SMTP_AUTH; otherwise both are cleared, so an empty user name means no
				' authentication.
				If String.Compare(Formatter.ReplaceNullString(config.FLD_SETTING_33), InfConstant.STR_SMTP_AUTH, True) = 0 Then

					userName = Formatter.ReplaceNullString(config.FLD_SETTING_2)
					password = Formatter.ReplaceNullString(config.FLD_SETTING_3)
				Else
					userName = ""
					password = ""
				End If
				Return True
			Else
				Return False
			End If

		End Function

		''' <summary>
		''' Declared without a return type, so it returns an Object holding a Boolean. True only
		''' when the row exists and its host in setting 1 is non-empty after null replacement.
		''' </summary>
		Public Function IsSMTPHostExist(ByVal serverType As String)
			' check smtp host in DB
			Dim config As MailServerConfigRO
			Dim smtpHostName As String

			If Me.GetSMTPServerConfig(serverType, config) = True Then
				smtpHostName = Formatter.ReplaceNullString(config.FLD_SETTING_1)
				If String.Compare(smtpHostName, "", True) = 0 Then
					Return False
				Else
					Return True
				End If
			Else
				Return False
			End If

		End Function

		Public Function GetSMTPOutgoingServerConfig(ByVal serverType As String, ByVal hostName As String, ByVal portNo As String, _
		ByVal userName As String, ByVal password As String) As Boolean

			Return True

		End Function

		''' <summary>
		''' Searches with an empty criteria record; the result depends only on whether Search
		''' returns a table object, not on how many rows it holds.
		''' </summary>
		Public Function IsOneServerConfigExist() As Boolean

			Dim result As DataTable
			Dim record As New MailServerConfigRO

			result = Me.Search(record)

			If result IsNot Nothing Then
				result = Nothing
				Return True
			Else
				Return False
			End If

		End Function

		Public Function IsCurrentServerConfigExist() As Boolean

			Dim keyRecord As New MailServerConfigRO
			' Checks the fixed key "SMTP", independent of the server types passed to the other
			' methods.
			keyRecord.FLD_SERVER_TYPE = "SMTP"

			If Me.KeyExist(keyRecord) = True Then
				Return True
			Else
				Return False
			End If

		End Function

		Public Function IsPopB4SendRequest(ByVal serverType As String) As Boolean

			Dim config As MailServerConfigRO
			' AndAlso makes sure config is read only after GetSMTPServerConfig has assigned it.
			If Me.GetSMTPServerConfig(serverType, config) = True AndAlso _
			(String.Compare(Formatter.ReplaceNullString(config.FLD_SETTING_26), InfConstant.STR_POP_BEFORE_SEND, True) = 0) Then
				Return True
			Else
				Return False
			End If

		End Function

		Public Function GetPopB4SendConfig(ByVal serverType As String, ByRef hostName As String, ByRef portNo As Short, ByRef userName As String, ByRef password As String, _
		ByRef waitInterval As Long, ByRef popInterval As Long) As Boolean

			Dim config As MailServerConfigRO
			' The same POP-before-send test as IsPopB4SendRequest; all outputs stay untouched when
			' it fails.
			If Me.GetSMTPServerConfig(serverType, config) = True AndAlso _
			(String.Compare(Formatter.ReplaceNullString(config.FLD_SETTING_26), InfConstant.STR_POP_BEFORE_SEND, True) = 0) Then

				hostName = Formatter.ReplaceNullString(config.FLD_SETTING_27)
				userName = Formatter.ReplaceNullString(config.FLD_SETTING_28)
				password = Formatter.ReplaceNullString(config.FLD_SETTING_29)

				Dim incomingPortNo As String = Formatter.ReplaceNullString(config.FLD_SETTING_30)
				Dim loginDelayTime As String = Formatter.ReplaceNullString(config.FLD_SETTING_31)
				Dim popDelayTime As String = Formatter.ReplaceNullString(config.FLD_SETTING_32)

				' Blank port and delay columns fall back to InfConstant defaults before
				' conversion.
				If String.Compare(incomingPortNo, "", True) = 0 Then incomingPortNo = InfConstant.STR_DEFAULT_POP3_PORT_N0
				If String.Compare(loginDelayTime, "", True) = 0 Then loginDelayTime = InfConstant.STR_POP_WAIT_INTERVAL
				If String.Compare(popDelayTime, "", True) = 0 Then popDelayTime = InfConstant.STR_POP_INTERVAL

				' CType throws InvalidCastException on a non-numeric string and OverflowException
				' when the value does not fit in a Short.
				portNo = CType(incomingPortNo, Short)
				' Stored delays are in seconds and minutes: login delay "5" gives 5 × 1000 = 5000
				' ms, and pop delay "2" gives 2 × 1000 × 60 = 120000 ms.
				waitInterval = CType(loginDelayTime, Long) * 1000 '  milli seconds
				popInterval = CType(popDelayTime, Long) * 1000 * 60 ' milli seconds

				Return True
			Else
				Return False
			End If

		End Function

		''' <summary>
		''' Applies the same host, port-default and authentication rules as
		''' GetSMTPIncomingServerConfig, plus three SSL flags; keep the two methods in step.
		''' </summary>
		Public Function GetSSLConfig(ByVal serverType As String, ByRef hostName As String, ByRef portNo As String, _
		ByRef userName As String, ByRef password As String, ByRef SSLconnection As String, ByRef oupOutSSL As String, _
		ByRef hardBounceSSL As String) As Boolean

			Dim config As MailServerConfigRO
			If Me.GetSMTPServerConfig(serverType, config) = True Then
				hostName = Formatter.ReplaceNullString(config.FLD_SETTING_1)
				SSLconnection = Formatter.ReplaceNullString(config.FLD_CONNECTSSL)
				oupOutSSL = Formatter.ReplaceNullString(config.FLD_OUPOUTSSL)
				hardBounceSSL = Formatter.ReplaceNullString(config.FLD_HARDBOUNCESSL)
				If String.Compare(Formatter.ReplaceNullString(config.FLD_SETTING_10), "", True) = 0 Then
					portNo = InfConstant.STR_DEFAULT_SMTP_PORT_N0
				Else
					portNo = Formatter.ReplaceNullString(config.FLD_SETTING_10)
				End If
				If String.Compare(Formatter.ReplaceNullString(config.FLD_SETTING_33), InfConstant.STR_SMTP_AUTH, True) = 0 Then

					userName = Formatter.ReplaceNullString(config.FLD_SETTING_2)
					password = Formatter.ReplaceNullString(config.FLD_SETTING_3)
				Else
					userName = ""
					password = ""
				End If
				Return True
			Else
				Return False
			End If


		End Function

	End Class

End Namespace
