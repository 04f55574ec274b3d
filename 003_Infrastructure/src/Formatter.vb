Imports System.Text

''' <summary>
''' Shared conversions between stored values, display text and SQL expression text.
''' </summary>
Public Class Formatter
#Region " Constants "
    ''' <summary>
    ''' Group separators and the decimal point come from the current culture; e.g. 1234567 shows as
    ''' "1,234,567" under en-US, and 0 shows as "0".
    ''' </summary>
    Public Shared ReadOnly INT_FORMAT As String = "###,###,###,##0"
    ''' <summary>
    ''' The number in each name is the count of fixed decimal places, e.g. 1234.5 with DEC_FORMAT2
    ''' shows as "1,234.50".
    ''' </summary>
    Public Shared ReadOnly DEC_FORMAT1 As String = "###,###,###,###,##0.0"
    Public Shared ReadOnly DEC_FORMAT2 As String = "###,###,###,###,##0.00"
    Public Shared ReadOnly DEC_FORMAT3 As String = "###,###,###,###,##0.000"
    Public Shared ReadOnly DEC_FORMAT4 As String = "###,###,###,###,##0.0000"
    Public Shared ReadOnly DEC_FORMAT5 As String = "###,###,###,###,##0.00000"
    Public Shared ReadOnly DEC_FORMAT6 As String = "###,###,###,###,##0.000000"
    Public Shared ReadOnly DEC_FORMAT7 As String = "###,###,###,###,##0.0000000"
    Public Shared ReadOnly DEC_FORMAT8 As String = "###,###,###,###,##0.00000000"
    Public Shared ReadOnly DEC_FORMAT9 As String = "###,###,###,###,##0.000000000"
    Public Shared ReadOnly DEC_FORMAT10 As String = "###,###,###,###,##0.0000000000"
    Public Shared ReadOnly DEC_FORMAT11 As String = "###,###,###,###,##0.00000000000"

#Region " Date "
    Public Shared ReadOnly DISP_YEAR As String = "yyyy"
    ''' <summary>
    ''' The "/" is replaced by the culture's date separator, e.g. the fifth of March shows as
    ''' "05/Mar" under en-US.
    ''' </summary>
    Public Shared ReadOnly DISP_DATE_MTH As String = "dd/MMM"

#End Region
#End Region

    Public Shared Function ReplaceNullString(ByVal data As Object) As String
        If data Is Nothing Then
            Return String.Empty
        ElseIf data Is System.DBNull.Value Then
            Return String.Empty
        Else
            Return data.ToString
        End If

    End Function

    ''' <summary>
    ''' Turns an empty string into Nothing; whitespace-only text is kept as is.
    ''' </summary>
    Public Shared Function ToNullString(ByVal str As String) As String
        If str Is Nothing Then
            Return Nothing
        End If
        If str.Length = 0 Then
            Return Nothing
        End If
        Return str
    End Function

    Public Shared Function ToSQLString(ByVal data As String) As String
        Return Global.Infrastructure.Data.Sql.SqlBuilder.ToTextExpr(data)
    End Function

    ''' <summary>
    ''' The text is trimmed first; 64 or more characters are cut to 60 plus "...", giving 63. data
    ''' must not be Nothing.
    ''' </summary>
    Public Shared Function ToSystemTrayString(ByVal data As String) As String
        Dim sSubData As String = data.Trim
        If sSubData.Length >= 64 Then
            sSubData = sSubData.Substring(0, 60) & "..."
        End If
        Return sSubData
    End Function

    Public Shared Function ToSQLNumber(ByVal data As Object) As String
        Return Global.Infrastructure.Data.Sql.SqlBuilder.ToNumericExpr(data)
    End Function

    Public Shared Function ToSQLNumber(ByVal data As Object, ByVal digits As Integer) As String
        Return Global.Infrastructure.Data.Sql.SqlBuilder.ToNumericExpr(data, digits)
    End Function

    ''' <summary>
    ''' Prepare SQL Date string to be used in SQL statement
    ''' </summary>
    ''' <param name="data">Date value (or any object)</param>
    ''' <returns>String representation of SQL Date, Empty string if parse fail</returns>
    ''' <remarks>
    ''' If input param cannot be converted to Date, empty string will be returned
    ''' </remarks>
    Public Shared Function ToSQLDate(ByVal data As Object) As String
        Return Global.Infrastructure.Data.Sql.SqlBuilder.ToSQLDate(data)
    End Function

    ''' <summary>
    ''' Convert double data to object
    ''' </summary>
    ''' <param name="data">Double value (or any object)</param>
    ''' <returns>Double value, nothing if input is empty</returns>
    ''' <remarks>
    ''' If input param is Nothing, DBNull or an empty string, Nothing will be returned
    ''' </remarks>
    Public Shared Function ParseDoubleObj(ByVal data As Object) As Object
        ' Nothing, DBNull and blank text give Nothing so the result can stand for an empty field.
        If (data Is Nothing OrElse _
        IsDBNull(data) OrElse _
        CStr(data).Trim.Equals(String.Empty)) Then
            Return Nothing
        End If

        ' Double and Decimal convert directly; anything else is parsed as text under the current
        ' culture after every comma is removed, e.g. "1,234.5" gives 1234.5. Non-numeric text
        ' throws FormatException.
        If data.GetType.Equals(System.Type.GetType("System.Double")) Or data.GetType.Equals(System.Type.GetType("System.Decimal")) Then
            Return CType(data, Double)
        Else
            Return Double.Parse(CStr(data).Replace(",", String.Empty))
        End If
    End Function

    ''' <summary>
    ''' Convert integer data to object
    ''' </summary>
    ''' <param name="data">integer value (or any object)</param>
    ''' <returns>integer value, nothing if input is empty</returns>
    ''' <remarks>
    ''' If input param is Nothing, DBNull or an empty string, Nothing will be returned
    ''' </remarks>
    Public Shared Function ParseIntObj(ByVal data As Object) As Object
        If (data Is Nothing OrElse _
        IsDBNull(data) OrElse _
        CStr(data).Trim.Equals(String.Empty)) Then
            Return Nothing
        End If

        If data.GetType.Equals(System.Type.GetType("System.Double")) Or data.GetType.Equals(System.Type.GetType("System.Decimal")) Then
            ' CInt rounds halves to even, so 2.5 gives 2 and 3.5 gives 4; values outside Int32
            ' throw OverflowException.
            Return CInt(data)
        Else
            ' Int32.Parse accepts no decimal point, so text such as "2.5" throws, unlike a Double
            ' of the same value.
            Return Int32.Parse(CStr(data).Replace(",", String.Empty))
        End If
    End Function

    ''' <summary>
    ''' Convert Long data to object
    ''' </summary>
    ''' <param name="data">Long value (or any object)</param>
    ''' <returns>Long value, nothing if input is empty</returns>
    ''' <remarks>
    ''' If input param is Nothing, DBNull or an empty string, Nothing will be returned
    ''' </remarks>
    Public Shared Function ParseLongObj(ByVal data As Object) As Object
        If (data Is Nothing OrElse _
        IsDBNull(data) OrElse _
        CStr(data).Trim.Equals(String.Empty)) Then
            Return Nothing
        End If

        If data.GetType.Equals(System.Type.GetType("System.Double")) Or data.GetType.Equals(System.Type.GetType("System.Decimal")) Then
            Return CLng(data)
        Else
            Return Long.Parse(CStr(data).Replace(",", String.Empty))
        End If
    End Function

    ''' <summary>
    ''' Convert decimal data to object
    ''' </summary>
    ''' <param name="data">decimal value (or any object)</param>
    ''' <returns>decimal value, nothing if input is empty</returns>
    ''' <remarks>
    ''' If input param is Nothing, DBNull or an empty string, Nothing will be returned
    ''' </remarks>
    Public Shared Function ParseDecimalObj(ByVal data As Object) As Object
        If (data Is Nothing OrElse _
        IsDBNull(data) OrElse _
        CStr(data).Trim.Equals(String.Empty)) Then
            Return Nothing
        End If

        If data.GetType.Equals(System.Type.GetType("System.Double")) Or data.GetType.Equals(System.Type.GetType("System.Decimal")) Then
            Return CDec(data)
        Else
            Return Decimal.Parse(CStr(data).Replace(",", String.Empty))
        End If
    End Function

    ''' <summary>
    ''' Parse date data to object
    ''' </summary>
    ''' <param name="data">date value</param>
    ''' <returns>date value, nothing if input is empty</returns>
    ''' <remarks>
    ''' If input param is Nothing, DBNull or an empty string, Nothing will be returned
    ''' </remarks>
    Public Shared Function ParseDateObj(ByVal data As Object) As Object
        If (data Is Nothing OrElse _
        IsDBNull(data) OrElse _
        CStr(data).Trim.Equals(String.Empty)) Then
            Return Nothing
        End If

        ' Parsed under the current culture, so the same text can give different dates on
        ' differently configured machines.
        Return Date.Parse(CStr(data))
    End Function

    ''' <summary>
    ''' Convert numeric data to formatted string
    ''' </summary>
    ''' <param name="data">Any numeric data</param>
    ''' <returns>Numeric data formatted in string, empty string if data is Nothing</returns>
    Public Shared Function ToFormatNumeric(ByVal data As Object, ByVal format As String) As String
        ' Only Nothing gives an empty string; any other value must convert to Double.
        If IsNothing(data) Then
            Return String.Empty
        End If

        Return CDbl(data).ToString(format)
    End Function

    Public Shared Function ToDispYear(ByVal data As Object) As String
        If IsNothing(data) Then
            Return String.Empty
        ElseIf (data Is DBNull.Value) Then
            Return String.Empty
        ElseIf CStr(data).Length = 0 Then
            Return String.Empty
        End If

        Return CDate(data).ToString(Formatter.DISP_YEAR)
    End Function

    Public Shared Function ToDispDate(ByVal data As Object) As String
        If IsNothing(data) Then
            Return String.Empty
        ElseIf (data Is DBNull.Value) Then
            Return String.Empty
        ElseIf CStr(data).Length = 0 Then
            Return String.Empty
        End If

        Return CDate(data).ToString(DateUtility.GetDefaultDateFormat())
    End Function

    Public Shared Function ToDispDateMonth(ByVal data As Object) As String
        If IsNothing(data) Then
            Return String.Empty
        ElseIf (data Is DBNull.Value) Then
            Return String.Empty
        ElseIf CStr(data).Length = 0 Then
            Return String.Empty
        End If

        Return CDate(data).ToString(Formatter.DISP_DATE_MTH)
    End Function

    Public Shared Function ToDispDateTime(ByVal data As Object) As String
        If IsNothing(data) Then
            Return String.Empty
        ElseIf (data Is DBNull.Value) Then
            Return String.Empty
        ElseIf CStr(data).Length = 0 Then
            Return String.Empty
        End If

        Return CDate(data).ToString(DateUtility.GetDefaultDateTimeFormat())
    End Function

    Public Shared Function ToDispTime(ByVal data As Object) As String
        If IsNothing(data) Then
            Return String.Empty
        ElseIf (data Is DBNull.Value) Then
            Return String.Empty
        ElseIf CStr(data).Length = 0 Then
            Return String.Empty
        End If

        Return CDate(data).ToString(DateUtility.GetDefaultTimeFormat())
    End Function

    Public Shared Function ToDispShortDate(ByVal data As Object) As String
        If IsNothing(data) Then
            Return String.Empty
        ElseIf (data Is DBNull.Value) Then
            Return String.Empty
        ElseIf CStr(data).Length = 0 Then
            Return String.Empty
        End If

        ' The year is padded to four digits, e.g. month 3 of year 987 gives "Mar-0987".
        Return Formatter.ToShortMonth(CDate(data).Month) + "-" + CDate(data).Year.ToString().PadLeft(4, "0"c)
    End Function

    ''' <summary>
    ''' Only Nothing becomes Date.MinValue; DBNull and every other value pass through unchanged.
    ''' </summary>
    Public Shared Function ToDateValue(ByVal data As Object) As Object
        If IsNothing(data) Then
            Return Date.MinValue
        Else
            Return data

        End If

    End Function

    ''' <summary>
    ''' Boolean True gives 1; a string gives 1 only for "True" in any letter case, so "1" or "yes"
    ''' give 0; other types go through CDec and throw when not convertible.
    ''' </summary>
    Public Shared Function ToDecimal(ByVal data As Object) As Decimal
        If IsNothing(data) Then
            Return Decimal.Zero
        End If

        Dim dataType As Type = data.GetType
        If dataType.Equals(GetType(Boolean)) Then
            If CBool(data) Then
                Return Decimal.One
            Else
                Return Decimal.Zero
            End If
        ElseIf dataType.Equals(GetType(String)) Then
            If String.Compare(CStr(data), Boolean.TrueString, True) = 0 Then
                Return Decimal.One
            Else
                Return Decimal.Zero
            End If
        Else
            Return CDec(data)
        End If
    End Function

    ''' <summary>
    ''' Integers and Doubles go through CInt, which rounds halves to even, so 0.5 gives False and
    ''' 0.6 gives True; non-numeric strings give False instead of throwing.
    ''' </summary>
    Public Shared Function ToBoolean(ByVal data As Object) As Boolean
        If IsNothing(data) Then
            Return False
        End If
        Dim sDataType As String = data.GetType.ToString
        If sDataType = GetType(Boolean).ToString Then
            Return CBool(data)
        ElseIf (sDataType = GetType(Integer).ToString) OrElse _
        (sDataType = GetType(Double).ToString) Then
            If CInt(data) = 0 Then
                Return False
            Else
                Return True
            End If
        ElseIf sDataType = GetType(String).ToString Then
            If IsNumeric(data) Then
                If CInt(data) = 0 Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Else
            If IsNumeric(data) Then
                If CInt(data) = 0 Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' ReplaceDBNull and ReplaceByDBNull are inverses: DBNull becomes Nothing on read, and Nothing
    ''' becomes DBNull on write.
    ''' </summary>
    Public Shared Function ReplaceDBNull(ByVal data As Object) As Object
        If IsDBNull(data) Then
            Return Nothing
        End If

        Return data
    End Function

    Public Shared Function ReplaceByDBNull(ByVal data As Object) As Object
        If IsNothing(data) Then
            Return DBNull.Value
        End If

        Return data
    End Function

    ''' <summary>
    ''' Empty input gives DBNull rather than Nothing so the result can go straight into a database
    ''' field; other input must convert to Date.
    ''' </summary>
    Public Shared Function ExtractMonthFromShortDate(ByVal data As Object) As Object
        If IsNothing(data) Then
            Return DBNull.Value
        ElseIf (data Is DBNull.Value) Then
            Return DBNull.Value
        ElseIf CStr(data).Trim.Length = 0 Then
            Return DBNull.Value
        End If
        Return CDate(data).Month
    End Function

    Public Shared Function ExtractYearFromShortDate(ByVal data As Object) As Object
        If IsNothing(data) Then
            Return DBNull.Value
        ElseIf (data Is DBNull.Value) Then
            Return DBNull.Value
        ElseIf CStr(data).Trim.Length = 0 Then
            Return DBNull.Value
        End If
        Return CDate(data).Year
    End Function

    ''' <summary>
    ''' The fixed-width digits sort in date order as plain text.
    ''' </summary>
    Public Shared Function ToYYYYMMDD(ByVal data As Object) As String
        Return CDate(data).ToString("yyyyMMdd")

    End Function

    ''' <summary>
    ''' Uses local time from Now, not UTC.
    ''' </summary>
    Public Shared Function ToNowYYYYMMDD() As String
        Return ToYYYYMMDD(Now)

    End Function

    Public Shared Function ToYYYYMMDD_HHMMSS(ByVal data As Object) As String
        ' HH is the 24-hour clock, so afternoon hours give 13 to 23 and text order still matches
        ' time order.
        Return CDate(data).ToString("yyyyMMdd-HHmmss")
    End Function

    Public Shared Function ToYYYYMMDDHHMMSS(ByVal data As Object) As String
        Return CDate(data).ToString("yyyyMMddHHmmss")
    End Function

    Public Shared Function ToYYYYMMDDHHMM(ByVal data As Object) As String
        Return CDate(data).ToString("yyyyMMddHHmm")
    End Function


    Public Shared Function ToNowYYYYMMDDHHMM() As String
        Return ToYYYYMMDDHHMM(Now)
    End Function

    ''' <summary>
    ''' Matches the text "1" to "12" exactly, so "01" or " 3" give an empty string; the
    ''' abbreviations are English whatever the culture.
    ''' </summary>
    Public Shared Function ToShortMonth(ByVal data As Object) As String
        If IsNothing(data) Then
            Return String.Empty
        ElseIf (data Is DBNull.Value) Then
            Return String.Empty
        ElseIf CStr(data).Trim.Length = 0 Then
            Return String.Empty
        Else
            Select Case CStr(data)
                Case "1"
                    Return "Jan"
                Case "2"
                    Return "Feb"
                Case "3"
                    Return "Mar"
                Case "4"
                    Return "Apr"
                Case "5"
                    Return "May"
                Case "6"
                    Return "Jun"
                Case "7"
                    Return "Jul"
                Case "8"
                    Return "Aug"
                Case "9"
                    Return "Sep"
                Case "10"
                    Return "Oct"
                Case "11"
                    Return "Nov"
                Case "12"
                    Return "Dec"
                Case Else
                    Return String.Empty
            End Select
        End If
    End Function
    ' Name: Rpad
    ' Purpose: Right-pad a string
    ' Inputs: MyValue (value to Pad)
    '         MyPadCharacter (Character to pad with)
    '         MyPaddedLength (length of padding)
    ' Returns: MyValue with padded to the length specified
    '          using the specified character
    Public Shared Function Rpad( _
        ByRef MyValue As String, _
        ByVal MyPadCharacter As String, _
        ByVal MyPaddedLength As Integer _
        ) As String
        ' MyPadCharacter is appended once per missing position, so a longer pad string overshoots,
        ' e.g. "ab" padded with "xy" to 4 gives "abxyxy". Nothing counts as length 0 and pads to
        ' the full length.
        Dim currentLength, lCounter As Integer
        Dim MyPadding As New System.Text.StringBuilder(MyValue)

        ' calculate how long MyValue is
        currentLength = Len(MyValue)

        ' if MyValue is longer than MyPaddedLength,
        ' there is no need to pad it...
        If currentLength < MyPaddedLength Then

            ' the difference between the length of the
            ' string and the length to pad it to is how
            ' long the padding needs to be.
            For lCounter = currentLength To MyPaddedLength - 1
                ' append the pad character once per missing position
                MyPadding.Append(MyPadCharacter)
            Next

        End If

        ' the return value is everything we have so far.
        Return MyPadding.ToString
    End Function


    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Truncate the given string by setting length
    ''' </summary>
    ''' <param name="data">The input string</param>
    ''' <param name="length">The maximum data length want to truncate</param>
    ''' <returns>Result truncated string</returns>
    ''' <remarks>
    ''' If input string is shorter than length, no truncation is performed
    ''' </remarks>
    ''' ---------------------------------------------------------------------------------------------
    Public Shared Function TruncateString(ByVal data As String, ByVal length As Long) As String
        ' length must not be negative, since Substring then throws; a length at or above the
        ' string's length returns it whole.
        If data Is Nothing Then
            Return data
        End If

        If data.Length > length Then
            Return data.Substring(0, CInt(length))
        Else
            Return data
        End If
    End Function

    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Map number to char A to Z, AA to AZ similar to Column name in Excel
    ''' </summary>
    ''' <param name="colNum">Number in the range 1 to Long.MaxValue</param>
    ''' <returns>String corresponding to the given number, empty string if input paramter is invalid</returns>
    ''' ---------------------------------------------------------------------------------------------
    Public Shared Function ParseNumToAZ(ByVal colNum As Long) As String
        ' Bijective base 26 with no zero digit: 26 gives "Z", 27 gives "AA", 52 gives "AZ", 53
        ' gives "BA".
        If colNum <= 0 Then
            Return String.Empty
        ElseIf colNum <= 26 Then
            ' 64 + n maps 1 to "A" and 26 to "Z".
            Return Chr(CInt(64 + colNum))
        ElseIf colNum Mod 26 = 0 Then
            Return ParseNumToAZ(CLng(MathUtility.RoundDnVal((colNum - 26) / 26, 0))) & "Z"
        Else
            ' Here the prefix is the whole part of colNum / 26, e.g. 53 gives prefix 2 ("B") and
            ' remainder 1 ("A").
            Return ParseNumToAZ(CLng(MathUtility.RoundDnVal((colNum) / 26, 0))) & Chr(CInt(64 + colNum Mod 26))
        End If
    End Function

    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Convert given string to Crystal report formula acceptable format
    ''' </summary>
    ''' <param name="str">Input string</param>
    ''' <returns>Formula string</returns>
    ''' <remarks>
    ''' The first and last double quotes is insert to indicate that this is a string formula. The pair of double quotes in the middle 
    ''' line terminators together with Chr(10) + Chr(13)
    ''' is to indicate that line terminator can occur only when the string is concatenated with the new string
    ''' </remarks>
    ''' ---------------------------------------------------------------------------------------------
    Public Shared Function ToCrystalFormulaString(ByVal str As String) As String
        ' Each CRLF closes the literal and continues with a new one, e.g. a CRLF b becomes "a"+
        ' Chr(10) + Chr(13) + CRLF "b".
        str = """" & ReplaceNullString(str).Replace("""", """""") & """"
        str = str.Replace(vbCrLf, """+ Chr(10) + Chr(13) + " & vbCrLf & """")
        Return str
    End Function

    ''' <summary>
    ''' Whitespace-only text counts as empty here, while ToNullString keeps it.
    ''' </summary>
    Public Shared Function IsEmpty(ByVal s As String) As Boolean
        If (s Is Nothing) Then
            Return True
        ElseIf s.Trim.Length = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only a Boolean maps to 1 or 0; every other type, numeric or not, gives 0.
    ''' </summary>
    Public Shared Function ConvertBooleanToDecimal(ByVal data As Object) As Decimal
        If IsNothing(data) Then
            Return Decimal.Zero
        End If

        Dim dataType As Type = data.GetType
        If dataType.Equals(GetType(Boolean)) Then
            If CBool(data) Then
                Return Decimal.One
            Else
                Return Decimal.Zero
            End If
        End If
        Return Decimal.Zero
    End Function

    ''' <summary>
    ''' Only a Decimal above zero gives True; zero, negatives and every other type, Integer
    ''' included, give False.
    ''' </summary>
    Public Shared Function ConvertDecimalToBoolean(ByVal data As Object) As Boolean
        If IsNothing(data) Then
            Return False
        End If

        Dim dataType As Type = data.GetType
        If dataType.Equals(GetType(Decimal)) Then
            If data > 0 Then
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function
End Class
