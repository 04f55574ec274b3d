Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.WinsForm.Common

Namespace Main
    ''' <summary>
    ''' Renames the custom field captions of the recipient grid. Only what MainForm calls stands
    ''' here; the form itself belongs to the rename issue.
    ''' </summary>
    Public Class ColumnRenameForm
        Inherits MELRANIX.WinsForm.Base.BaseForm

        Public m_SourceColumnHeaderRO As CampaignDtlRO
        Public m_ReturnColumnHeaderRO As CampaignDtlRO

        Public Sub New(ByVal session As MELRANIXSession)
            MyBase.New(session)
        End Sub
    End Class
End Namespace
