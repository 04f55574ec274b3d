Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports MELRANIX.BackupRestore.Main
Imports Xunit

''' <summary>
''' BackupRestoreForm driven through its own buttons over a fresh database from PR-MMM.sql. Every
''' message box the form opens is answered with its first button (Yes / OK) by a timer on the form's
''' thread, and its text is kept in m_Shown.
''' </summary>
Public Class BackupRestoreFormTests
    Implements IDisposable

    Private ReadOnly m_Root As String = TestHost.Root
    Private ReadOnly m_Shown As New List(Of String)
    Private ReadOnly m_Forms As New List(Of BackupRestoreForm)
    Private WithEvents m_Answer As New Timer With {.Interval = 50}
    Private m_Form As BackupRestoreForm

    Public Sub New()
        For Each f As String In Directory.GetFiles(m_Root, "PR-MMM.dbm*")
            File.Delete(f)
        Next
        For Each folder As String In {"Backup", "Temp"}
            If Directory.Exists(Path.Combine(m_Root, folder)) Then Directory.Delete(Path.Combine(m_Root, folder), True)
        Next
        m_Answer.Start()
        m_Form = OpenForm()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Answer.Stop()
        For Each f As BackupRestoreForm In m_Forms
            f.Dispose()
        Next
    End Sub

    Private Function OpenForm() As BackupRestoreForm
        Dim f As New BackupRestoreForm
        m_Forms.Add(f)
        f.Show()
        Return f
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles m_Answer.Tick
        For Each box As Form In Application.OpenForms.OfType(Of Form)().ToList()
            If box.GetType().Name = "MessageBoxForm" AndAlso box.DialogResult = DialogResult.None Then
                m_Shown.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                box.Controls.OfType(Of Button)().First().PerformClick()
            End If
        Next
    End Sub

    Private Sub Click(ByVal button As String)
        CType(m_Form.Controls(button), Button).PerformClick()
    End Sub

    Private Function LabelText(ByVal form As BackupRestoreForm, ByVal label As String) As String
        Return form.Controls(label).Text
    End Function

    Private Function BackupFile(ByVal name As String) As String
        Return Path.Combine(m_Root, "Backup", name)
    End Function

    ' Backup names have one-second resolution.
    Private Shared Sub WaitNextSecond()
        Dim s As Integer = Date.Now.Second
        Do While Date.Now.Second = s
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Private Function Backup() As String
        WaitNextSecond()
        Click("CmdBackup")
        Return LabelText(m_Form, "LblShowBackupName")
    End Function

    <Fact>
    Public Sub Backup_MakesTheBakAndItsRow_AndShowsItAsTheNewest()
        Assert.Equal("", LabelText(m_Form, "LblShowBackupName"))
        Assert.NotEqual("", LabelText(m_Form, "LblShowDBSize"))

        Dim name As String = Backup()

        Assert.Matches("^\d{14}\.bak$", name)
        Assert.True(File.Exists(BackupFile(name)))
        Assert.NotEqual("", LabelText(m_Form, "LblShowCreatedTime"))
        Assert.Contains("The database has been backed up.", m_Shown)
        ' The row is in the database: a new form reads it as the newest backup.
        Assert.Equal(name, LabelText(OpenForm(), "LblShowBackupName"))
    End Sub

    <Fact>
    Public Sub SixthBackup_RemovesTheOldest()
        Directory.CreateDirectory(Path.Combine(m_Root, "Backup"))
        For i As Integer = 1 To 5
            File.WriteAllText(BackupFile("2000010100000" & i & ".bak"), "")
        Next

        Dim name As String = Backup()

        Assert.Equal(5, Directory.GetFiles(Path.Combine(m_Root, "Backup"), "*.bak").Length)
        Assert.False(File.Exists(BackupFile("20000101000001.bak")))
        Assert.True(File.Exists(BackupFile(name)))
    End Sub

    <Fact>
    Public Sub Restore_BringsBackTheContentOfTheNewestBackup()
        Dim first As String = Backup()
        ' The second backup's file holds the first backup's row, not its own.
        Dim second As String = Backup()
        Assert.NotEqual(first, second)

        Click("CmdRestore")

        Assert.Contains("The database has been restored from the newest backup.", m_Shown)
        Assert.Equal(first, LabelText(m_Form, "LblShowBackupName"))
        Assert.False(File.Exists(BackupFile(second)))
        Assert.False(File.Exists(Path.Combine(m_Root, "Temp", "PR-MMM.dbm")))
    End Sub

    <Fact>
    Public Sub Compact_KeepsTheData()
        Dim name As String = Backup()

        Click("CmdCompact")

        Assert.Contains("The database has been compacted.", m_Shown)
        Assert.False(File.Exists(Path.Combine(m_Root, "Temp", "Compact.dbm")))
        Assert.Equal(name, LabelText(OpenForm(), "LblShowBackupName"))
    End Sub

    <Fact>
    Public Sub Restore_WithNoBackupRecorded_ShowsItsMessage()
        Click("CmdRestore")

        Assert.Contains("No backup has been recorded.", m_Shown)
        Assert.DoesNotContain("The database has been restored from the newest backup.", m_Shown)
    End Sub

    <Fact>
    Public Sub Restore_OfADatabaseThatCannotBeRead_ShowsTheError()
        File.WriteAllText(Path.Combine(m_Root, "PR-MMM.dbm"), "not a database")

        Click("CmdRestore")

        Assert.Contains(m_Shown, Function(text) text.Contains("not a database"))
    End Sub
End Class
