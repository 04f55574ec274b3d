Namespace Data
    ''' <summary>	
    ''' Represents important property of a generic database table field.	
    ''' </summary>	
    <Serializable()> Public Class RecordFieldObject

        ''' <summary>
        ''' When RecordObject builds this object, FieldName is the class field name with the FLD_
        ''' prefix removed and upper-cased. For example, FLD_Amount becomes AMOUNT.
        ''' </summary>
        Public FieldName As String
        Public DataType As GenericDataType.GDType
        Public PrimaryKey As Boolean = False

        'Stores the string format of generic fields
        ''' <summary>
        ''' The format string of the field (a date or number pattern)
        ''' </summary>
        ''' <remarks>
        ''' It can be one of those types
        ''' <list type="">
        ''' <listheader>
        ''' <item>yyyy-MM-dd-hh:mm:ss</item>
        ''' <item>12.##</item>
        ''' <item>Any other formats</item>
        ''' </listheader>
        ''' </list>
        ''' </remarks>
        Public FieldSpec As String

        'Field length for fixed length files
        Protected m_Length As Integer

        ''' <summary>
        ''' Constructor. Initializes object and assigns relevant information.
        ''' </summary>
        ''' <param name="fieldName">
        ''' Database field name.
        ''' </param>
        ''' <param name="dataType">
        ''' Database field's data type.
        ''' </param>
        Public Sub New(ByVal fieldName As String, ByVal dataType As GenericDataType.GDType)
            Me.FieldName = fieldName
            Me.DataType = dataType
        End Sub

        'Field length for fixed length files
        Public Property Length() As Integer
            Get
                Return m_Length
            End Get
            Set(ByVal Value As Integer)
                ' Negative lengths are stored as 0 because fixed-width output pads each value to
                ' this length, and PadRight throws on a negative width.
                If Value >= 0 Then
                    m_Length = Value
                Else
                    m_Length = 0
                End If
            End Set
        End Property
    End Class
End Namespace
