Namespace Common
Partial Class CalendarWindow

#Region "Windows Form Designer generated Code"

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents MCrCalendar As System.Windows.Forms.MonthCalendar

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MCrCalendar = New System.Windows.Forms.MonthCalendar
        Me.SuspendLayout()
        '
        'MCrCalendar
        '
        Me.MCrCalendar.Location = New System.Drawing.Point(0, 0)
        Me.MCrCalendar.MaxSelectionCount = 1
        Me.MCrCalendar.Name = "MCrCalendar"
        Me.MCrCalendar.TabIndex = 0
        '
        'CalendarWindow
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.ClientSize = New System.Drawing.Size(272, 182)
        Me.Controls.Add(Me.MCrCalendar)
        Me.MaximizeBox = False
        Me.Name = "CalendarWindow"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CalendarWin"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
