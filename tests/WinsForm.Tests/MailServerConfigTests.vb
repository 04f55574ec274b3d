Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Resources
Imports MELRANIX.App.MailServerConfig.Handler
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Main
Imports Xunit

''' <summary>
''' The mail server configuration screen, opened from the main window's menus and toolbar.
''' </summary>
Public Class MailServerConfigTests
    Private Shared ReadOnly MessageText As New ResourceManager("MELRANIX.WinsForm.Message", GetType(MainForm).Assembly)

    ''' <summary>The main window over a fresh database.</summary>
    Private Shared Function OpenMainWindow() As MainForm
        File.Delete(Path.Combine(TestHost.Root, "PR-MMM.dbm"))
        Return MainProgramTests.OpenMainWindow()
    End Function

    ''' <summary>
    ''' Runs open (which shows the screen modally), does work on the screen once it shows, then
    ''' closes it if work left it open. Message boxes are answered OK; their texts are returned.
    ''' </summary>
    Private Shared Function OnScreen(ByVal open As Action, ByVal work As Action(Of Form)) As String
        Return Answering(DialogResult.OK, Sub() Driving(open, Dialog("MailServerConfig", Sub(screen)
                    Try
                        work(screen)
                    Finally
                        If Not screen.IsDisposed Then screen.Close()
                    End Try
                End Sub)), GetType(MailServerConfig))
    End Function

    Private Shared Sub Click(ByVal screen As Form, ByVal name As String)
        Part(Of Button)(screen, name).PerformClick()
    End Sub

    Private Shared Sub Type(ByVal screen As Form, ByVal name As String, ByVal text As String)
        Part(Of TextBox)(screen, name).Text = text
    End Sub

    <Fact>
    Public Sub SettingsSavedFromTheMenusComeBackOnTheScreenAndToTheHandler()
        Dim main As MainForm = OpenMainWindow()
        Try
            ' POP3 Management opens tab 1; OK saves all three tabs.
            OnScreen(Sub() Part(Of MenuItem)(main, "MenuPOP3Management").PerformClick(),
                     Sub(screen)
                         Assert.Equal(Infrastructure.InfConstant.TAB_CMD_IDX_POP3, Part(Of TabControl)(screen, "TabMailServerConfig").SelectedIndex)
                         Assert.False(Part(Of GroupBox)(screen, "GbxBouncePOP3").Enabled)
                         Type(screen, "TxtSmtpAddress", "smtp.test")
                         Part(Of RadioButton)(screen, "RdoNeedBounceHandling").Checked = True
                         Assert.True(Part(Of GroupBox)(screen, "GbxBouncePOP3").Enabled)
                         Type(screen, "TxtBounceEmailAddress", "bounce@mail.test")
                         Type(screen, "TxtReplyToAddress", "me@mail.test")
                         Type(screen, "TxtBouncePOP3Address", "pop.test")
                         Type(screen, "TxtBouncePOP3AccName", "bounce")
                         Type(screen, "TxtBouncePOP3Pwd", "secret")
                         Part(Of NumericUpDown)(screen, "NudBouncePOP3PortNo").Value = 1110
                         Part(Of CheckBox)(screen, "ChkHardBounceSSl").Checked = True
                         Part(Of RadioButton)(screen, "RdoRequestOptOut").Checked = True
                         Type(screen, "TxtOptOutEmailAddress", "optout@mail.test")
                         Type(screen, "TxtOptOutPOP3Address", "pop2.test")
                         Type(screen, "TxtOptOutPOP3AccName", "optout")
                         Click(screen, "CmdOK")
                         Assert.True(screen.IsDisposed OrElse Not screen.Visible)
                     End Sub)

            ' Configure Mail Server opens tab 0 with the saved values; Cancel keeps the row.
            OnScreen(Sub() Part(Of MenuItem)(main, "MenuSMTPConfigure").PerformClick(),
                     Sub(screen)
                         Assert.Equal(Infrastructure.InfConstant.TAB_CMD_IDX_SMTP, Part(Of TabControl)(screen, "TabMailServerConfig").SelectedIndex)
                         Assert.Equal("smtp.test", Part(Of TextBox)(screen, "TxtSmtpAddress").Text)
                         Assert.True(Part(Of RadioButton)(screen, "RdoNeedBounceHandling").Checked)
                         Assert.Equal("bounce@mail.test", Part(Of TextBox)(screen, "TxtBounceEmailAddress").Text)
                         Assert.Equal(1110D, Part(Of NumericUpDown)(screen, "NudBouncePOP3PortNo").Value)
                         Assert.True(Part(Of GroupBox)(screen, "GbxOptOutPOP3Info").Enabled)
                         Type(screen, "TxtSmtpAddress", "other.test")
                         Click(screen, "CmdCancel")
                     End Sub)
        Finally
            main.Dispose()
        End Try

        Dim handler As New MailServerConfigHandler(MainProgramTests.NewSession())
        Try
            Dim requested As Boolean, host, user, password, ssl, port As String, portNo As Short
            Assert.True(handler.GetBouncePOP3Config("SMTP", requested, host, user, password, portNo, ssl))
            Assert.Equal({"True", "pop.test", "bounce", "secret", "1110", "1"}, {requested.ToString, host, user, password, portNo.ToString, ssl})
            Assert.True(handler.GetOptOutPOP3Config("SMTP", requested, host, user, password, portNo, ssl))
            Assert.Equal({"True", "pop2.test", "optout", "110", "0"}, {requested.ToString, host, user, portNo.ToString, ssl})
            handler.GetSMTPIncomingServerConfig("SMTP", host, port, user, password)
            Assert.Equal("smtp.test", host)
        Finally
            handler.Remove()
        End Try
    End Sub

    <Fact>
    Public Sub AnEmptyRequiredFieldIsRefusedWithItsMessage()
        Dim main As MainForm = OpenMainWindow()
        Try
            ' Toolbar button 15 (Configuration).
            Dim functionCmd As MethodInfo = GetType(MainForm).GetMethod("FunctionCmd", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim shown As String = OnScreen(Sub() functionCmd.Invoke(main, New Object() {Infrastructure.InfConstant.TB_CMD_IDX_CONFIGURATION}),
                     Sub(screen)
                         Type(screen, "TxtSendFromAddress", "me@mail.test")
                         Part(Of CheckBox)(screen, "ChkNeedAuth").Checked = True
                         Assert.True(Part(Of TextBox)(screen, "TxtAccName").Enabled)
                         Click(screen, "CmdApply")
                         Assert.True(screen.Visible)
                     End Sub)
            Dim label As String = "Account Name"
            Assert.Contains(String.Format(MessageText.GetString("MSG0001", CultureInfo.GetCultureInfo("en-US")), label), shown)
        Finally
            main.Dispose()
        End Try
        Dim handler As New MailServerConfigHandler(MainProgramTests.NewSession())
        Try
            Dim senderName As String = Nothing, sendFrom As String = Nothing
            handler.GetNoBounceEmailConfig("SMTP", senderName, sendFrom)
            Assert.Equal("", sendFrom)
        Finally
            handler.Remove()
        End Try
    End Sub

    ''' <summary>A POP3 server on 127.0.0.1 that greets, takes any login and holds no mail.</summary>
    Private Shared Function StartPop3Server() As TcpListener
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim serve As New Threading.Thread(
            Sub()
                Try
                    Do
                        Using client As TcpClient = listener.AcceptTcpClient()
                            Dim reader As New StreamReader(client.GetStream())
                            Dim writer As New StreamWriter(client.GetStream()) With {.NewLine = vbCrLf, .AutoFlush = True}
                            writer.WriteLine("+OK ready")
                            Dim line As String = reader.ReadLine()
                            While line IsNot Nothing
                                writer.WriteLine(If(line.StartsWith("CAPA"), "-ERR", "+OK 0 0"))
                                If line.StartsWith("QUIT") Then Exit While
                                line = reader.ReadLine()
                            End While
                        End Using
                    Loop
                Catch ex As Exception
                    ' The listener was stopped.
                End Try
            End Sub) With {.IsBackground = True}
        serve.Start()
        Return listener
    End Function

    <Fact>
    Public Sub TestConnectionReachesThePOP3ServerAndReportsAClosedPort()
        Dim server As TcpListener = StartPop3Server()
        Dim closed As New TcpListener(IPAddress.Loopback, 0)
        closed.Start()
        Dim closedPort As Integer = CType(closed.LocalEndpoint, IPEndPoint).Port
        closed.Stop()
        Dim main As MainForm = OpenMainWindow()
        Try
            Dim shown As String = OnScreen(Sub() Part(Of MenuItem)(main, "MenuOptOutSetting").PerformClick(),
                     Sub(screen)
                         Assert.Equal(Infrastructure.InfConstant.TAB_CMD_IDX_OPTOUT, Part(Of TabControl)(screen, "TabMailServerConfig").SelectedIndex)
                         Part(Of RadioButton)(screen, "RdoRequestOptOut").Checked = True
                         Type(screen, "TxtOptOutPOP3Address", "127.0.0.1")
                         Type(screen, "TxtOptOutPOP3AccName", "optout")
                         Type(screen, "TxtOptOutPOP3Pwd", "optout")
                         Part(Of NumericUpDown)(screen, "NudOptOutPOP3PortNo").Value = CType(server.LocalEndpoint, IPEndPoint).Port
                         Click(screen, "CmdDetectOptOutPOP3")
                         Part(Of NumericUpDown)(screen, "NudOptOutPOP3PortNo").Value = closedPort
                         Click(screen, "CmdDetectOptOutPOP3")
                     End Sub)
            Assert.Contains(String.Format(MessageText.GetString("InfoConnectionSuccess", CultureInfo.GetCultureInfo("en-US")), "127.0.0.1:" & CType(server.LocalEndpoint, IPEndPoint).Port), shown)
            Assert.Contains(String.Format(MessageText.GetString("ErrorConnectionFail", CultureInfo.GetCultureInfo("en-US")), "127.0.0.1:" & closedPort, ""), shown)
        Finally
            main.Dispose()
            server.Stop()
        End Try
    End Sub
End Class
