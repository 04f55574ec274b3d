Imports Infrastructure
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.WinsForm.Common.Message

Namespace Main
    Partial Public Class MainForm

#Region "Bounce and opt-out management"
        ''' <summary>
        ''' Opens the bounce list; its Keep action marks the addresses in this window's grid too.
        ''' </summary>
        Private Sub BounceManagement()
            Dim frmBounceList As New BounceListUpdateForm(MELRANIXSession)
            frmBounceList.m_MainForm = Me
            frmBounceList.ShowDialog()
        End Sub

        ''' <summary>
        ''' The opt-out e-mail list is kept through the opt-out import (with its synchronisation to
        ''' every campaign's mail list); no other opt-out list screen exists.
        ''' </summary>
        Private Sub OptOutEmailList()
            MenuImportOptOut.PerformClick()
        End Sub

        ''' <summary>
        ''' Reads the opt-out list again (the service adds to it while the program runs) and marks
        ''' every opted-out recipient of the grid as unsubscribed.
        ''' </summary>
        Private Sub SynMailListSubscriptionStatus()
            Dim msgList As New MessageList
            m_mainOptOutTO = GetOptOutList()
            For Each row As DataRow In dtEmail.Rows
                If CheckEmailMatch(m_mainOptOutTO, msgList, Formatter.ReplaceNullString(row(CampaignDtlImportRO.FN_EMAIL)).Trim, OptOutRO.FN_EMAIL) Then
                    row(CampaignDtlRO.FN_SUBSCRIBE) = "0"
                End If
            Next
            CalTotalCount()
        End Sub
#End Region

    End Class
End Namespace
