' Shared date helpers: an inclusive day count, year length, configured format lookups and
' DateTimePicker setup.
Imports System.Windows.Forms

Public Class DateUtility

    ''' <summary>
    ''' Accepts DD-MMM-YYYY with the month in upper, title or lower case and years 1600 to 9999. It
    ''' rejects day 31 in 30-day months and 29 or 30 February, except 29 February in leap years,
    ''' where century years qualify only when divisible by 400.
    ''' </summary>
    Public Const DateValidatorExpression As String = "^((31(?!-(FEB|APR|JUN|SEP|NOV|Feb|Apr|Jun|Sep|Nov|feb|apr|jun|sep|nov)))|((30|29)(?!-(FEB|Feb|feb)))|(29(?=-(FEB|Feb|feb)-(((1[6-9]|[2-9]\d)(0[48]|[2468][048]|[13579][26])|((16|[2468][048]|[3579][26])00)))))|(0?[1-9])|1\d|2[0-8])-(JAN|FEB|MAR|MAY|APR|JUL|JUN|AUG|OCT|SEP|NOV|DEC|Jan|Feb|Mar|May|Apr|Jul|Jun|Aug|Oct|Sep|Nov|Dec|jan|feb|mar|may|apr|jul|jun|aug|oct|sep|nov|dec)-((1[6-9]|[2-9]\d)\d{2})$"
    Public Const DateValidatorErrMsg As String = "Format: DD-MMM-YYYY"
    Public Shared ReadOnly DateTimePickerFormat As String = "dd/MM/yyyy"

    Public Shared Function CountDaysBetween(ByVal date1 As Date, ByVal date2 As Date) As Double
        If (date2 < date1) Then
            Return 0
        Else
            ' Counts both ends: 1 Jan to 3 Jan gives 3, the same day gives 1, and an end before
            ' the start gives 0. Only whole days of the difference count.
            Return (date2.Subtract(date1).Days + 1)
        End If
    End Function

    Public Shared Function GetDaysInYear(ByVal date1 As Date) As Integer
        If Date.IsLeapYear(date1.Year) Then
            Return 366
        Else
            Return 365
        End If
    End Function

    Public Shared Function FormatDate(ByVal strDate As String) As String

        Return strDate
    End Function

    Public Shared Function GetDefaultDateFormat() As String
        Return Resource.ConfigManager.GetConfig("DEFAULT_DATE_FORMAT")
    End Function

    Public Shared Function GetDefaultTimeFormat() As String
        Return Resource.ConfigManager.GetConfig("DEFAULT_TIME_FORMAT")
    End Function

    Public Shared Function GetDefaultDateTimeFormat() As String
        ' The date and time formats are joined by one space.
        Return Resource.ConfigManager.GetConfig("DEFAULT_DATE_FORMAT") & " " & Resource.ConfigManager.GetConfig("DEFAULT_TIME_FORMAT")
    End Function

    Public Shared Sub FormatDateTimePicker(ByVal picker As DateTimePicker)
        picker.CustomFormat = DateTimePickerFormat
        picker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
    End Sub
End Class
