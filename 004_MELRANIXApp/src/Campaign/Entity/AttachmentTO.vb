' Describes rows of a table named Attachment, each holding a campaign id and a file path as
' strings. It also provides a table object whose accessors return those rows typed as
' AttachmentRO. The table object passes the row type to its base, and each accessor casts what the
' base returns.
Imports Infrastructure.Data

Namespace Campaign.Entity
#Region " Table Object for table ""Attachment"" "
  <Serializable()> _
  Public Class AttachmentRO
    Inherits ConcurrentRecordObject

#Region "Column Name"
    Public Shared ReadOnly FN_CAMPAIGN_ID As String = "campaign_id"
    Public Shared ReadOnly FN_FILE_PATH As String = "file_path"
#End Region

#Region "Public Member"
    Public FLD_CAMPAIGN_ID As String
    Public FLD_FILE_PATH As String
#End Region

    Public Sub New()
      ' The table name is fixed in the constructor here, whereas the campaign detail row classes
      ' in this folder set none.
      m_TableName = "Attachment"
    End Sub

    Public ReadOnly Property Clone() As AttachmentRO
      Get
        ' CType returns Nothing if the base clone is Nothing, and throws InvalidCastException if
        ' the clone is any other type.
        Return CType(MyBase.Clone(), AttachmentRO)
      End Get
    End Property
  End Class

  <Serializable()> _
  Public Class AttachmentTO
    Inherits TableObject

    Public Sub New()
      MyBase.New(GetType(AttachmentRO))
    End Sub

#Region "Record Accesor"
    Default Public Shadows ReadOnly Property Record(ByVal idx As Int32) As AttachmentRO
      Get
        Return CType(MyBase.Record(idx), AttachmentRO)
      End Get
    End Property

    Public Shadows ReadOnly Property Cursor() As AttachmentRO
      Get
        Return CType(MyBase.Cursor, AttachmentRO)
      End Get
    End Property

    Public Shadows ReadOnly Property ActiveRecord(ByVal idx As Integer) As AttachmentRO
      Get
        Return CType(MyBase.ActiveRecord(idx), AttachmentRO)
      End Get
    End Property
#End Region
  End Class
#End Region

End Namespace
