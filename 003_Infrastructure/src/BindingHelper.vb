' Converts between raw data values, often DBNull-bearing database fields, and what UI controls
' show: check states, date strings, list indexes and masked text, and it parses date strings back
' into dates. Input values pass through Formatter.ReplaceDBNull first, so DBNull is treated like
' Nothing. Date formats come from the FMT_DATE and FMT_TIME config keys, with built-in fallbacks
' when a key returns Nothing. The short overloads work out a format and delegate to the overloads
' that take one.
Imports System.Data
Imports Infrastructure.Resource


''' <summary>
''' Binding value to textbox
''' </summary>
Public Class BindingHelper
    
    Public Shared Function BindToCheckBox(ByVal value As Object, ByVal valueForChecked As Object) As Boolean
        ' A null or DBNull value, or no checked value, means unchecked; otherwise the late-bound =
        ' decides, so only a value equal to valueForChecked checks the box.
        If Formatter.ReplaceDBNull(value) Is Nothing Or valueForChecked Is Nothing Then
            Return False
        End If

        If value = valueForChecked Then
            Return True
        End If

        Return False
    End Function

    Public Shared Function BindToDateBox(ByVal value As Object) As String
        Dim format As String = ConfigManager.GetConfig("FMT_DATE")
        If format Is Nothing Then
            format = "yyyy-MM-dd"
        End If
        Return BindingHelper.BindToDateBox(value, format)
    End Function

    Public Shared Function BindToDatetimeBox(ByVal value As Object) As String
        Dim fmtDate As String = ConfigManager.GetConfig("FMT_DATE")
        Dim fmtTime As String = ConfigManager.GetConfig("FMT_TIME")
        Dim format As String
        ' If either key is missing, both are dropped for the full default, so a custom date is
        ' never mixed with the default time.
        If fmtDate Is Nothing OrElse fmtTime Is Nothing Then
            format = "yyyy-MM-dd HH:mm:ss"
        Else
            format = fmtDate + " " + fmtTime
        End If
        Return BindingHelper.BindToDateBox(value, format)
    End Function

    Public Shared Function BindToDateBox(ByVal value As Object, ByVal format As String) As String
        ' Null and DBNull give Nothing so the box shows empty; any other value must convert with
        ' CDate before it is formatted.
        If Formatter.ReplaceDBNull(value) Is Nothing Then
            Return Nothing
        Else
            Return CDate(value).ToString(format)
        End If
    End Function

    ''' <summary>
    ''' Return index of list which match the value
    ''' </summary>
    Public Shared Function BindToSelection(ByVal value As Object, ByVal valueList As DataTable, ByVal valueMemberName As String) As Integer
        If Formatter.ReplaceDBNull(value) Is Nothing Or valueList Is Nothing Then
            Return -1
        End If

        ' A linear scan returns the zero-based index of the first row whose valueMemberName column
        ' equals value, or -1 if none match.
        For i As Integer = 0 To valueList.Rows.Count - 1
            If value = valueList.Rows(i)(valueMemberName) Then
                Return i
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Return index of list which match the value
    ''' </summary>
    Public Shared Function BindToSelection(ByVal value As Object, ByVal valueList As DataView, ByVal valueMemberName As String) As Integer
        If Formatter.ReplaceDBNull(value) Is Nothing Or valueList Is Nothing Then
            Return -1
        End If

        ' Indexes follow the view's current sort and filter, not the row order of the underlying
        ' table.
        For i As Integer = 0 To valueList.Count - 1
            If value = valueList.Item(i)(valueMemberName) Then
                Return i
            End If
        Next

        Return -1
    End Function

    Public Shared Function BindToMasked(ByVal value As Object) As String
        Return BindingHelper.BindToMasked(Formatter.ReplaceDBNull(value), "*"c)
    End Function

    Public Shared Function BindToMasked(ByVal value As Object, ByVal mask As Char) As String
        If Formatter.ReplaceDBNull(value) Is Nothing Then
            Return Nothing
        End If

        Dim data As String = CType(value, String)
        ' The output has one mask character per character of the value, so "abc" gives "***"; the
        ' builder starts with one mask and the loop adds Length - 1 more.
        Dim s As New System.Text.StringBuilder(CStr(mask))

        For i As Integer = 1 To data.Length - 1
            s.Append(CStr(mask))
        Next

        Return s.ToString()
    End Function

    Public Shared Function BindFromDateBox(ByVal dateStr As String, ByVal format As String)
        If dateStr Is Nothing OrElse dateStr.Length = 0 OrElse format Is Nothing Then
            Return Nothing
        End If

        Dim dtfinfo As New System.Globalization.DateTimeFormatInfo
        ' Setting the custom format as FullDateTimePattern and parsing with the "F" specifier
        ' makes ParseExact require exactly that pattern; a string that does not match throws
        ' FormatException.
        dtfinfo.FullDateTimePattern = format
        Return Date.ParseExact(dateStr, "F", dtfinfo)
    End Function

    Public Shared Function BindFromDateBox(ByVal dateStr As String)
        Dim format As String = ConfigManager.GetConfig("FMT_DATE")
        If format Is Nothing Then
            format = "yyyy-MM-dd"
        End If
        Return BindingHelper.BindFromDateBox(dateStr, format)
    End Function

    Public Shared Function BindFromDatetimeBox(ByVal dateStr As String)
        Dim fmtDate As String = ConfigManager.GetConfig("FMT_DATE")
        Dim fmtTime As String = ConfigManager.GetConfig("FMT_TIME")
        Dim format As String
        If fmtDate Is Nothing OrElse fmtTime Is Nothing Then
            format = "yyyy-MM-dd HH:mm:ss"
        Else
            format = fmtDate + " " + fmtTime
        End If
        Return BindingHelper.BindFromDateBox(dateStr, format)
    End Function
End Class
