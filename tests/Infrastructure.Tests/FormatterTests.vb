Imports Infrastructure
Imports Xunit

''' <summary>Formatter as 001/004/006 call it: Nothing/DBNull, settings text, display dates and counters.</summary>
Public Class FormatterTests
    Private ReadOnly stamp As New Date(2024, 3, 5, 14, 7, 9)

    <Fact>
    Public Sub NothingAndDBNull_BecomeEmptyTextOrNothing()
        Assert.Equal("", Formatter.ReplaceNullString(Nothing))
        Assert.Equal("", Formatter.ReplaceNullString(DBNull.Value))
        Assert.Equal("5", Formatter.ReplaceNullString(5))
        Assert.Null(Formatter.ToNullString(""))
        Assert.Null(Formatter.ToNullString(Nothing))
        Assert.Equal(" ", Formatter.ToNullString(" "))
        Assert.Null(Formatter.ReplaceDBNull(DBNull.Value))
        Assert.Equal("x", Formatter.ReplaceDBNull("x"))
        Assert.Same(DBNull.Value, Formatter.ReplaceByDBNull(Nothing))
    End Sub

    <Fact>
    Public Sub SettingText_ParsesWithGroupSeparators_BlankGivesNothing()
        Assert.Equal(1500L, Formatter.ParseLongObj("1,500"))
        Assert.Equal(20, Formatter.ParseIntObj("20"))
        Assert.Equal(1234.5, Formatter.ParseDoubleObj("1,234.5"))
        Assert.Null(Formatter.ParseIntObj(" "))
        Assert.Null(Formatter.ParseLongObj(DBNull.Value))
        Assert.Null(Formatter.ParseDateObj(""))
        Assert.Throws(Of FormatException)(Function() Formatter.ParseIntObj("abc"))
    End Sub

    <Fact>
    Public Sub DisplayDates_UseConfiguredFormats_EmptyForNothingDBNullAndBlank()
        Assert.Equal("05-Mar-2024", Formatter.ToDispDate(stamp))
        Assert.Equal("14:07:09", Formatter.ToDispTime(stamp))
        Assert.Equal("05-Mar-2024 14:07:09", Formatter.ToDispDateTime(stamp))
        Assert.Equal("05-Mar-2024 14:07:09", Formatter.ToDispDateTime(stamp.ToString()))
        Assert.Equal("", Formatter.ToDispDate(Nothing))
        Assert.Equal("", Formatter.ToDispDate(DBNull.Value))
        Assert.Equal("", Formatter.ToDispDateTime(""))
    End Sub

    <Fact>
    Public Sub Counters_ToDecimalAndBooleanToDecimal()
        Assert.Equal(0D, Formatter.ToDecimal(Nothing))
        Assert.Equal(7D, Formatter.ToDecimal(7))
        Assert.Equal(1D, Formatter.ToDecimal(True))
        Assert.Equal(1D, Formatter.ToDecimal("true"))
        Assert.Equal(0D, Formatter.ToDecimal("1"))
        Assert.Equal(1D, Formatter.ConvertBooleanToDecimal(True))
        Assert.Equal(0D, Formatter.ConvertBooleanToDecimal(False))
        Assert.Equal(0D, Formatter.ConvertBooleanToDecimal(1))
    End Sub

    <Fact>
    Public Sub SystemTrayText_IsTrimmedAndCutTo63()
        Assert.Equal("ready", Formatter.ToSystemTrayString("  ready "))
        Assert.Equal(New String("x"c, 60) & "...", Formatter.ToSystemTrayString(New String("x"c, 64)))
        Assert.Equal(New String("x"c, 63), Formatter.ToSystemTrayString(New String("x"c, 63)))
    End Sub
End Class
