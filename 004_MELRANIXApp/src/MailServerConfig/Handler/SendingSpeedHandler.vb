' Looks up sending-speed settings (block size, send interval and block interval) by speed id,
' falling back to the row flagged as default when the requested id is missing. The handler owns
' one SendingSpeedConfigDao and exposes thin wrappers over it; GetSendingSpeedConfig combines
' KeyExist, GetDefaultSendingSpeedConfig and FindByPK.
Imports Infrastructure.Application

Imports MELRANIX.App.MailServerConfig.Entity
Imports MELRANIX.App.MailServerConfig.Dao

Namespace MailServerConfig.Handler

	Public Class SendingSpeedHandler
		Inherits AppHandler

		Protected m_Dao As SendingSpeedConfigDao

		Public Sub New(ByVal ci As AppSession)
			MyBase.New(ci)
			m_Dao = New SendingSpeedConfigDao
		End Sub

		Protected Overrides Sub SetDaoClientInfo()
			m_Dao.ClientInfo = Me.ClientInfo
		End Sub

		Public Function SearchCount(ByVal criteria As SendingSpeedConfigRO) As Long
			Return m_Dao.SelectCount(criteria.TableName, criteria, True)
		End Function

		Public Function Search(ByVal criteria As SendingSpeedConfigRO) As DataTable
			Return m_Dao.SearchByField(criteria)
		End Function

		Public Function SearchExistByField(ByVal criteria As SendingSpeedConfigRO) As Boolean
			Return m_Dao.SearchExistByField(criteria)
		End Function

		Public Function Search(ByVal criteria As SendingSpeedConfigRO, ByVal orderBy As String) As DataTable
			Return m_Dao.SearchByField(criteria, orderBy)
		End Function

		Public Function KeyExist(ByVal criteria As SendingSpeedConfigRO) As Boolean
			Return m_Dao.Exists(criteria)
		End Function

		Public Function Save(ByVal record As SendingSpeedConfigRO) As Boolean
			m_Dao.Save(record)
			Return True
		End Function

		Protected Overrides Sub RemoveDao()
			m_Dao.CloseDbConn()
		End Sub

		Protected Overrides Sub SetDaoTransaction()
			m_Dao.SetTransaction(m_AppTrans)
		End Sub

		Public Function FindByPK(ByVal criteria As SendingSpeedConfigRO) As SendingSpeedConfigRO
			Return m_Dao.FindByPrimaryKey(criteria)
		End Function

		Public Function FindDtlByField4DefaultSendingSpeed(ByVal criteria As SendingSpeedConfigRO) As SendingSpeedConfigTO
			Return m_Dao.FindDtlByField4DefaultSendingSpeed(criteria)
		End Function


		Public Function FindDtlByField4TotalRecordCount() As Integer
			Return m_Dao.FindDtlByField4TotalRecordCount()
		End Function

		''' <summary>
		''' send_id is ByRef: when no row has the requested id, it is overwritten with the default
		''' id so the caller learns which speed was used. For example, a caller passes 7, no row 7
		''' exists, and the default row is 3, so send_id becomes 3 and the values come from row 3.
		''' Returns True in every path.
		''' </summary>
		Public Function GetSendingSpeedConfig(ByRef send_id As Integer, ByRef blockSize As Long, ByRef sendingInterval As Long, ByRef waitInterval As Long) As Boolean
			Dim record As New SendingSpeedConfigRO
			record.FLD_SPEED_ID = send_id
			If KeyExist(record) = False Then
				' When no default row exists this is 0, and FindByPK is still called with id 0.
				record.FLD_SPEED_ID = GetDefaultSendingSpeedConfig()
				send_id = record.FLD_SPEED_ID
			End If
			Dim config As SendingSpeedConfigRO = FindByPK(record)
			blockSize = config.FLD_BLOCK_SIZE
			sendingInterval = config.FLD_SEND_INTERVAL
			waitInterval = config.FLD_BLOCK_INTERVAL
			Return True
		End Function

		Public Function GetDefaultSendingSpeedConfig() As Integer
			Dim keyRecord As New SendingSpeedConfigRO
			Dim result As New SendingSpeedConfigTO

			' Filters for rows whose FLD_IS_DEFAULT is "1"; if several match, the first active
			' record wins, and 0 means none was found.
			keyRecord.FLD_IS_DEFAULT = "1"
			result = FindDtlByField4DefaultSendingSpeed(keyRecord)
			If result.ActiveRecordCount > 0 Then
				keyRecord = result.ActiveRecord(0)
			Else
				Return 0
			End If

			Return keyRecord.FLD_SPEED_ID
		End Function

	End Class

End Namespace
