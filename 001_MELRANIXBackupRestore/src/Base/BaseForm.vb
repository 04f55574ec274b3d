Imports Infrastructure
Imports Infrastructure.Resource
Imports MELRANIX.BackupRestore.Common

Namespace Base
    ''' <summary>
    ''' This is the base class for all the forms. It implements some common
    ''' behaviors.
    ''' </summary>
    Public Class BaseForm

        ''' <summary>
        ''' This stays Nothing until Load runs.
        ''' </summary>
        Protected m_CommonLabel As System.Resources.ResourceManager
        Protected m_MELRANIXSession As MELRANIXSession

        ' MELRANIX specific variable.
        Protected m_IsTrailVersion As Boolean
        Protected m_IsLiveVersion As Boolean
        Protected m_IsSponsorVersion As Boolean

        ' MELRANIX trigger key (currently is return key)
        Public Const TRIGGER_ACTION_KEY As Char = ControlChars.Cr

        Public ReadOnly Property MELRANIXSession() As MELRANIXSession
            Get
                Return m_MELRANIXSession
            End Get
        End Property

        Public ReadOnly Property IsTrailVerson() As Boolean
            Get
                Return m_IsTrailVersion
            End Get
        End Property

        Public ReadOnly Property IsLiveVerson() As Boolean
            Get
                Return m_IsLiveVersion
            End Get
        End Property

        Public ReadOnly Property IsSponsorVerson() As Boolean
            Get
                Return m_IsSponsorVersion
            End Get
        End Property

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

        End Sub

        Public Sub New(ByVal session As MELRANIXSession)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            m_MELRANIXSession = session
        End Sub

        Private m_NextTabIndex As Integer

        ''' <summary>
        ''' Initiall tasks: 
        '''  - set screen culture
        '''  - set screen labels
        '''  - set form tabindex
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Private Sub BaseForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim CompCd As String, CompName As String
            ' The language code comes from the registry value "Lang Code". A missing or empty
            ' value falls back to "en-US".
            Dim LangID As String = Formatter.ReplaceNullString( _
                ConfigManager.GetRegConfig("Lang Code"))

            If LangID = "" Then
                LangID = "en-US"
            End If
            If m_MELRANIXSession Is Nothing Then
                m_MELRANIXSession = New MELRANIXSession(LangID, "", "", "", Nothing, Nothing, Nothing, True, 0, "", False, False, CompCd, CompName)
            End If

            Console.WriteLine(Me.MELRANIXSession.LangID)
            m_CommonLabel = New System.Resources.ResourceManager( _
                "MELRANIX.BackupRestore.CommonLabel", GetType(BaseForm).Assembly)

            ' Set the UI culture
            System.Threading.Thread.CurrentThread.CurrentUICulture = _
                New System.Globalization.CultureInfo(LangID)

            ' The UI culture is set before InitLabels, so overrides read labels in the registry
            ' language. An unknown code throws when the CultureInfo is created, and Load stops
            ' before this line.
            Me.InitLabels()

            ' Set the tab index
            ResetTabIndex()
            ' Numbering starts at 0 and follows call order. For example, two controls set in
            ' SetBeginTabIndex get 0 and 1, and the first control set in InitTabIndexes gets 2.
            SetBeginTabIndex()
            InitTabIndexes()
            SetEndTabIndex()
        End Sub

        ''' <summary>
        ''' These hooks are empty here. Derived forms override the ones they need.
        ''' </summary>
        Protected Overridable Sub InitLabels()
        End Sub

        Protected Overridable Sub InitTabIndexes()
        End Sub

        Protected Sub ResetTabIndex()
            m_NextTabIndex = 0
        End Sub

        ''' <summary>
        ''' Each call takes the next number. Setting the same control twice keeps the later index
        ''' and leaves a gap.
        ''' </summary>
        Protected Sub SetTabIndex(ByVal cntrl As Control)
            cntrl.TabIndex = m_NextTabIndex
            m_NextTabIndex = m_NextTabIndex + 1
        End Sub

        Protected Overridable Sub SetBeginTabIndex()
        End Sub

        Protected Overridable Sub SetEndTabIndex()
        End Sub

    End Class
End Namespace
