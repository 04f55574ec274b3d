Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.WinsForm.Common

Namespace Main
    ''' <summary>
    ''' Renames the custom field captions of the recipient grid: one box per custom field, filled
    ''' from m_SourceColumnHeaderRO. OK leaves a copy with the new captions in
    ''' m_ReturnColumnHeaderRO; Close leaves it Nothing.
    ''' </summary>
    Public Class ColumnRenameForm
        Inherits MELRANIX.WinsForm.Base.BaseForm

        Private Const CUSTOM_FIELD_COUNT As Integer = 30

        Public m_SourceColumnHeaderRO As CampaignDtlRO
        Public m_ReturnColumnHeaderRO As CampaignDtlRO

        Private m_MainFormLabel As New System.Resources.ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MainForm).Assembly)
        Private m_MenuLabel As New System.Resources.ResourceManager("MELRANIX.WinsForm.MenuLabel", GetType(MainForm).Assembly)
        Private PanFields As Panel
        Friend WithEvents CmdOK As Button
        Friend WithEvents CmdClose As Button
        Private m_CaptionBoxes(CUSTOM_FIELD_COUNT - 1) As TextBox

        Public Sub New(ByVal session As MELRANIXSession)
            MyBase.New(session)
            PanFields = New Panel With {.Name = "PanFields", .Dock = DockStyle.Fill, .AutoScroll = True}
            Dim panButtons As New Panel With {.Name = "PanButtons", .Dock = DockStyle.Bottom, .Height = 36}
            CmdOK = New Button With {.Name = "CmdOK", .Location = New Point(160, 6), .Size = New Size(82, 24)}
            CmdClose = New Button With {.Name = "CmdClose", .Location = New Point(250, 6), .Size = New Size(82, 24)}
            panButtons.Controls.AddRange(New Control() {CmdOK, CmdClose})
            For i As Integer = 0 To CUSTOM_FIELD_COUNT - 1
                PanFields.Controls.Add(New Label With {.Name = "LblCustom" & (i + 1), .Location = New Point(8, 10 + i * 26), .Size = New Size(110, 20)})
                m_CaptionBoxes(i) = New TextBox With {.Name = "TxtCustom" & (i + 1), .Location = New Point(120, 8 + i * 26), .Size = New Size(200, 20), .MaxLength = 255}
                PanFields.Controls.Add(m_CaptionBoxes(i))
            Next
            Me.Controls.Add(PanFields)
            Me.Controls.Add(panButtons)
            Me.ClientSize = New Size(345, 420)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.AcceptButton = CmdOK
            Me.CancelButton = CmdClose
        End Sub

        Protected Overrides Sub InitLabels()
            Me.Text = m_MenuLabel.GetString("MenuRename")
            For i As Integer = 0 To CUSTOM_FIELD_COUNT - 1
                PanFields.Controls("LblCustom" & (i + 1)).Text = m_MainFormLabel.GetString("LblCustom" & (i + 1))
                If m_SourceColumnHeaderRO IsNot Nothing Then
                    m_CaptionBoxes(i).Text = Infrastructure.Formatter.ReplaceNullString(m_SourceColumnHeaderRO("CUSTOM_" & (i + 1)))
                End If
            Next
            CmdOK.Text = m_CommonLabel.GetString("LblOk")
            CmdClose.Text = m_CommonLabel.GetString("LblClose")
        End Sub

        Private Sub CmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOK.Click
            m_ReturnColumnHeaderRO = m_SourceColumnHeaderRO.Clone
            For i As Integer = 0 To CUSTOM_FIELD_COUNT - 1
                m_ReturnColumnHeaderRO("CUSTOM_" & (i + 1)) = m_CaptionBoxes(i).Text.Trim
            Next
            Me.Close()
        End Sub

        Private Sub CmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdClose.Click
            Me.Close()
        End Sub
    End Class
End Namespace
