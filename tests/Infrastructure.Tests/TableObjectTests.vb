Imports Infrastructure.Data
Imports Xunit

''' <summary>Active records after a delete: callers loop ActiveRecordCount / ActiveRecord(i), the DAO RecordCount / Record(i).</summary>
Public Class TableObjectTests
    Private Shared Function Retrieved(ParamArray ids() As String) As TableObject
        Dim tbl As New TableObject(GetType(ItemRO))
        For Each id As String In ids
            Dim rec As RecordObject = tbl.AddNewRecord()
            rec(ItemRO.FN_ITEM_ID) = id
            rec.Status = RecordObject.RecordStatus.Retrieved
        Next
        Return tbl
    End Function

    <Fact>
    Public Sub DeletedRecord_LeavesActiveList_StaysStoredForTheDao()
        Dim tbl As TableObject = Retrieved("a", "b", "c")
        tbl.ActiveRecord(1).Delete()
        Assert.Equal(3, tbl.RecordCount)
        Assert.Equal(2, tbl.ActiveRecordCount)
        Assert.Equal("c", tbl.ActiveRecord(1)(ItemRO.FN_ITEM_ID))
        Assert.Equal(RecordObject.RecordStatus.Deleted, tbl.Record(1).Status)
        Assert.True(tbl.IsModified())
        Assert.Equal(2, tbl.ToDataTable().Rows.Count)
        Assert.Empty(tbl.Search(ItemRO.FN_ITEM_ID, "B"))
        Assert.Single(tbl.Search(ItemRO.FN_ITEM_ID, " B ", False))
        tbl.RemoveRecord(1)
        Assert.Equal(2, tbl.RecordCount)
        Assert.Equal(2, tbl.ActiveRecordCount)
    End Sub

    <Fact>
    Public Sub NewRecordDeleted_IsCancelledAndDropped()
        Dim tbl As TableObject = Retrieved("a")
        Dim rec As RecordObject = tbl.AddNewRecord()
        rec.Delete()
        Assert.Equal(RecordObject.RecordStatus.Cancelled, rec.Status)
        Assert.Equal(1, tbl.RecordCount)
        Assert.Equal(1, tbl.ActiveRecordCount)
    End Sub

    <Fact>
    Public Sub DeleteAllRecords_AfterAnEarlierDelete_MarksTheRest()
        Dim tbl As TableObject = Retrieved("a", "b", "c")
        tbl.ActiveRecord(0).Delete()
        tbl.DeleteAllRecords()
        Assert.Equal(0, tbl.ActiveRecordCount)
        Assert.Equal(3, tbl.RecordCount)
    End Sub

    <Fact>
    Public Sub Cursor_PastTheLastActiveRecord_StaysOnTheLastOne()
        Dim tbl As TableObject = Retrieved("a", "b", "c")
        tbl.CursorIndex = 3
        Assert.Equal("c", tbl.Cursor(ItemRO.FN_ITEM_ID))
        tbl.RemoveRecord(2)
        Assert.Equal("b", tbl.Cursor(ItemRO.FN_ITEM_ID))
    End Sub
End Class
