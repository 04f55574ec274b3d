Imports Infrastructure

Namespace Common
    ''' <summary>
    ''' The program's start. It builds the session (the licence check runs on it as the base form
    ''' is built), stays alive hidden as the application's main form, and shows the licence form
    ''' while the copy is neither live, sponsor nor trial; otherwise, or after a successful
    ''' licence form, the main window. Closing it ends the program.
    ''' </summary>
    Public Class DispatcherForm
        Inherits Base.BaseForm

        <STAThread()> _
        Public Shared Sub Main()
            System.Windows.Forms.Application.Run(New DispatcherForm)
        End Sub

        Public Sub New()
            MyBase.New(NewSession())
            Me.Name = "DispatcherForm"
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            Me.ShowInTaskbar = False
            Me.Size = New System.Drawing.Size(1, 1)
            Me.StartPosition = FormStartPosition.Manual
        End Sub

        ''' <summary>
        ''' A session in the interface language stored in the registry (en-US when none is).
        ''' </summary>
        Private Shared Function NewSession() As MELRANIXSession
            Dim langCode As String = Formatter.ReplaceNullString(Resource.ConfigManager.GetRegConfig("Lang Code"))
            If String.Compare(langCode, "") = 0 Then
                langCode = "en-US"
            End If
            Return New MELRANIXSession(langCode, "", "", "", Nothing, Nothing, DateTime.Now, True, 0, "", False, False, Nothing, Nothing)
        End Function

        Private Sub DispatcherForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' The first page is opened once the message loop runs, and this form hides.
            Me.BeginInvoke(New MethodInvoker(AddressOf ShowFirstPage))
        End Sub

        Private Sub ShowFirstPage()
            Me.Hide()
            If MELRANIXSession.IsLiveVersion OrElse MELRANIXSession.IsSponsorVersion OrElse MELRANIXSession.IsTrailVersion Then
                GoNextPage("LicenseInfoForm")
            Else
                Dim frmLicenseInfo As New Main.LicenseInfoForm(Me, MELRANIXSession)
                frmLicenseInfo.Show()
            End If
        End Sub

        ''' <summary>
        ''' Called by the page that is done: after the licence form comes the main window.
        ''' </summary>
        Public Sub GoNextPage(ByVal pageName As String)
            If String.Compare(pageName, "LicenseInfoForm") = 0 Then
                Dim frmMain As New Main.MainForm(Me, MELRANIXSession)
                frmMain.Show()
            End If
        End Sub
    End Class
End Namespace
