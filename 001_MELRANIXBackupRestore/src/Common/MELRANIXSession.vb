Imports Infrastructure.Application

Namespace Common
    ''' <summary>
    ''' This is the inherited class for MELRANIX session. It holds all the
    ''' informations that need to be persisted throughout the MELRANIX application.
    ''' This is per user based (unlike Web application which is server based).
    ''' Thereore we can store any controls in session object.
    ''' </summary>
    Public Class MELRANIXSession

        Inherits AppSession

        ''' <summary>
        ''' A Const is copied into each assembly that reads it, so changing the value needs those
        ''' assemblies rebuilt.
        ''' </summary>
        Public Const APP_VERSION As String = "1.1.1"

        ' MELRANIX specific data
        Protected Friend m_CompCd As String
        Protected Friend m_CompName As String

        ''' <summary>
        ''' Initializes a new instance of the <see cref="MELRANIXSession" /> class.
        ''' </summary>
        Public Sub New(ByVal langId As String, ByVal clientIP As String, _
            ByVal clientHost As String, ByVal userRec As Object, _
            ByVal securityProfile As Hashtable, _
            ByVal menuPermissionList As ArrayList, _
            ByVal logonDttm As Date, ByVal isAdmin As Boolean, _
            ByVal expriringInDays As Integer, ByVal menuBuffer As Object, _
            ByVal pwdExpiring As Boolean, ByVal pwdExpired As Boolean, _
            ByVal compCd As String, ByVal compName As String)

            ' The base class takes all the logon data. This class adds only the company code and
            ' name.
            MyBase.New(langId, clientIP, clientHost, userRec, securityProfile, _
                menuPermissionList, logonDttm, isAdmin, expriringInDays, menuBuffer, _
                pwdExpiring, pwdExpired)

            ' Company code and name are stored as given, with no check for Nothing or empty.
            m_CompCd = compCd
            m_CompName = compName

        End Sub

        ''' <summary>
        ''' Both company properties are writable, so any holder of the session can change the
        ''' company after it is built.
        ''' </summary>
        Public Property CompCd() As String
            Get
                Return m_CompCd
            End Get
            Set(ByVal Value As String)
                m_CompCd = Value
            End Set
        End Property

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
