' Base for data access classes that hold one DbConn and the caller's AppSession. Whenever the
' connection or session changes, SetClientInfo tags an open connection with the current user ID
' through DBMS_APPLICATION_INFO.SET_CLIENT_INFO. It does so only when the DB_VENDOR setting equals
' ORACLE, compared without regard to case. A connection comes from InitDbConn or from a begun
' transaction through SetTransaction, and CloseDbConn leaves any connection in a transaction open.
Imports Infrastructure.Resource.ConfigManager
Imports Infrastructure.Application

Namespace Db

    Public Class DataAccessObject

#Region " Member and Properties "
        Protected m_dbConn As DbConn = Nothing
        Protected m_ClientInfo As AppSession

        Property ClientInfo() As AppSession
            Get
                Return m_ClientInfo
            End Get
            Set(ByVal Value As AppSession)
                m_ClientInfo = Value
                SetClientInfo()
            End Set
        End Property

        Protected Sub SetClientInfo()
            If (Not m_dbConn Is Nothing) AndAlso Not m_dbConn.IsConnectionClosed() AndAlso String.Compare(GetConfig("DB_VENDOR"), "ORACLE", True) = 0 Then
                m_dbConn.PrepareCommand("DBMS_APPLICATION_INFO.SET_CLIENT_INFO", True)
                m_dbConn.ClearParameters()
                ' A single space is sent when there is no session.
                Dim clientInfoValue As Object = " "
                If m_ClientInfo IsNot Nothing Then clientInfoValue = m_ClientInfo.CurrentUserID
                m_dbConn.AddParameter("client_info", clientInfoValue, DbConn.DataType.DATA_TYPE_STRING)
                m_dbConn.ExecuteNonQueryWithPCmd()
            End If
        End Sub
#End Region

#Region " Database Connection Handling "
        Public Sub SetTransaction(ByRef v_AppTransaction As AppTransaction)
            If v_AppTransaction Is Nothing OrElse Not v_AppTransaction.IsInTransaction Then
                Throw New Exception("Cannot set null transaction or transaction not begun")
            Else
                SetDbConn(v_AppTransaction.GetDbConn)
            End If
        End Sub

        Public Sub SetDbConn(ByRef v_DbConn As DbConn)
            m_dbConn = v_DbConn
            SetClientInfo()
        End Sub

        Public Function GetDbConn() As DbConn
            Return m_dbConn
        End Function

        ''' <summary>
        ''' Reuses an open connection; a missing or closed one is replaced and tagged.
        ''' </summary>
        Public Sub InitDbConn()
            If (m_dbConn Is Nothing) OrElse (m_dbConn.IsConnectionClosed()) Then
                m_dbConn = New DbConn()
                SetClientInfo()
            Else
                Return
            End If
        End Sub

        Public Sub CloseDbConn()
            If (Not m_dbConn Is Nothing) AndAlso Not (m_dbConn.IsConnectionClosed()) AndAlso Not m_dbConn.InTransaction Then
                ' After closing, the reference is dropped so the next InitDbConn creates a fresh
                ' connection.
                m_dbConn.CloseConnection()
                m_dbConn = Nothing
            End If
        End Sub
#End Region
    End Class
End Namespace
