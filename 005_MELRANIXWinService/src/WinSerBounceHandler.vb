' Records bounced mail in the bounce tables. IsHardBounce and IsSoftBounce look for the configured
' bounce phrases of one type in the mail text, ignoring case. RefreshMailCollection extracts the
' candidate addresses from the body. IsValidBounceEmails removes excluded addresses and returns
' True only when exactly one remains, which matches the single-address branch of
' UpdateBounceLists. UpdateBounceLists then works inside one transaction: a single address updates
' or creates its bounce counts, while any other count stores the mail as an undetermined record
' and as an .eml file. Each method creates its own handler around the shared session and removes
' it afterwards.
Imports Infrastructure.Db
Imports Infrastructure.Application
Imports MELRANIX.App.BounceList.Entity
Imports MELRANIX.App.BounceList.Handler
Imports MELRANIX.App.BounceMsgList.Entity
Imports MELRANIX.App.BounceMsgList.Handler
Imports Infrastructure.Formatter
Imports Infrastructure.Logging

Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates


Public Class WinSerBounceHandler

	''' <summary>
	''' Every handler created in this class is built on this session. Dispose clears it.
	''' </summary>
	Private m_MELRANIXSession As MELRANIX.WinService.Common.MELRANIXSession
	''' <summary>
	''' UpdateBounceLists replaces this field with the transaction's connection and sets it to
	''' Nothing when it finishes, so the connection passed to the constructor is not kept after that
	''' call.
	''' </summary>
	Private m_DBConn As DbConn

	Public Sub New(ByVal m_MELRANIXSession As MELRANIX.WinService.Common.MELRANIXSession, ByRef dbConn As DbConn)

		Me.m_MELRANIXSession = m_MELRANIXSession
		m_DBConn = dbConn

	End Sub

	Public Function UpdateBounceLists(ByVal email As ArrayList, ByVal bounceType As Integer, ByVal emailSource As MELRANIX.WinService.Common.Mail.EMail) As Boolean

		Dim success As Boolean = False
		Dim bounceListHandler As BounceListHandler = New BounceListHandler(m_MELRANIXSession)

		Dim t As AppTransaction

		' The transaction is begun on the handler's own transaction object and assigned back, so
		' that SaveDetail, Save and the sequence catalog all run in it.
		t = bounceListHandler.Transaction
		t.BeginTrans()
		bounceListHandler.Transaction = t

		Try

			m_DBConn = t.GetDbConn

			Dim bounceListTO As BounceListTO
			Dim bounceUndetermineRO As BounceUndetermineListRO
			Dim runtypeId As String

			' Exactly one address is treated as a known recipient. Any other count, including
			' zero, goes to the undetermined branch.
			If email.Count = 1 Then
				bounceListTO = Me.AddBounceListTO(email, bounceType, emailSource)
				bounceListHandler.SaveDetail(bounceListTO)
			Else
				Dim seqhandler As Infrastructure.Resource.SequenceCatalog = New Infrastructure.Resource.SequenceCatalog(m_MELRANIXSession)
				seqhandler.Transaction = t
				bounceUndetermineRO = New BounceUndetermineListRO()
				runtypeId = seqhandler.GetNextValue(BounceUndetermineListRO.RUNTYPE_UNDETERMINE_ID).ToString
				Dim fileSystemUtility As New Infrastructure.FileSystemUtility()
				' The sequence value is padded to ten digits, so 42 becomes "0000000042". That
				' value is both the record's email id and the .eml file name.
				runtypeId = Format(Long.Parse(runtypeId), "0000000000")
				bounceUndetermineRO.FLD_EMAIL_CONTENT = emailSource.Body
				bounceUndetermineRO.FLD_EMAIL_SENT_FROM = emailSource.From
				bounceUndetermineRO.FLD_EMAIL_SUBJECT = emailSource.Subject
				bounceUndetermineRO.FLD_EMAIL_ID = runtypeId
				bounceUndetermineRO.Modify()
				bounceListHandler.Save(bounceUndetermineRO)
				seqhandler.Remove()
				' The Bounce_Undetermine folder is one level above the application path. It is
				' created before the save so that SaveToFile has a target folder.
				Dim fileCopyPath As String = fileSystemUtility.GetAppPath & "..\Bounce_Undetermine\"
				fileSystemUtility.CreateDirectory(fileCopyPath)
				fileCopyPath = fileCopyPath & bounceUndetermineRO.FLD_EMAIL_ID & ".eml"
				' The file is written before the commit, so if the commit fails the .eml stays on
				' disk without a matching record.
				emailSource.SaveToFile(fileCopyPath, True)
			End If

			bounceListHandler.Transaction.CommitTrans()
			bounceListHandler.Remove()
			success = True
		Catch ex As Exception
			' Any failure is logged and the whole transaction is rolled back, and the function
			' returns False.
			ExceptionLogger.WinServiceLogError("WinSerBounceHandler.vb", ex)
			bounceListHandler.Transaction.RollbackTrans()
		End Try

		bounceListHandler.Remove()

		m_DBConn = Nothing

		Return success

	End Function

	''' <summary>
	''' Returns the lowercased, de-duplicated addresses found in the body, excluding the first
	''' address found in To, From and the Reply-To header.
	''' </summary>
	Public Function RefreshMailCollection(ByVal emailContent As MELRANIX.WinService.Common.Mail.EMail) As ArrayList
		Dim commonhandler As WinSerCommonHandler = New WinSerCommonHandler
		Dim addresses As System.Text.RegularExpressions.MatchCollection = commonhandler.GetMailAddressFromSource(emailContent.Body)

		Dim i As Long
		Dim newaddresses As Object
		Dim matchcollection As System.Text.RegularExpressions.MatchCollection
		Dim frommailaddress As String
		Dim tomailaddress As String
		Dim replytomailaddress As String

		matchcollection = commonhandler.GetMailAddressFromSource(emailContent.To)
		If matchcollection.Count > 0 Then
			tomailaddress = matchcollection(0).ToString
		End If

		matchcollection = commonhandler.GetMailAddressFromSource(emailContent.From)
		If matchcollection.Count > 0 Then
			frommailaddress = matchcollection(0).ToString
		End If

		' Reply-To is read from the raw message source and not from a parsed property.
		matchcollection = commonhandler.GetMailAddressFromSource(emailContent.GetValueString(emailContent.SourceCode, "Reply-To:", False, False))
		If matchcollection.Count > 0 Then
			replytomailaddress = matchcollection(0).ToString
		End If

		newaddresses = New ArrayList

		For i = 0 To addresses.Count - 1
			If (String.Compare(addresses(i).ToString, ReplaceNullString(tomailaddress)) <> 0) AndAlso _
			(String.Compare(addresses(i).ToString, ReplaceNullString(frommailaddress)) <> 0) AndAlso _
			(String.Compare(addresses(i).ToString, ReplaceNullString(replytomailaddress)) <> 0) Then

				If (Not newaddresses.contains(addresses(i).ToString.ToLower)) Then
					newaddresses.add(addresses(i).ToString.ToLower)
				End If

			End If

		Next

		Return newaddresses

	End Function

	''' <summary>
	''' Queries the bounce list using a blank filter record. The result of that query replaces the
	''' new TO created beforehand.
	''' </summary>
	Public Function GetBounceListTO() As MELRANIX.App.BounceList.Entity.BounceListTO

		Dim bounceListHandler As MELRANIX.App.BounceList.Handler.BounceListHandler
		Dim ro As BounceListRO
		Dim bounceListTO As BounceListTO

		bounceListHandler = New BounceListHandler(m_MELRANIXSession)

		bounceListTO = New BounceListTO()
		ro = New BounceListRO

		bounceListTO = bounceListHandler.FindDtlByField(ro)

		bounceListHandler.remove()

		Return bounceListTO


   End Function

	''' <summary>
	''' Builds one record per address without saving it. Existing rows are loaded and updated, and
	''' new rows are created. The caller saves the whole TO inside its transaction.
	''' </summary>
	Private Function AddBounceListTO(ByVal email As ArrayList, ByVal bounceType As Integer, ByVal emailSource As MELRANIX.WinService.Common.Mail.EMail) As MELRANIX.App.BounceList.Entity.BounceListTO

		Dim bounceListTO As New BounceListTO()
		Dim currentDateTime As Date = Infrastructure.SystemUtility.GetSystemDateTime
		Dim bounceListHandler As BounceListHandler = New BounceListHandler(m_MELRANIXSession)

		Dim i As Long

		For i = 0 To email.Count - 1
			Dim bounceListRO As New BounceListRO()
			Dim bouncePerMonth As Integer = 1
			bounceListRO.FLD_EMAIL = email(i).ToString()

			If bounceListHandler.KeyExist(bounceListRO) Then
				bounceListRO = bounceListHandler.FindByPK(bounceListRO)
				If Not (bounceListRO Is Nothing) Then
					bounceListRO.FLD_BOUNCE_TYPE = bounceType
					bounceListRO.FLD_LAST_MODIFY_DTTM = currentDateTime
					bounceListRO.FLD_EMAIL_SUBJECT = emailSource.Subject
					bounceListRO.FLD_EMAIL_CONTENT = emailSource.Body.Trim()
					' Compares the text forms, so only the hard bounce type adds to the hard count. Every
					' other value adds to the soft count.
					If String.Compare(bounceType, Infrastructure.InfConstant.BOUNCE_HARD_TYPE) = 0 Then
						' An existing hard count of 2 becomes 3. The soft count is left unchanged.
						bounceListRO.FLD_COUNT_HARD_BOUNCE += bouncePerMonth
					Else
						bounceListRO.FLD_COUNT_SOFT_BOUNCE += bouncePerMonth
					End If
					bounceListRO.Modify()
				End If
			Else
				' Only one counter is set for a new address. For example, a first soft bounce sets
				' the soft count to 1 and leaves the hard count unset.
				bounceListRO.FLD_BOUNCE_TYPE = bounceType
				bounceListRO.FLD_LAST_MODIFY_DTTM = currentDateTime
				bounceListRO.FLD_EMAIL_CONTENT = emailSource.Body.Trim()
				bounceListRO.FLD_EMAIL_SUBJECT = emailSource.Subject
				If String.Compare(bounceType, Infrastructure.InfConstant.BOUNCE_HARD_TYPE) = 0 Then
					bounceListRO.FLD_COUNT_HARD_BOUNCE = bouncePerMonth
				Else
					bounceListRO.FLD_COUNT_SOFT_BOUNCE = bouncePerMonth
				End If
			End If

			bounceListTO.AddRecord(bounceListRO)
		Next

		bounceListHandler.Remove()

		Return bounceListTO
	End Function

	Public Function IsHardBounce(ByVal emailContent As String) As Boolean

		Dim email As New MELRANIX.WinService.Common.Mail.EMail()
		Dim mailAddress As String = ""
		Dim bounceList As BounceMsgListTO = Me.GetBounceMsgList(Infrastructure.InfConstant.BOUNCE_HARD_TYPE)

		Return IsBounce(emailContent, bounceList)

	End Function

	''' <summary>
	''' Returns True at the first configured phrase found anywhere in the content, ignoring case. An
	''' empty list returns False.
	''' </summary>
	Public Function IsBounce(ByVal emailContent As String, ByVal bounceList As BounceMsgListTO) As Boolean

		Dim i As Integer

		For i = 0 To bounceList.ActiveRecordCount - 1
			Dim bounceMsgListRO As BounceMsgListRO = bounceList.Record(i)
			If emailContent.ToLower.IndexOf(bounceMsgListRO.FLD_BOUNCE_MSG.ToLower) >= 0 Then
				Return True
			End If
		Next

		Return False

	End Function

	''' <summary>
	''' Removes excluded addresses from the caller's list in place. For example, if three addresses
	''' are passed and two are excluded, one remains and the result is True.
	''' </summary>
	Public Function IsValidBounceEmails(ByRef mailList As ArrayList) As Boolean

		Dim isValid As Boolean = False
		Dim i As Integer = 0

		Dim bounceListHandler As BounceListHandler = New BounceListHandler(m_MELRANIXSession)
		Dim bounceExcludeRO As BounceExcludeListRO = New BounceExcludeListRO()
		Dim bounceExcludeListTO As BounceExcludeListTO = New BounceExcludeListTO()
		bounceExcludeListTO = bounceListHandler.FindBounceExcludeDtlByField(bounceExcludeRO)

		' The list is walked backwards so that RemoveAt does not shift the indexes that are still
		' to be checked.
		For i = mailList.Count - 1 To 0 Step -1
			If bounceExcludeListTO.Search(BounceExcludeListRO.FN_EMAIL, mailList(i), True).Count > 0 Then
				mailList.RemoveAt(i)
			End If
		Next

		If mailList.Count = 1 Then
			isValid = True
		End If

		Return isValid
	End Function

	Public Function IsSoftBounce(ByVal emailContent As String) As Boolean
		Dim bounceList As BounceMsgListTO
		bounceList = Me.GetBounceMsgList(Infrastructure.InfConstant.BOUNCE_SOFT_TYPE)
		Return IsBounce(emailContent, bounceList)
	End Function

	Private Function GetBounceMsgList(ByVal bounceType As Integer) As BounceMsgListTO

		Dim bounceMsgListHandler As New BounceMsgListHandler(m_MELRANIXSession)

		Dim ro As New BounceMsgListRO()

		' The bounce type is compared as text in the filter record.
		ro.FLD_BOUNCE_TYPE = bounceType.ToString
		Dim bounceMsgListByTypeTO As BounceMsgListTO = bounceMsgListHandler.FindDtlByField(ro)

		bounceMsgListHandler.Remove()

		Return bounceMsgListByTypeTO

	End Function

	Private Function GetBounceMailList() As BounceListTO

		Dim bounceMailListHandler As New BounceListHandler(m_MELRANIXSession)

		Dim ro2 As New BounceListRO()

		bounceMailListHandler.Remove()

	End Function


	''' <summary>
	''' Only the session reference is cleared. The connection field is not touched.
	''' </summary>
	Public Sub Dispose()

		m_MELRANIXSession = Nothing

	End Sub

	''' <summary>
	''' Same as RefreshMailCollection except that the Reply-To header is never read here.
	''' </summary>
	Function RefreshMailCollectionWithoutReplyTo(ByVal emailContent As MELRANIX.WinService.Common.Mail.EMail) As ArrayList
		Dim commonhandler As WinSerCommonHandler = New WinSerCommonHandler
		Dim addresses As System.Text.RegularExpressions.MatchCollection = commonhandler.GetMailAddressFromSource(emailContent.Body)

		Dim i As Long
		Dim newaddresses As Object
		Dim matchcollection As System.Text.RegularExpressions.MatchCollection
		Dim frommailaddress As String
		Dim tomailaddress As String
		Dim replytomailaddress As String

		matchcollection = commonhandler.GetMailAddressFromSource(emailContent.To)
		If matchcollection.Count > 0 Then
			tomailaddress = matchcollection(0).ToString
		End If

		matchcollection = commonhandler.GetMailAddressFromSource(emailContent.From)
		If matchcollection.Count > 0 Then
			frommailaddress = matchcollection(0).ToString
		End If

		newaddresses = New ArrayList

		For i = 0 To addresses.Count - 1

			If (String.Compare(addresses(i).ToString, ReplaceNullString(tomailaddress)) <> 0) AndAlso _
			 (String.Compare(addresses(i).ToString, ReplaceNullString(frommailaddress)) <> 0) AndAlso _
			 (String.Compare(addresses(i).ToString, ReplaceNullString(replytomailaddress)) <> 0) Then

				If (Not newaddresses.contains(addresses(i).ToString.ToLower)) Then
					newaddresses.add(addresses(i).ToString.ToLower)
				End If

			End If

		Next

		Return newaddresses

	End Function


End Class
