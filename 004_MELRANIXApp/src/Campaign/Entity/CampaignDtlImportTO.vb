' Gives table access typed to CampaignDtlImportRO: the constructor registers that row type with
' TableObject, and Record, Cursor and ActiveRecord cast whatever the base returns to it.
Imports Infrastructure.Data

Namespace Campaign.Entity

  <Serializable()> _
  Public Class CampaignDtlImportTO
    Inherits TableObject

    Public Sub New()
      MyBase.New(GetType(CampaignDtlImportRO))
    End Sub

#Region "Record Accesor"
    Default Public Shadows ReadOnly Property Record(ByVal idx As Int32) As CampaignDtlImportRO
      Get
        Return CType(MyBase.Record(idx), CampaignDtlImportRO)
      End Get
    End Property

    Public Shadows ReadOnly Property Cursor() As CampaignDtlImportRO
      Get
        Return CType(MyBase.Cursor, CampaignDtlImportRO)
      End Get
    End Property

    Public Shadows ReadOnly Property ActiveRecord(ByVal idx As Integer) As CampaignDtlImportRO
      Get
        ' A failed cast raises InvalidCastException; a record that is Nothing comes back as
        ' Nothing.
        Return CType(MyBase.ActiveRecord(idx), CampaignDtlImportRO)
      End Get
    End Property
#End Region
  End Class

End Namespace
