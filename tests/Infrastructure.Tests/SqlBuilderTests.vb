Imports Infrastructure.Data
Imports Infrastructure.Data.Sql
Imports Xunit

''' <summary>The SQL that RecordDao sends (through its SqlBuilder, vendor from DB_VENDOR=ACCESS in App.config).</summary>
Public Class SqlBuilderTests
    Private ReadOnly sent As New Date(2024, 3, 5, 14, 7, 9)
    Private ReadOnly sb As New SqlBuilder()

    <Fact>
    Public Sub Insert_ListsSetFieldsAlphabetically_SkipsNothing_QuotesText_AccessDate()
        Assert.Equal("INSERT INTO test_item (ITEM_ID,ITEM_NAME,QTY,SENT_DTTM) VALUES ('A1','O''Neil',12.5,#03-05-2024 14:07:09#)",
                     sb.CreateInsertStatement(ItemRO.Make("A1", "O'Neil", 12.5, sent)))
        Assert.Equal("INSERT INTO test_item (ITEM_ID,QTY) VALUES ('A1',3)", sb.CreateInsertStatement(ItemRO.Make("A1", Nothing, 3, Nothing)))
    End Sub

    <Fact>
    Public Sub Update_SetsEveryField_NothingAsNull_WhereOnOldKeyAfterKeyChange()
        Dim rec As ItemRO = ItemRO.Make("A1", Nothing, 2, sent)
        Assert.Equal("UPDATE test_item SET ITEM_ID = 'A1',ITEM_NAME = NULL,QTY = 2,SENT_DTTM = #03-05-2024 14:07:09# WHERE  (ITEM_ID = 'A1') ",
                     sb.CreateUpdateStatement(rec))
        rec.ModifyKey()
        rec.FLD_ITEM_ID = "B2"
        Assert.StartsWith("UPDATE test_item SET ITEM_ID = 'B2',", sb.CreateUpdateStatement(rec))
        Assert.EndsWith(" WHERE  (ITEM_ID = 'A1') ", sb.CreateUpdateStatement(rec))
    End Sub

    <Fact>
    Public Sub Delete_ByPrimaryKeyOnly()
        Assert.Equal("DELETE FROM test_item  where  (ITEM_ID = 'A''1') ", sb.CreateDeleteStatement(ItemRO.Make("A'1", "x", 1, sent)))
    End Sub

    <Fact>
    Public Sub WhereClauses_SearchUsesUcaseLikeOnText_EqualityOtherwise_NothingForEmptyCriteria()
        Dim crit As ItemRO = ItemRO.Make(Nothing, "ab'c", 5, sent)
        Assert.Equal(" (UCASE(ITEM_NAME) LIKE UCASE('%ab''c%') AND QTY = 5 AND SENT_DTTM = #03-05-2024 14:07:09#) ",
                     sb.BuildSearchWhereClause(crit))
        Assert.Equal(" (ITEM_NAME = 'ab''c' AND QTY = 5 AND SENT_DTTM = #03-05-2024 14:07:09#) ", sb.BuildWhereClause(crit))
        Assert.Null(sb.BuildSearchWhereClause(New ItemRO))
        Assert.Null(sb.BuildWhereClause(New ItemRO))
    End Sub

    <Fact>
    Public Sub SharedExpressions_DateOnlyLiteral_TextQuoting_NumericRoundingHalfAwayFromZero()
        Assert.Equal("#03-05-2024#", SqlBuilder.ToSQLDate(sent))
        Assert.Equal("'O''Neil'", Infrastructure.Formatter.ToSQLString("O'Neil"))
        Assert.Equal("0.13", SqlBuilder.ToNumericExpr(0.125, 2))
        Assert.Equal("3", SqlBuilder.ToNumericExpr(2.5, 0))
        Assert.Equal("-3", SqlBuilder.ToNumericExpr(-2.5, 0))
        Assert.Equal("NULL", Infrastructure.Formatter.ToSQLNumber(Nothing, 2))
    End Sub
End Class

''' <summary>How RecordDao fills a record from a fetched row.</summary>
Public Class RecordDaoTests
    Private Class RowDao
        Inherits Infrastructure.Db.RecordDao
        Public Sub Fill(ByVal rec As RecordObject, ByVal row As DataRow)
            FillRecordByRow(rec, row)
        End Sub
    End Class

    <Fact>
    Public Sub FillRecordByRow_TurnsDBNullIntoNothing_AndNeedsEveryField()
        Dim dt As New DataTable
        For Each col As String In New String() {"item_id", "ITEM_NAME", "QTY", "SENT_DTTM"}
            dt.Columns.Add(col, GetType(Object))
        Next
        Dim row As DataRow = dt.Rows.Add("A1", DBNull.Value, 7, DBNull.Value)
        Dim rec As New ItemRO
        rec.FLD_ITEM_NAME = "old"
        Dim dao As New RowDao()
        dao.Fill(rec, row)
        Assert.Equal("A1", rec.FLD_ITEM_ID)
        Assert.Null(rec.FLD_ITEM_NAME)
        Assert.Equal(7, CInt(rec.FLD_QTY))
        Assert.Null(rec.FLD_SENT_DTTM)

        dt.Columns.Remove("QTY")
        Assert.Throws(Of ArgumentException)(Sub() dao.Fill(New ItemRO, dt.Rows(0)))
    End Sub
End Class
