''' <summary>A record of the shape the entity classes in 004 have: FLD_ fields, FN_ names, table name and key.</summary>
<Serializable()> Public Class ItemRO
    Inherits Infrastructure.Data.RecordObject

    Public Shared ReadOnly FN_ITEM_ID As String = "item_id"

    Public FLD_ITEM_ID As String
    Public FLD_ITEM_NAME As String
    Public FLD_QTY As Object
    Public FLD_SENT_DTTM As Object

    Public Sub New()
        m_TableName = "test_item"
        SetPrimaryKey(FN_ITEM_ID)
    End Sub

    Public Shared Function Make(ByVal id As String, ByVal name As String, ByVal qty As Object, ByVal sent As Object) As ItemRO
        Dim rec As New ItemRO
        rec.FLD_ITEM_ID = id
        rec.FLD_ITEM_NAME = name
        rec.FLD_QTY = qty
        rec.FLD_SENT_DTTM = sent
        Return rec
    End Function
End Class
