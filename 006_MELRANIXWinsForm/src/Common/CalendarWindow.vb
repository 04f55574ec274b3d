Imports System.Windows.Forms
Imports Infrastructure
Imports MELRANIX.WinsForm.Base

Namespace Common
''' <summary>
''' Date picker that hands the chosen date back to the parent through SearchResultReturnAction,
''' identified by the caller ID.
''' </summary>
Public Class CalendarWindow
    Inherits BaseForm

#Region " Constructor and Destructor "

    Dim m_IsDateInit As Boolean = False
    Public Sub New(ByVal session As MELRANIXSession, ByVal parentForm As ISearchListParent, ByVal callerID As String)
        MyBase.New(session)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        ' Assume calling form is ISearchListParent, and dropdown
        m_ParentForm = parentForm
        m_CallerID = callerID
    End Sub

#End Region

#Region " Methods " 

    Private m_InitDate As Date
    Private m_SelectedDate As Date
    Private Sub CalendarWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
        Me.Text = m_CommonLabel.GetString("LblCalander")
        ' Sizes the window to fit the calendar exactly.
        Me.ClientSize = Me.MCrCalendar.Size
    End Sub

    Private Sub Init()
        If Me.m_IsDateInit = True Then
            MCrCalendar.SetDate(m_InitDate)
        Else
            MCrCalendar.SetDate(Date.Today)
            m_InitDate = Date.Today
        End If
        ' GetDate returns the starting date even if the user never touches the calendar.
        m_SelectedDate = m_InitDate
    End Sub

    ''' <summary>
    ''' Must be called before the form loads to take effect; an unparseable value leaves the
    ''' previous start date and flag unchanged.
    ''' </summary>
    Public Sub SetDate(ByVal value As String)
        If Formatter.ParseDateObj(value) IsNot Nothing Then
            m_InitDate = CDate(Formatter.ParseDateObj(value))
            m_IsDateInit = True
        End If
    End Sub

    Protected m_ParentForm As ISearchListParent
    Protected m_CallerID As String
    Private Sub MCrCalendar_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MCrCalendar.DateSelected
        ' Stored before the callback so GetDate already returns the chosen date if the parent asks
        ' during it. MaxSelectionCount is 1, so Start is the only date.
        m_SelectedDate = e.Start
        m_ParentForm.SearchResultReturnAction(Me, m_CallerID)
        Me.Close()
    End Sub

    Private Sub MCrCalendar_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MCrCalendar.DateChanged
        ' Also tracks dates reached by browsing or the keyboard without a final selection.
        m_SelectedDate = e.Start
    End Sub

    Public Function GetDate() As String
        ' Formats via the current culture's short date before Formatter converts it for display.
        Return Formatter.ToDispDate(m_SelectedDate.ToShortDateString)
    End Function

#End Region
End Class
End Namespace
