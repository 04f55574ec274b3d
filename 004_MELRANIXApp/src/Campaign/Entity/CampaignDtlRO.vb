' Extends the import row with subscribe, status, dead email and list type columns, each an FN_
' name plus a FLD_ string member, on top of the inherited email, user name and custom members.
Namespace Campaign.Entity
#Region " Record Line Object for table ""CampaignDtl Table"" "
  <Serializable()> _
  Public Class CampaignDtlRO
    Inherits CampaignDtlImportRO
    Public Shared ReadOnly TABLE_NAME_PREFIX As String = "mail_list_"

#Region "Column Name"
    Public Shared ReadOnly FN_SUBSCRIBE As String = "subscribe"
    Public Shared ReadOnly FN_STATUS As String = "status"
    Public Shared ReadOnly FN_DEAD_EMAIL As String = "dead_email"
    ''' <summary>
    ''' list_type appears only on this row; CampaignDtlExportRO has the other three added columns
    ''' but not this one.
    ''' </summary>
    Public Shared ReadOnly FN_LIST_TYPE As String = "list_type"
#End Region

#Region "Public Member"
    Public FLD_SUBSCRIBE As String
    Public FLD_STATUS As String
    Public FLD_DEAD_EMAIL As String
    Public FLD_LIST_TYPE As String

#End Region

    Public Sub New()
      MyBase.New()
    End Sub

    Public ReadOnly Property Clone() As CampaignDtlRO
      Get
        Return CType(MyBase.Clone, CampaignDtlRO)
      End Get
    End Property
  End Class
#End Region

End Namespace
