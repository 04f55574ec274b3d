' Extends the import row with subscribe, dead email and status columns for exports. Each is an FN_
' name plus a FLD_ string member, alongside the inherited email, user name and thirty custom
' members.
Namespace Campaign.Entity
#Region " Record Line Object for table ""CampaignDtl Export Table"" "
  <Serializable()> _
  Public Class CampaignDtlExportRO
    Inherits CampaignDtlImportRO
    Public Shared ReadOnly TABLE_NAME_PREFIX As String = "mail_list_"

#Region "Column Name"
    Public Shared ReadOnly FN_SUBSCRIBE As String = "subscribe"
    Public Shared ReadOnly FN_DEAD_EMAIL As String = "dead_email"
    Public Shared ReadOnly FN_STATUS As String = "status"
#End Region

#Region "Public Member"
    Public FLD_SUBSCRIBE As String
    Public FLD_DEAD_EMAIL As String
    Public FLD_STATUS As String

#End Region

    Public Sub New()
      MyBase.New()
    End Sub

    Public ReadOnly Property Clone() As CampaignDtlExportRO
      Get
        ' This goes through CampaignDtlImportRO.Clone, which already casts once; this second cast
        ' succeeds only when the clone is itself a CampaignDtlExportRO.
        Return CType(MyBase.Clone, CampaignDtlExportRO)
      End Get
    End Property
  End Class
#End Region

End Namespace
