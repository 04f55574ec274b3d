Imports MELRANIX.WinsForm.Common.License
Imports Infrastructure.Resource
Imports MELRANIX.WinsForm.Base

Namespace Common
''' <summary>
''' About box that fills its captions from m_CommonLabel and its version, serial and activation
''' details from the licence registration info.
''' </summary>
Public Class AboutForm
    Inherits BaseForm

    Public Sub New(ByVal session As MELRANIXSession)
        MyBase.New(session)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Protected Overrides Sub InitLabels()
        Dim regInfo As New LicenseRegInfo
        regInfo = LicenseManager.GetRegInfo

        Me.Text = m_CommonLabel.GetString("LblAbout")
        Me.LblSystemName.Text = m_CommonLabel.GetString("LblSystemName")

        Me.LblVersion.Text = m_CommonLabel.GetString("LblSystemVersion") + regInfo.Version
        Me.LblActivationCode.Text = m_CommonLabel.GetString("LblActivationCode") + ": " + regInfo.EncryptedActivationCode
        Me.LblCopyRight.Text = m_CommonLabel.GetString("LblCopyright")
        Me.TxtInfo.Text = m_CommonLabel.GetString("LblLicense")
        ' A blank live serial falls back to the encrypted serial, so the serial caption is never
        ' left without a value.
        If regInfo.LiveSN.ToString.Trim.Length > 0 Then
            Me.LblSN.Text = m_CommonLabel.GetString("LblSN") + ": " + regInfo.LiveSN
        Else
            Me.LblSN.Text = m_CommonLabel.GetString("LblSN") + ": " + regInfo.EncryptedSN
        End If
        CmdClose.Text = m_CommonLabel.GetString("LblClose")
    End Sub

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

    Private Sub Lnkwww_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Lnkwww.LinkClicked
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim browserProcess As New System.Diagnostics.Process
            ' The browser target comes from the registry config entry, not from Lnkwww's text, so
            ' changing the label text does not change where the link goes.
            browserProcess.StartInfo.FileName = ConfigManager.GetRegConfig("Pop Right Web Link")
            ' Shell execute lets Windows open the URL with its default handler instead of treating
            ' it as an executable path.
            browserProcess.StartInfo.UseShellExecute = True
            browserProcess.Start()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' The cursor is reset here too, so a failed launch does not leave the wait cursor
            ' showing.
            Me.Cursor = Cursors.Default
            Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

    Private Sub AboutForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read-only lets the licence text be scrolled and copied but not edited.
        TxtInfo.ReadOnly = True
    End Sub
End Class
End Namespace
