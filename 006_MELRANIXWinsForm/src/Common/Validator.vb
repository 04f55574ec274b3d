' Shared input checks for form fields, each returning True when the value passes and otherwise
' adding a message to the caller's MessageList rather than throwing. Because of this a form can
' run many checks in a row and show every problem at once. The checks cover required and
' must-be-blank values, length limits, dates with year bounds, digit counts of numbers, combo
' selections, date order and a simple e-mail syntax test. The control-based overloads of ChkEmpty
' and ChkDdlEmpty also hand the control to the message list along with the text. Most object-based
' checks wrap their conversion in Try and treat any exception as a failed check with the same
' message.
Imports Infrastructure

Namespace Common
Public Class Validator
    ''' <summary>
    ''' Inclusive year bounds for ChkDate; both are also inserted into its out-of-range message.
    ''' </summary>
    Private Const YEAR_MAX As Integer = 2999
    Private Const YEAR_MIN As Integer = 1900

    Public Shared Function ChkEmpty(ByVal TxtBox As TextBox, ByVal FieldName As String, ByVal messageList As MELRANIX.WinsForm.Common.Message.MessageList) As Boolean
        ' Whitespace-only text counts as empty, the same as no text at all.
        If Trim(TxtBox.Text) = "" Then
            messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0001), FieldName), TxtBox)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Any exception while converting the value is treated the same as an empty value.
    ''' </summary>
    Public Shared Function ChkEmpty(ByVal RangeValue As Object, ByVal FieldName As String, ByVal messageList As MELRANIX.WinsForm.Common.Message.MessageList) As Boolean
        Try

            If Trim(Formatter.ReplaceNullString(RangeValue)) = "" Then
                messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0001), FieldName))
                Return False
            End If
        Catch ex As Exception
            messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0001), FieldName))
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The reverse of ChkEmpty: it passes only when the value is blank, and otherwise names both
    ''' fields in MSG0029.
    ''' </summary>
    Public Shared Function ChkNotEmpty(ByVal RangeValue As Object, ByVal FieldName As String, ByVal FieldName2 As String, ByVal messageList As MELRANIX.WinsForm.Common.Message.MessageList) As Boolean
        Try

            If Trim(Formatter.ReplaceNullString(RangeValue)) = "" Then
                Return True
            Else
                messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0029), FieldName, FieldName2))
                Return False
            End If
        Catch ex As Exception
            messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0029), FieldName, FieldName2))
            Return False
        End Try
    End Function

    Public Shared Function ChkLength(ByVal RangeValue As Object, ByVal MaxLength As Integer, ByVal FieldName As String, ByVal messageList As MELRANIX.WinsForm.Common.Message.MessageList) As Boolean
        Try

            ' The length is taken without trimming, and a length equal to MaxLength passes; for
            ' example, with MaxLength 10 an 11-character value fails.
            If Formatter.ReplaceNullString(RangeValue).Length > MaxLength Then
                messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0024), FieldName, MaxLength))
                Return False
            End If
        Catch ex As Exception
            messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0024), FieldName, MaxLength))
            Return False
        End Try

        Return True
    End Function

    Public Shared Function ChkDate(ByVal RangeValue As Object, ByVal FieldName As String, ByVal messageList As MELRANIX.WinsForm.Common.Message.MessageList) As Boolean
        Try
            ' Date.Parse uses the current culture. Text that does not parse falls to the catch and
            ' gives MSG0015, while a parsed date outside the year bounds gives MSG0016;
            ' "1899-12-31", for example, fails the YEAR_MIN check.
            Dim dt As Date = Date.Parse(RangeValue)
            If dt.Year < YEAR_MIN Then
                messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0016), FieldName, YEAR_MIN, YEAR_MAX))
                Return False
            End If

            If dt.Year > YEAR_MAX Then
                messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0016), FieldName, YEAR_MIN, YEAR_MAX))
                Return False
            End If

        Catch ex As Exception
            messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0015), FieldName))
            Return False
        End Try

        Return True
    End Function

    Public Shared Function ChkNumber(ByVal TxtBox As TextBox, ByVal totalDigits As Integer, ByVal decimalPlaces As Integer, ByVal FieldName As String, ByVal messageList As MELRANIX.WinsForm.Common.Message.MessageList) As Boolean
        ' Delegates with the text only, so, unlike the TextBox overload of ChkEmpty, this check
        ' does not pass the control to the message list.
        Return ChkNumber(TxtBox.Text, totalDigits, decimalPlaces, FieldName, messageList)
    End Function

    Public Shared Function ChkNumber(ByVal RangeValue As Object, ByVal totalDigits As Integer, ByVal decimalPlaces As Integer, ByVal FieldName As String, ByVal messageList As MELRANIX.WinsForm.Common.Message.MessageList) As Boolean
        Try

            ' The value is formatted with the invariant culture, so the decimal separator is
            ' always "." whatever the user's locale is. A value with no fractional part, such as
            ' 12.0, becomes "12" and has no "." at all.
            Dim tmpVal As String = Convert.ToString(Formatter.ParseDoubleObj(RangeValue), System.Globalization.CultureInfo.InvariantCulture)

            Dim i As Integer = tmpVal.LastIndexOf(".")
            Dim wholeNum As String
            Dim decimalNum As String
            Dim arr() As String

            If Not i = -1 Then
                ' When no decimals are allowed, any fractional part fails the check at once.
                If decimalPlaces = 0 Then Throw New Exception
                arr = tmpVal.Split(".")
                wholeNum = arr(0)
                decimalNum = arr(1)
            Else
                wholeNum = tmpVal
                decimalNum = ""
            End If


            ' Each Throw jumps to the catch, which picks the message. With totalDigits 5 and
            ' decimalPlaces 2, 123.45 passes, while 1234.5 fails because the whole part has 4
            ' digits and only 3 are allowed. A minus sign counts toward the length of the whole
            ' part.
            If wholeNum.Length > totalDigits - decimalPlaces Then Throw New Exception
            If decimalNum.Length > decimalPlaces Then Throw New Exception

            Return True
        Catch ex As Exception

            ' The integer-style message MSG0017 is used when decimalPlaces is 0, and the message
            ' that includes the decimals, MSG0018, is used otherwise.
            If decimalPlaces = 0 Then
                messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0017), FieldName, totalDigits))
            Else
                messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0018), FieldName, totalDigits, decimalPlaces))
            End If
            Return False
        End Try
    End Function

    Public Shared Function ChkDdlEmpty(ByVal CbxBox As ComboBox, ByVal FieldName As String, ByVal messageList As MELRANIX.WinsForm.Common.Message.MessageList) As Boolean


        ' SelectedIndex -1 means nothing is chosen. A chosen item whose text trims to blank, such
        ' as an empty placeholder entry, also fails.
        If CbxBox.SelectedIndex <> -1 AndAlso Not Trim(CbxBox.Items(CbxBox.SelectedIndex)) = "" Then
            Return True
        Else
            messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0002), FieldName), CbxBox)
            Return False
        End If
    End Function

    Public Shared Function CheckDate2AfterOrEqualDate1(ByVal dt1 As DateTime, ByVal fieldName1 As String, ByVal dt2 As DateTime, ByVal fieldName2 As String, ByVal messageList As MELRANIX.WinsForm.Common.Message.MessageList) As Boolean
        ' Equal values pass. The comparison is on the full DateTime, so on the same day an earlier
        ' time in dt2 fails.
        If dt1.CompareTo(dt2) > 0 Then
            messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0033), fieldName1, fieldName2))
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' A blank address passes when it is not required. When it is required, it adds MSG0001, or
    ''' MSG0032 with the row number. Passing rowNo switches every message to its row-specific form.
    ''' </summary>
    Public Shared Function chkEmail(ByVal field As String, ByVal fieldName As String, ByVal required As Boolean, ByVal messageList As MELRANIX.WinsForm.Common.Message.MessageList, Optional ByVal rowNo As String = Nothing) As Boolean
        Dim str As String = field.ToLower
        str = Formatter.ReplaceNullString(str).Trim
        Dim flag As Int32
        Dim inda, indp, indap As Int32
        Dim colonIndex, spaceIndex As Int32
        Dim username As String
        Dim domain As String
        If String.Compare(str, "") <> 0 Then
            flag = 0
            inda = str.IndexOf("@")
            indp = str.IndexOf(".")
            indap = str.LastIndexOf("@")

            colonIndex = str.IndexOf(":")
            spaceIndex = str.IndexOf(" ")

            If indp < inda Then
                indp = str.Substring(inda + 1, str.Length - inda - 1).IndexOf(".")
                If Not indp = -1 Then
                    indp = inda + 1 + indp
                End If
            End If

            ' The address is rejected if it has no "@", no "." after the "@", a "." right after
            ' the "@" (as in "a@.com"), a leading "@", more than one "@", or any ":".
            If inda = -1 Or indp = -1 Or indp - inda = 1 Or inda = 0 Or Not indap = inda Or colonIndex >= 0 Then
                flag = 1
            Else
                username = str.Substring(0, inda)
                domain = str.Substring(inda + 1, str.Length - inda - 1)
                ' The user part and the domain are each checked against HasNoSpecialChar, and a
                ' listed character in either one rejects the address.
                If flag = 0 And (HasNoSpecialChar(username) = False Or HasNoSpecialChar(domain) = False) Then
                    flag = 1
                End If
            End If

            If flag > 0 Then
                If rowNo Is Nothing Then
                    messageList.AddMessage(Message.MessageHelper.GetMessageText(MessageId.MSG0034))
                Else
                    messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0030), rowNo))
                End If
                Return False
            End If
            Return True

        ElseIf required Then
            If rowNo Is Nothing Then
                messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0001), fieldName))
            Else
                messageList.AddMessage(String.Format(Message.MessageHelper.GetMessageText(MessageId.MSG0032), fieldName, rowNo))
            End If

            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns False as soon as any character of value appears in the list below, and True for an
    ''' empty value.
    ''' </summary>
    Private Shared Function HasNoSpecialChar(ByVal value As String) As Boolean

        Dim str As String = "'\<>!$%^&#,()@"
        Dim temp As String
        Dim i As Integer
        Dim flag As Boolean = True
        i = 0

        For i = 0 To value.Length - 1 And flag
            temp = value.Chars(i)
            If str.IndexOf(temp) >= 0 Then
                flag = False
            End If
        Next i


        Return flag

    End Function

End Class
End Namespace
