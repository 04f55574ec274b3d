''' <summary>
''' Converts numbers between stored database values and displayed values by a unit factor,
''' multiplying to store and dividing to display. A maximum limit is the stored maximum turned into
''' display units, optionally passed through MathUtility.RoundDnVal. GetNoOfDigit and GetNoOfDecimal
''' count the characters on either side of the '.' in a value's text. SetValidatorExpression and
''' GetNumericFormat turn those counts into a regular expression and a number format string.
''' </summary>
Public Class UnitUtility

    Public Shared Function DisplayValueToDBValue(ByVal dblDisplayValue As Double, ByVal dblUnit As Double) As Double
        Return dblDisplayValue * dblUnit
    End Function

    Public Shared Function DBValueToDisplayValue(ByVal dblDBValue As Double, ByVal dblUnit As Double) As Double
        ' A zero unit returns 0 instead of dividing. With unit 1000, a stored 2500 shows as 2.5.
        If dblUnit <> 0 Then
            Return dblDBValue / dblUnit
        Else
            Return 0
        End If
    End Function

    Public Shared Function GetMaxLimit(ByVal dblDBMaxSize As Double, ByVal dblUnit As Double) As Double
        Return DBValueToDisplayValue(dblDBMaxSize, dblUnit)
    End Function

    Public Shared Function GetMaxLimit(ByVal dblDBMaxSize As Double, ByVal dblUnit As Double, ByVal isIntegerRD As Boolean) As Double
        Dim dblMaxLimit As Double

        dblMaxLimit = GetMaxLimit(dblDBMaxSize, dblUnit)
        If isIntegerRD = True Then
            dblMaxLimit = MathUtility.RoundDnVal(dblMaxLimit, 0)
        End If

        Return dblMaxLimit
    End Function

    ''' <summary>
    ''' Counts the characters before the '.', so a minus sign counts too: 1234.56 gives 4 and -12.5
    ''' gives 3. Without a '.', the whole text length is returned. ToString uses the current
    ''' culture, so where the decimal separator is not '.', no '.' is found.
    ''' </summary>
    Public Shared Function GetNoOfDigit(ByVal dblValue As Double) As Integer
        Dim strValue As String = dblValue.ToString
        Dim intNumOfDigit As Integer = 0
        Dim intPosOfDecimal As Integer

        intPosOfDecimal = InStr(strValue, ".", CompareMethod.Text)

        If intPosOfDecimal > 0 Then
            For i As Integer = 1 To intPosOfDecimal - 1
                intNumOfDigit = intNumOfDigit + 1
            Next

            Return intNumOfDigit
        Else
            Return Len(CStr(dblValue))
        End If
    End Function

    Public Shared Function GetNoOfDecimal(ByVal dblValue As Double) As Integer
        Dim strValue As String = dblValue.ToString
        Dim intNumOfDecimal As Integer = 0
        Dim intPosOfDecimal As Integer

        intPosOfDecimal = InStr(strValue, ".", CompareMethod.Text)

        If intPosOfDecimal > 0 Then
            ' Counts the characters after the '.'. In 1234.56 the '.' is at position 5 of 7, so
            ' the result is 2.
            For i As Integer = intPosOfDecimal + 1 To strValue.Length
                intNumOfDecimal += 1

            Next

            Return intNumOfDecimal
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Check whether the value exceeds the max Limit
    ''' </summary>
    ''' <param name="dblValue"></param>
    ''' <param name="dblUnit"></param>
    ''' <param name="dblDBMax"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' In the event handler, if the function return value is true, an alert should be shown.
    ''' </remarks>
    Public Shared Function IsExceedMaxLimit(ByVal dblValue As Double, ByVal dblUnit As Double, ByVal dblDBMax As Double) As Boolean
        Dim dblMaxLimit As Double
        dblMaxLimit = DBValueToDisplayValue(dblDBMax, dblUnit)

        ' Only strictly greater values exceed the limit. A stored max of 5000 with unit 1000 gives
        ' 5, so 5 is allowed and 5.1 is not; a zero unit makes the limit 0.
        If dblValue > dblMaxLimit Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Set Regular Expression Validator based on the max value
    ''' </summary>
    ''' <param name="dblMax"></param>
    ''' <param name="dblUnit"></param>
    ''' <param name="blnAllowNegative">default to false</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetValidatorExpression(ByVal dblMax As Double, ByVal dblUnit As Double, Optional ByVal blnAllowNegative As Boolean = False) As String
        Dim intNoOfDecimal As Integer
        Dim intNoOfDigit As Integer

        ' For a max of 999.99 the counts are 3 digits and 2 decimals, giving
        ' (\d{1,3}(\.\d{0,2})?)|(\d{1,3}).
        intNoOfDecimal = GetNoOfDecimal(dblMax)
        intNoOfDigit = GetNoOfDigit(dblMax)

        If blnAllowNegative = True Then
            Return "([-]{0,1})((\d{1," & intNoOfDigit & "}(\.\d{0," & intNoOfDecimal & "})?)|(\d{1," & intNoOfDigit & "}))"
        Else
            Return "(\d{1," & intNoOfDigit & "}(\.\d{0," & intNoOfDecimal & "})?)|(\d{1," & intNoOfDigit & "})"
        End If
    End Function

    Public Shared Function GetNumericFormat(ByVal dblMax As Double) As String
        Dim intNoOfDecimal As Integer
        Dim strFormat As String
        intNoOfDecimal = GetNoOfDecimal(dblMax)
        strFormat = "###,###,###,##0"

        ' Adds one 0 per decimal digit of the max, so 1234.5 gives ###,###,###,##0.0, while a
        ' whole number gets no decimal part.
        If intNoOfDecimal > 0 Then
            strFormat = strFormat & "."
            For i As Integer = 0 To intNoOfDecimal - 1
                strFormat = strFormat & "0"
            Next
        End If

        Return strFormat
    End Function
End Class
