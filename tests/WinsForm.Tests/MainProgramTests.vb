Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Resources
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Main
Imports Xunit

''' <summary>
''' The program's start and main window, driven through its own forms.
''' </summary>
Public Class MainProgramTests
    Private Shared ReadOnly MainLabel As New ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MainForm).Assembly)
    Private Shared ReadOnly MenuLabel As New ResourceManager("MELRANIX.WinsForm.MenuLabel", GetType(MainForm).Assembly)
    Private Shared ReadOnly MessageText As New ResourceManager("MELRANIX.WinsForm.Message", GetType(MainForm).Assembly)

    Friend Shared Function NewSession() As MELRANIXSession
        Return New MELRANIXSession("en-US", "", "", "", Nothing, Nothing, Date.Now, True, 0, "", False, False, Nothing, Nothing)
    End Function

    ''' <summary>The main window as the dispatcher opens it (with a new session unless one is given); no message box may come up.</summary>
    Friend Shared Function OpenMainWindow(Optional ByVal session As MELRANIXSession = Nothing) As MainForm
        Dim root As String = TestHost.Root
        Dim main As New MainForm(New DispatcherForm, If(session, NewSession()))
        Assert.Equal("", Answering(DialogResult.OK, Sub() main.Show()))
        Return main
    End Function

    ''' <summary>Leaves through File, Exit, answering Yes.</summary>
    Friend Shared Sub ExitProgram(ByVal main As MainForm)
        Answering(DialogResult.Yes, Sub() Part(Of MenuItem)(main, "MenuExit").PerformClick())
        WaitFor(Function() main.IsDisposed)
    End Sub

    ''' <summary>Clicks the main window's toolbar button of that index.</summary>
    Friend Shared Sub ClickToolbar(ByVal main As MainForm, ByVal index As Integer)
        Dim toolbar As ToolBar = Part(Of ToolBar)(main, "ToolBar1")
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(toolbar, New Object() {New ToolBarButtonClickEventArgs(toolbar.Buttons(index))})
    End Sub

    <Fact>
    Public Sub LicenceFormGatesTheStartAndTheRefusalKeepsIt()
        Dim root As String = TestHost.Root
        Dim here As String = Path.GetDirectoryName(GetType(MainProgramTests).Assembly.Location)
        Dim server As Process = Process.Start(New ProcessStartInfo("python3", "license_server.py 8732") With {.UseShellExecute = False, .WorkingDirectory = here})
        ' Under Mono the web-service call installs the web configuration system, which hides the
        ' appSettings from the tests that run after this one: the test puts the first one back.
        Dim configSystem As FieldInfo = GetType(ConfigurationManager).GetField("configSystem", BindingFlags.Static Or BindingFlags.NonPublic)
        Dim appConfigSystem As Object = configSystem.GetValue(Nothing)
        Try
            WaitFor(Function()
                        Try
                            Using client As New TcpClient("127.0.0.1", 8732)
                                Return True
                            End Using
                        Catch ex As SocketException
                            Return False
                        End Try
                    End Function)
            ' The main window keeps its language in the registry: the key is there, with nothing registered.
            Infrastructure.Resource.ConfigManager.SetRegConfig("Lang Code", "en-US")
            Dim dispatcher As New DispatcherForm
            dispatcher.Show()
            WaitFor(Function() OpenForm("LicenseInfoForm") IsNot Nothing)
            Dim licence As Form = OpenForm("LicenseInfoForm")
            Assert.NotNull(licence)
            Dim version As Label = Part(Of Label)(licence, "LblVersionType")
            Assert.False(version.Visible AndAlso version.Text.Contains("{0}"), version.Text)
            Part(Of TextBox)(licence, "TxtLiveSN").Text = "SN-0001"
            Part(Of TextBox)(licence, "TxtRegistrationName").Text = "Tester"
            Part(Of TextBox)(licence, "TxtContactEmail").Text = "tester@example.com"
            Part(Of TextBox)(licence, "TxtActivationCode").Text = "0123456789ABCDEF"
            ' Request Activation Code opens the request page with the desktop's opener.
            Assert.StartsWith("http://127.0.0.1:8732/OnlineValidation/GenActivationCode.aspx?sn=SN-0001&", Opened(Sub() Assert.Equal("", Answering(DialogResult.OK, Sub() Part(Of Button)(licence, "CmdRequest").PerformClick()))))

            ' OK and Online validation both ask the licence server, which refuses.
            Assert.Contains("grants no licence", Answering(DialogResult.OK, Sub() Part(Of Button)(licence, "CmdOK").PerformClick()))
            Assert.Contains("grants no licence", Answering(DialogResult.OK, Sub() Part(Of Button)(licence, "CmdOnlineValidation").PerformClick()))
            Assert.Null(OpenForm("MainForm"))
            Assert.True(licence.Visible)

            ' Close quits the program.
            Part(Of Button)(licence, "CmdClose").PerformClick()
            WaitFor(Function() dispatcher.IsDisposed)
            Assert.True(dispatcher.IsDisposed)
        Finally
            server.Kill()
            configSystem.SetValue(Nothing, appConfigSystem)
        End Try
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithCaptionsFromTheResources()
        Dim main As MainForm = OpenMainWindow()
        Try
            Assert.Equal(MenuLabel.GetString("MenuExit", CultureInfo.GetCultureInfo("en-US")), Part(Of MenuItem)(main, "MenuExit").Text)
            Assert.Equal(MainLabel.GetString("CmdSendTest", CultureInfo.GetCultureInfo("en-US")), Part(Of Button)(main, "CmdSendTest").Text)
            Assert.Equal("0", Part(Of Label)(main, "LblTotRecipient").Text)
            Assert.Equal(35, Part(Of Object)(main, "dgEmail").TableStyles(0).GridColumnStyles.Count)
        Finally
            ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub LanguageSwitchChangesTheMenuCaptions()
        Dim main As MainForm = OpenMainWindow()
        Try
            Part(Of MenuItem)(main, "MenuLangCHT").PerformClick()
            Assert.Equal(MenuLabel.GetString("MenuFile", CultureInfo.GetCultureInfo("zh-TW")), Part(Of MenuItem)(main, "MenuFile").Text)
            Part(Of MenuItem)(main, "MenuLangEN").PerformClick()
            Assert.Equal(MenuLabel.GetString("MenuFile", CultureInfo.GetCultureInfo("en-US")), Part(Of MenuItem)(main, "MenuFile").Text)
            Assert.NotEqual(MenuLabel.GetString("MenuFile", CultureInfo.GetCultureInfo("zh-TW")), Part(Of MenuItem)(main, "MenuFile").Text)
        Finally
            ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub HelpOpensTheHelpFileOfTheLanguage()
        Dim help As String = Path.Combine(TestHost.Root, "help.html")
        File.WriteAllText(help, "<html></html>")
        Infrastructure.Resource.ConfigManager.SetRegConfig("HELP_en-US", help)
        Dim main As MainForm = OpenMainWindow()
        Try
            Assert.Equal(help, Opened(Sub() Assert.Equal("", Answering(DialogResult.OK, Sub() Part(Of MenuItem)(main, "MenuHelpPage").PerformClick()))))
        Finally
            ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub ExitAnsweredNoKeepsTheWindow()
        Dim main As MainForm = OpenMainWindow()
        Try
            Dim shown As String = Answering(DialogResult.No, Sub() Part(Of MenuItem)(main, "MenuExit").PerformClick())
            Assert.Contains(MessageText.GetString("35", CultureInfo.GetCultureInfo("en-US")), shown)
            Assert.False(main.IsDisposed)
            Assert.True(main.Visible)
        Finally
            ExitProgram(main)
        End Try
        Assert.True(main.IsDisposed)
    End Sub
End Class
