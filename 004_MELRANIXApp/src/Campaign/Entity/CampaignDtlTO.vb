' Wraps TableObject so its records come back typed as CampaignDtlRO. The constructor passes that
' type to the base, and each Shadows accessor casts the base result, throwing InvalidCastException
' if a record has another type.
Imports Infrastructure.Data

Namespace Campaign.Entity

  <Serializable()> _
  Public Class CampaignDtlTO
    Inherits TableObject

    Public Sub New()
      MyBase.New(GetType(CampaignDtlRO))
    End Sub

#Region "Record Accesor"
    Default Public Shadows ReadOnly Property Record(ByVal idx As Int32) As CampaignDtlRO
      Get
        Return CType(MyBase.Record(idx), CampaignDtlRO)
      End Get
    End Property

    Public Shadows ReadOnly Property Cursor() As CampaignDtlRO
      Get
        Return CType(MyBase.Cursor, CampaignDtlRO)
      End Get
    End Property

    Public Shadows ReadOnly Property ActiveRecord(ByVal idx As Integer) As CampaignDtlRO
      Get
        Return CType(MyBase.ActiveRecord(idx), CampaignDtlRO)
      End Get
    End Property
#End Region
  End Class

End Namespace
