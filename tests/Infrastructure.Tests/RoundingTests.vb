Imports Infrastructure
Imports Xunit

''' <summary>MathUtility.RoundDnVal as Formatter.ParseNumToAZ and UnitUtility.GetMaxLimit use it.</summary>
Public Class RoundingTests
    <Theory>
    <InlineData(0L, "")>
    <InlineData(26L, "Z")>
    <InlineData(52L, "AZ")>
    <InlineData(53L, "BA")>
    <InlineData(702L, "ZZ")>
    <InlineData(703L, "AAA")>
    Public Sub ParseNumToAZ_CountsLikeSpreadsheetColumns(ByVal n As Long, ByVal expected As String)
        Assert.Equal(expected, Formatter.ParseNumToAZ(n))
    End Sub

    <Fact>
    Public Sub GetMaxLimit_RoundsDownToWholeUnitsOnlyWhenAsked()
        Assert.Equal(333.0, UnitUtility.GetMaxLimit(1000, 3, True))
        Assert.Equal(1000 / 3, UnitUtility.GetMaxLimit(1000, 3, False))
        Assert.Equal(3.0, UnitUtility.GetMaxLimit(0.3, 0.1, True))
        Assert.Equal(0.0, UnitUtility.GetMaxLimit(5, 0, True))
    End Sub
End Class
