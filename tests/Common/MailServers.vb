Imports System.Diagnostics
Imports System.IO

''' <summary>
''' The stand-in SMTP and POP3 servers (stubs/mail/mail.sh) in a temp folder, on the script's default
''' ports or on the ports given, stopped after the tests.
''' </summary>
Public Class MailServers
    Implements IDisposable
    Public ReadOnly SmtpPort, Pop3Port, Pop3sPort As Integer
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "melranix-mail-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Me.New(10025, 11110, 995)
    End Sub

    Protected Sub New(ByVal smtp As Integer, ByVal pop3 As Integer, ByVal pop3s As Integer)
        SmtpPort = smtp : Pop3Port = pop3 : Pop3sPort = pop3s
        Run("start")
    End Sub

    ''' <summary>Puts a message into a mailbox (optout, bounce) through the SMTP stand-in.</summary>
    Public Sub Deliver(ByVal mailbox As String, ByVal from As String, ByVal subject As String, ByVal body As String)
        Using client As New System.Net.Mail.SmtpClient("127.0.0.1", SmtpPort)
            client.Send(from, mailbox & "@localhost", subject, body)
        End Using
    End Sub

    ''' <summary>The files of the messages in the mailbox (any other recipient's mail lands in melranix).</summary>
    Public Function Messages(ByVal mailbox As String) As String()
        Return Directory.GetFiles(Path.Combine(Folder, "mail", mailbox, "new")).Concat(Directory.GetFiles(Path.Combine(Folder, "mail", mailbox, "cur"))).ToArray()
    End Function

    Public Sub Clear(ByVal ParamArray mailboxes() As String)
        For Each mailbox As String In mailboxes
            For Each message As String In Messages(mailbox)
                File.Delete(message)
            Next
        Next
    End Sub

    Private Sub Run(ByVal action As String)
        Dim script As String = Path.Combine(Path.GetDirectoryName(GetType(MailServers).Assembly.Location), "..", "..", "stubs", "mail", "mail.sh")
        Dim info As New ProcessStartInfo("bash", String.Format("""{0}"" {1} ""{2}""", script, action, Folder)) With {.UseShellExecute = False}
        info.EnvironmentVariables("SMTP_PORT") = SmtpPort.ToString()
        info.EnvironmentVariables("POP3_PORT") = Pop3Port.ToString()
        info.EnvironmentVariables("POP3S_PORT") = Pop3sPort.ToString()
        Using p As Process = Process.Start(info)
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception("mail.sh " & action & " failed")
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Run("stop")
        Directory.Delete(Folder, True)
    End Sub
End Class
