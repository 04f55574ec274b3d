Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.App.OptOut.Handler

Namespace Main
    Partial Public Class MainForm
        Inherits MELRANIX.WinsForm.Base.BaseForm

#Region "Import and export"
        ''' <summary>
        ''' The folder of the last file imported or exported; the next file dialog opens there.
        ''' </summary>
        Private m_PathLocation As String = ""

        Private Sub MenuImportMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuImportMail.Click
            ShowImportExportFrm(New ImportFileForm(MELRANIXSession))
        End Sub

        Private Sub MenuImportOptOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuImportOptOut.Click
            Dim v_importFileForm As New ImportFileForm(MELRANIXSession)
            v_importFileForm.m_isOptOut = True
            ShowImportExportFrm(v_importFileForm)
        End Sub

        Private Sub MenuExportMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExportMail.Click
            ShowImportExportFrm(New ExportFileForm(MELRANIXSession))
        End Sub

        ''' <summary>
        ''' Shows the import or export window over this one, which stays disabled until that window
        ''' closes. A mailing-list import (closed with OK) has filled dtEmail and, when it
        ''' overwrote, the custom captions: the grid is rebuilt to show them.
        ''' </summary>
        Private Sub ShowImportExportFrm(ByVal frm As Base.BaseForm)
            ' The name on the page, also of a campaign not saved yet.
            Dim campaignName As String = m_frmCampaignHeaderForm.TxtCampaignName.Text
            If TypeOf frm Is ImportFileForm Then
                Dim v_importFileForm As ImportFileForm = CType(frm, ImportFileForm)
                v_importFileForm.m_objForm = Me
                v_importFileForm.m_campaignName = campaignName
                v_importFileForm.OpenFileDialog1.InitialDirectory = m_PathLocation
            Else
                Dim v_exportFileForm As ExportFileForm = CType(frm, ExportFileForm)
                v_exportFileForm.m_objForm = Me
                v_exportFileForm.m_CampaignName = campaignName
                v_exportFileForm.SaveFileDialog1.InitialDirectory = m_PathLocation
            End If
            AddHandler frm.Closed, AddressOf ImportExportFrm_Closed
            Me.Enabled = False
            frm.Show(Me)
        End Sub

        Private Sub ImportExportFrm_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                If CType(sender, Form).DialogResult = DialogResult.OK Then
                    InitDataGrid(m_CampaignDtlHeaderRO)
                End If
            Catch ex As Exception
                Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            Finally
                Me.Enabled = True
                Me.Focus()
            End Try
        End Sub

        Public Sub SetPathLocation(ByVal path As String)
            m_PathLocation = IO.Path.GetDirectoryName(path)
        End Sub

        ''' <summary>
        ''' The opt-out list as the database holds it.
        ''' </summary>
        Private Function GetOptOutList() As OptOutTO
            Dim v_optOutHandler As New OptOutHandler(MELRANIXSession)
            Try
                Return v_optOutHandler.FindAll()
            Finally
                v_optOutHandler.Remove()
            End Try
        End Function
#End Region

    End Class
End Namespace
