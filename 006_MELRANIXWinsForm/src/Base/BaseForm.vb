Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Message
Imports Infrastructure
Namespace Base
    Partial Public Class BaseForm

        Protected m_CommonLabel As System.Resources.ResourceManager
        Protected m_MELRANIXSession As MELRANIXSession

#Region "Properties"
        ''' <summary>
        ''' Reads the session field directly; the version properties below need a session, which
        ''' exists only after construction with one or after Load.
        ''' </summary>
        Public ReadOnly Property MELRANIXSession() As MELRANIXSession
            Get
                Return m_MELRANIXSession
            End Get
        End Property
        Public ReadOnly Property IsTrailVerson() As Boolean
            Get
                Return m_MELRANIXSession.IsTrailVersion
            End Get
        End Property
        Public ReadOnly Property IsLiveVerson() As Boolean
            Get
                Return m_MELRANIXSession.IsLiveVersion
            End Get
        End Property
        Public ReadOnly Property IsSponsorVerson() As Boolean
            Get
                Return m_MELRANIXSession.IsSponsorVersion
            End Get
        End Property
#End Region

        Public Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
        End Sub

        Public Sub New(ByVal session As MELRANIXSession)
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            m_MELRANIXSession = session
            ' The licence check runs once per session, and marking it validated lets later forms
            ' that share the session skip it. Sponsor is tested first, live only if not sponsor,
            ' and trial only if neither, so at most one flag is true.
            If Not MELRANIXSession.IsValidated Then
                m_MELRANIXSession.IsLiveVersion = False
                m_MELRANIXSession.IsSponsorVersion = False
                m_MELRANIXSession.IsTrailVersion = False
                m_MELRANIXSession.IsSponsorVersion = License.LicenseManager.IsSponsorVersion()
                If Not m_MELRANIXSession.IsSponsorVersion Then
                    m_MELRANIXSession.IsLiveVersion = License.LicenseManager.IsLiveVersion()
                    If Not m_MELRANIXSession.IsLiveVersion Then
                        m_MELRANIXSession.IsTrailVersion = License.LicenseManager.IsTrialVersion()
                    End If
                End If
                MELRANIXSession.IsValidated = True
            End If
        End Sub

        'This trigger key can be used in all areas
        Public Const TRIGGER_ACTION_KEY As Char = ControlChars.Cr

        ' Used to adjust the tab index  in order to optimize performance
        Private m_NextTabIndex As Int32

        Private Sub BaseForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim langCode As String = Formatter.ReplaceNullString(Resource.ConfigManager.GetRegConfig("Lang Code"))
            ' An empty language code falls back to en-US.
            If String.Compare(langCode, "") = 0 Then
                langCode = "en-US"
            End If

            If m_MELRANIXSession Is Nothing Then
                ' Only forms built without a session get this default one, which carries the
                ' chosen language.
                m_MELRANIXSession = New MELRANIXSession(langCode, "", "", "", Nothing, Nothing, DateTime.MinValue, True, 0, "", False, False, Nothing, Nothing)
            End If
            Console.WriteLine(MELRANIXSession.LangID)
            m_CommonLabel = New System.Resources.ResourceManager("MELRANIX.WinsForm.CommonLabel", GetType(BaseForm).Assembly)
            ' Set before InitLabels so subclass resource lookups use the configured language.
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(langCode)

            InitLabels()
            ' Numbering must restart at 0 on every load before any subclass assigns indexes.
            ResetTabIndex()
            SetBeginTabIndex()
            InitTabIndexes()
            SetEndTabIndex()
        End Sub

        ' Sub classes overide this
        Protected Overridable Sub InitLabels()

        End Sub

        ' This method is implemented to optimize tab order. 
        ' Subclasses overide this
        Protected Overridable Sub InitTabIndexes()
        End Sub

        ' Resest next tab index

        Protected Sub ResetTabIndex()
            m_NextTabIndex = 0
        End Sub

        ' Sets the current tab index and prepares the next tab index

        Protected Sub SetTabIndex(ByVal cntrl As Control)
            ' Three calls in a row give tab indexes 0, 1 and 2.
            cntrl.TabIndex = m_NextTabIndex
            m_NextTabIndex = m_NextTabIndex + 1
        End Sub

        Protected Overridable Sub SetBeginTabIndex()
        End Sub

        Protected Overridable Sub SetEndTabIndex()
        End Sub

    End Class
End Namespace
