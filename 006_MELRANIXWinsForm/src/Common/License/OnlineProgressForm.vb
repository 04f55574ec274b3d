Namespace Common.License
    ''' <summary>
    ''' The small window that LicenseManager shows while it waits for the online validation
    ''' service, and closes when the answer (or the failure) is in.
    ''' </summary>
    Public Class OnlineProgressForm
        Inherits System.Windows.Forms.Form

        Friend WithEvents LblLoading As System.Windows.Forms.Label
        Friend WithEvents PrgWait As System.Windows.Forms.ProgressBar

        Public Sub New()
            MyBase.New()
            Dim rm As New System.Resources.ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(OnlineProgressForm).Assembly)
            LblLoading = New System.Windows.Forms.Label
            PrgWait = New System.Windows.Forms.ProgressBar
            LblLoading.Location = New System.Drawing.Point(12, 12)
            LblLoading.Size = New System.Drawing.Size(276, 20)
            LblLoading.Text = rm.GetString("Loading")
            PrgWait.Location = New System.Drawing.Point(12, 40)
            PrgWait.Size = New System.Drawing.Size(276, 18)
            PrgWait.Style = ProgressBarStyle.Marquee
            Me.ClientSize = New System.Drawing.Size(300, 72)
            Me.Controls.Add(LblLoading)
            Me.Controls.Add(PrgWait)
            Me.ControlBox = False
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.TopMost = True
            Me.Text = rm.GetString("LblSubscriptionOnlineValidation")
        End Sub
    End Class
End Namespace
