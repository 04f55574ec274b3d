Namespace Common
Partial Class SelectPrinterForm
    Inherits MELRANIX.WinsForm.Base.BaseForm

    Private components As System.ComponentModel.IContainer

    Friend WithEvents LstPrinters As System.Windows.Forms.ListView
    Friend WithEvents CmdPrint As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
    Friend WithEvents GbxSelPrinter As System.Windows.Forms.GroupBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LstPrinters = New System.Windows.Forms.ListView
        Me.CmdPrint = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.GbxSelPrinter = New System.Windows.Forms.GroupBox
        Me.GbxSelPrinter.SuspendLayout()
        Me.SuspendLayout()
        '
        'LstPrinters
        '
        Me.LstPrinters.Location = New System.Drawing.Point(16, 16)
        Me.LstPrinters.MultiSelect = False
        Me.LstPrinters.Name = "LstPrinters"
        Me.LstPrinters.Size = New System.Drawing.Size(344, 120)
        Me.LstPrinters.TabIndex = 0
        Me.LstPrinters.View = System.Windows.Forms.View.List
        '
        'CmdPrint
        '
        Me.CmdPrint.Location = New System.Drawing.Point(232, 168)
        Me.CmdPrint.Name = "CmdPrint"
        Me.CmdPrint.Size = New System.Drawing.Size(75, 26)
        Me.CmdPrint.TabIndex = 1
        Me.CmdPrint.Text = "CmdPrint"
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(312, 168)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(75, 26)
        Me.CmdCancel.TabIndex = 2
        Me.CmdCancel.Text = "CmdCancel"
        '
        'GbxSelPrinter
        '
        Me.GbxSelPrinter.Controls.Add(Me.LstPrinters)
        Me.GbxSelPrinter.Location = New System.Drawing.Point(8, 8)
        Me.GbxSelPrinter.Name = "GbxSelPrinter"
        Me.GbxSelPrinter.Size = New System.Drawing.Size(376, 152)
        Me.GbxSelPrinter.TabIndex = 3
        Me.GbxSelPrinter.TabStop = False
        Me.GbxSelPrinter.Text = "LblSelPrinters"
        '
        'SelectPrinterForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.ClientSize = New System.Drawing.Size(392, 205)
        Me.Controls.Add(Me.GbxSelPrinter)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdPrint)
        Me.Name = "SelectPrinterForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SelectPrinter"
        Me.GbxSelPrinter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
