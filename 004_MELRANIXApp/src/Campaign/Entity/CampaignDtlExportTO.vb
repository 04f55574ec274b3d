' Holds export rows as CampaignDtlExportRO: the constructor hands that type to TableObject, and
' the three Shadows accessors cast each record the base returns, throwing InvalidCastException for
' any other type.
Imports Infrastructure.Data

Namespace Campaign.Entity

  <Serializable()> _
  Public Class CampaignDtlExportTO
    Inherits TableObject

    Public Sub New()
      MyBase.New(GetType(CampaignDtlExportRO))
    End Sub

#Region "Record Accesor"
    ''' <summary>
    ''' Because this is Shadows, the typed version applies only through a CampaignDtlExportTO
    ''' reference; through a TableObject reference, the base Record is called.
    ''' </summary>
    Default Public Shadows ReadOnly Property Record(ByVal idx As Int32) As CampaignDtlExportRO
      Get
        Return CType(MyBase.Record(idx), CampaignDtlExportRO)
      End Get
    End Property

    Public Shadows ReadOnly Property Cursor() As CampaignDtlExportRO
      Get
        Return CType(MyBase.Cursor, CampaignDtlExportRO)
      End Get
    End Property

    Public Shadows ReadOnly Property ActiveRecord(ByVal idx As Integer) As CampaignDtlExportRO
      Get
        Return CType(MyBase.ActiveRecord(idx), CampaignDtlExportRO)
      End Get
    End Property
#End Region
  End Class

End Namespace
