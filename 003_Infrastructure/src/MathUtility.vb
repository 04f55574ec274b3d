Public Class MathUtility

    ''' <summary>
    ''' Rounds to the given number of decimal digits, halves away from zero.
    ''' </summary>
    Public Shared Function RoundDouble(ByVal value As Double, ByVal digits As Integer) As Double
        Return Math.Round(value, digits, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Rounds down to the given number of decimal digits: 2.9 with 0 digits gives 2. Works in Decimal
    ''' (15 significant digits) so that 0.3 / 0.1, held as 2.9999999999999996, gives 3.
    ''' </summary>
    Public Shared Function RoundDnVal(ByVal value As Double, ByVal digits As Integer) As Double
        Dim factor As Decimal = CDec(Math.Pow(10, digits))
        Return CDbl(Decimal.Floor(CDec(value) * factor) / factor)
    End Function

End Class
