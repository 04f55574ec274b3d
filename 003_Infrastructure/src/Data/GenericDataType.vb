Namespace Data
    ''' <summary>	
    ''' Classes containing global field definitions and function management
    ''' </summary>	
    ''' <remarks>	
    ''' To define common data types and some management functions
    ''' </remarks>	
    Public Class GenericDataType

#Region "Declarations"

        ''' <summary>	
        ''' Specifies the standard or common data types used in the system.	
        ''' </summary>	
        Public Enum GDType
            ''' <summary>
            ''' Specifies <b>String</b> type in terms of the system data types.
            ''' </summary>
            GDTString
            ''' <summary>
            ''' Specifies <b>Date</b> type in terms of the system data types.
            ''' </summary>
            GDTDate
            ''' <summary>
            ''' Specifies <b>DateTime</b> type in terms of the system data types.
            ''' </summary>
            GDTDateTime
            ''' <summary>
            ''' Specifies all standard <b>Number</b> types in terms of the system data types.
            ''' </summary>
            GDTNumber
            ''' <summary>
            ''' Specifies <b>Object</b> type in terms of the system data types. i.e. a type can not be categorized in any types specified above.
            ''' </summary>
            GDTObject
            ''' <summary>
            ''' Text fields of the file layouts: the same as <b>GDTString</b>.
            ''' </summary>
            GDText = GDTString
        End Enum

#End Region

        ''' <summary>	
        ''' Converts the system type to the standard data type specified.	
        ''' </summary>	
        ''' <param name="sourceType">
        ''' Type will be converted.
        ''' </param>
        ''' <returns>
        ''' <b>GenericDataType.GDType</b> value which is suitably converted from the type specified.
        ''' </returns>	
        Public Shared Function ToGenericDataType(ByVal sourceType As Type) As GenericDataType.GDType
            ' Char is grouped with String, so a single character is written and compared as text.
            If sourceType.Equals(GetType(String)) Or sourceType.Equals(GetType(Char)) Then
                Return GDType.GDTString

                'Add DateTime type
            ElseIf String.Compare(sourceType.FullName, "System.DateTime", True) = 0 Then
                Return GDType.GDTDateTime

            ElseIf sourceType.Equals(GetType(Date)) Then
                Return GDType.GDTDate

            ElseIf sourceType.Equals(GetType(Integer)) Or sourceType.Equals(GetType(Long)) Or sourceType.Equals(GetType(Single)) Or sourceType.Equals(GetType(Double)) Or sourceType.Equals(GetType(Decimal)) Then
                Return GDType.GDTNumber

            Else
                Return GDType.GDTObject
            End If
        End Function

        ''' <summary>	
        ''' Verifies if two given objects are equal in value	
        ''' </summary>	
        ''' <param name="value1">
        ''' Object to be compared
        ''' </param>
        ''' <param name="value2">
        ''' Object to be compared
        ''' </param>
        ''' <returns>
        ''' Boolean value indicating if 2 specified objects are considered equal.
        ''' </returns>	
        ''' <remarks>
        ''' This function considered to objects equal if they are in the same generic data type <b>GDType</b>, and their values are the same. 
        ''' </remarks>
        Public Shared Function AreEqual(ByVal value1 As Object, ByVal value2 As Object) As Boolean
            Dim dec1 As Object, dec2 As Object

            If value1 Is Nothing Or value2 Is Nothing Then
                ' Two Nothing values are equal, and Nothing never equals a non-Nothing value.
                If Not (value1 Is Nothing And value2 Is Nothing) Then Return False
            Else
                If GenericDataType.ToGenericDataType(value1.GetType) = GenericDataType.GDType.GDTNumber AndAlso _
                   GenericDataType.ToGenericDataType(value2.GetType) = GDType.GDTNumber Then

                    ' Both sides are converted to Decimal, so Integer 1 equals Double 1.0. A
                    ' Double beyond Decimal range, such as 1E+30, makes CDec throw
                    ' OverflowException.
                    If GetType(Decimal).Equals(value1.GetType) Then dec1 = value1 Else dec1 = CDec(value1)
                    If GetType(Decimal).Equals(value2.GetType) Then dec2 = value2 Else dec2 = CDec(value2)

                    If Not dec1.Equals(dec2) Then Return False

                Else
                    ' Everything else is compared as trimmed, lower-cased text. For example, "Abc
                    ' " equals "abc", and the String "1" equals the Integer 1.
                    Try
                        If Not (LCase(Trim(CStr(value1))) = LCase(Trim(CStr(value2)))) Then Return False
                    Catch ex As InvalidCastException
                        Return value1.Equals(value2)
                    End Try
                End If
            End If

            Return True
        End Function

    End Class
End Namespace
