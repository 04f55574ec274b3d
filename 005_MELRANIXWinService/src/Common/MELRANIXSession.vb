' Extends the application session with a company code and company name, passing every other logon
' detail straight to the base session constructor.
#Region " Imports "

Imports System.Data.SqlClient
Imports Infrastructure
Imports Infrastructure.Interfaces
Imports Infrastructure.Security
Imports MELRANIX.WinService.Common

#End Region

Namespace Common

	Public Class MELRANIXSession
		Inherits Infrastructure.Application.AppSession

		''' <summary>
		''' The base constructor runs first with the twelve shared arguments, and only then are the
		''' two company values stored, so both are set before the session is used.
		''' </summary>
		Public Sub New(ByVal langId As String, ByVal clientIP As String, ByVal clientHost As String, ByVal userRec As Object, ByVal securityProfile As Collections.Hashtable, ByVal menuPermissionList As ArrayList, ByVal logonDttm As Date, ByVal isAdmin As Boolean, ByVal expriringInDays As Integer, ByVal menuBuffer As Object, ByVal pwdExpiring As Boolean, ByVal pwdExpired As Boolean, ByVal compCd As String, ByVal compName As String)
			MyBase.New(langId, clientIP, clientHost, userRec, securityProfile, menuPermissionList, logonDttm, isAdmin, expriringInDays, menuBuffer, pwdExpiring, pwdExpired)
			m_CompCd = compCd
			m_CompName = compName
		End Sub

		Public Const APP_VERSION As String = "1.1.1"
		''' <summary>
		''' Protected Friend, so code in the same assembly can change the company code directly
		''' without going through CompCd.
		''' </summary>
		Protected Friend m_CompCd As String
		Public Property CompCd() As String
			Get
				Return m_CompCd
			End Get
			Set(ByVal Value As String)
				m_CompCd = Value
			End Set
		End Property
		Protected Friend m_CompName As String
		Public Property CompName() As String
			Get
				Return m_CompName
			End Get
			Set(ByVal Value As String)
				m_CompName = Value
			End Set
		End Property
	End Class
End Namespace
