Public Class MathUtility

    ''' <summary>
    ''' Rounds to the given number of decimal digits, halves away from zero.
    ''' </summary>
    Public Shared Function RoundDouble(ByVal value As Double, ByVal digits As Integer) As Double
        Return Math.Round(value, digits, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Rounds down to the given number of decimal digits: 2.9 with 0 digits gives 2.
    ''' </summary>
    Public Shared Function RoundDnVal(ByVal value As Double, ByVal digits As Integer) As Double
        Dim factor As Double = Math.Pow(10, digits)
        Return Math.Floor(value * factor) / factor
    End Function

End Class
