Imports System.Text.RegularExpressions

Imports Infrastructure.Formatter

Public Class WinSerCommonHandler

	Public Sub New()

	End Sub

	''' <summary>
	''' Every substring that fits the pattern is returned, so content holding several addresses
	''' yields several matches, and content with none yields an empty collection.
	''' </summary>
	Function GetMailAddressFromSource(ByVal emailContent As String) As MatchCollection
		Return Regex.Matches(emailContent, "[a-zA-Z0-9._-]+@[a-zA-Z0-9-]+\.[a-zA-Z.]?[a-zA-Z0-9-.]+")

	End Function

	Function isUnsubscribMail(ByVal emailSubject As String) As Boolean
		' Case-sensitive: the subject must contain the marker and end with "]".
		If emailSubject.IndexOf("Unsubscribe From Mailing List[") >= 0 AndAlso emailSubject.EndsWith("]") Then
			Return True
		End If

		Return False

	End Function

	Function GetUnsubscribAddressFromSubject(ByVal emailSubject As String) As String

		' Stays empty and is returned whenever the subject fails the unsubscribe check.
		Dim address As Object = ""
		Dim startIndex As Integer
		Dim endindex As Integer

		If String.Compare(ReplaceNullString(emailSubject), "") <> 0 AndAlso isUnsubscribMail(emailSubject) Then
			' The address is the text between the marker's bracket and the closing bracket.
			startIndex = emailSubject.LastIndexOf(Infrastructure.InfConstant.STR_UNSUBSCRIB_SUBJECT & "[") + Infrastructure.InfConstant.STR_UNSUBSCRIB_SUBJECT.Length
			' isUnsubscribMail required the subject to end with "]", so this is always its last
			' character.
			endindex = emailSubject.LastIndexOf("]")
			' startIndex points at the "[" after the constant text, so starting one past it leaves
			' both brackets out.
			address = emailSubject.Substring((startIndex + 1), endindex - (startIndex + 1))
			Return address
		End If

		Return address

	End Function

End Class
