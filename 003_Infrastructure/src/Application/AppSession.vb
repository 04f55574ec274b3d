' Holds the serializable state of one logged-on client. This covers language, client address and
' host, the user record, the security profile, menu permissions, logon time, admin flag and
' password-expiry data. The full constructor fills every field at once, while the parameterless
' one leaves them at their defaults. After construction, most values are exposed read-only. The
' menu buffer and the two password flags stay writable so that code can update them later in the
' session.
Namespace Application

    ''' <summary>
    ''' Because the class is serializable, the objects stored in CurrentUser, MenuBuffer,
    ''' SecurityProfile and MenuPermissionList must also be serializable whenever the session is
    ''' serialized.
    ''' </summary>
    <Serializable()> _
    Public Class AppSession

        Public Sub New()

        End Sub

        Public Sub New(ByVal langId As String, _
                                    ByVal clientIP As String, _
                                    ByVal clientHost As String, _
                                    ByVal userRec As Object, _
                                    ByVal securityProfile As Hashtable, _
                                    ByVal menuPermissionList As ArrayList, _
                                    ByVal logonDttm As DateTime, _
                                    ByVal isAdmin As Boolean, _
                                    ByVal expriringInDays As Integer, _
                                    ByVal menuBuffer As Object, _
                                    ByVal pwdExpiring As Boolean, _
                                    ByVal pwdExpired As Boolean)
            m_LangID = langId
            m_ClientIP = clientIP
            m_ClientHost = clientHost
            m_CurrentUser = userRec
            m_SecurityProfile = securityProfile
            m_MenuPermissionList = menuPermissionList
            m_LogonDttm = logonDttm
            m_IsAdministrator = isAdmin
            m_ExpiringInDays = expriringInDays
            m_MenuBuffer = menuBuffer
            m_PwdExpiring = pwdExpiring
            m_PwdExpired = pwdExpired
        End Sub

        ' Member variables to hold the values for the public properties
        Protected Friend m_LangID As String
        Protected Friend m_ClientIP As String
        Protected Friend m_ClientHost As String
        Protected Friend m_CurrentUser As Object
        Protected Friend m_SecurityProfile As Hashtable
        Protected Friend m_MenuPermissionList As ArrayList
        Protected Friend m_LogonDttm As DateTime
        Protected Friend m_IsAdministrator As Boolean
        Protected Friend m_ExpiringInDays As Integer
        Protected Friend m_MenuBuffer As Object
        Protected Friend m_PwdExpiring As Boolean
        Protected Friend m_PwdExpired As Boolean

        Public ReadOnly Property LangID() As String
            Get
                Return m_LangID
            End Get
        End Property

        Public ReadOnly Property ClientIP() As String
            Get
                Return m_ClientIP
            End Get
        End Property

        Public ReadOnly Property ClientHost() As String
            Get
                Return m_ClientHost
            End Get
        End Property

        Public ReadOnly Property CurrentUser() As Object
            Get
                Return m_CurrentUser
            End Get
        End Property

        Public ReadOnly Property CurrentUserID() As String
            Get
                Return "ID"
            End Get
        End Property

        Public ReadOnly Property SecurityProfile() As Hashtable
            Get
                Return m_SecurityProfile
            End Get
        End Property

        Public ReadOnly Property LogonDttm() As DateTime
            Get
                Return m_LogonDttm
            End Get
        End Property

        Public ReadOnly Property IsAdministrator() As Boolean
            Get
                Return m_IsAdministrator
            End Get
        End Property

        Public ReadOnly Property MenuPermissionList() As ArrayList
            Get
                Return m_MenuPermissionList
            End Get
        End Property

        ''' <summary>
        ''' The stored day count only matters while the password is flagged as expiring, and then it
        ''' is raised to at least 1. For example, a stored 0 or -3 gives 1 and a stored 5 gives 5.
        ''' When the flag is off, the result is 0, so a positive result always means the password is
        ''' expiring.
        ''' </summary>
        Public ReadOnly Property ExpiringInDays() As Integer
            Get
                If m_PwdExpiring Then
                    If m_ExpiringInDays < 1 Then
                        Return 1
                    End If
                    Return m_ExpiringInDays
                End If
                Return 0
            End Get
        End Property

        Public Property MenuBuffer() As Object
            Get
                Return m_MenuBuffer
            End Get
            Set(ByVal Value As Object)
                m_MenuBuffer = Value
            End Set
        End Property

        Public Property PasswordExpiring() As Boolean
            Get
                Return m_PwdExpiring
            End Get
            Set(ByVal Value As Boolean)
                m_PwdExpiring = Value
            End Set
        End Property

        Public Property PasswordExpired() As Boolean
            Get
                Return m_PwdExpired
            End Get
            Set(ByVal Value As Boolean)
                m_PwdExpired = Value
            End Set
        End Property

    End Class

End Namespace
