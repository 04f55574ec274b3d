Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports System.Configuration
Imports Infrastructure.Data
Imports Infrastructure.Logging
Imports Infrastructure.Objects

Namespace Data
    ''' <summary>	
    ''' Contains information about file layout which specifies how to read/write the data lines from the text/CSV file.
    ''' </summary>	
    <Serializable()> Public Class FileLayoutObject

#Region "Declarations"

        Protected m_EndOfLine As String
        Protected m_EndOfFile As String
        Protected m_ColumnSeparater As Char
        ''' <summary>
        ''' Identifiers are held as String even though the properties use Char. Nothing means values
        ''' of that type are written without surrounding identifiers.
        ''' </summary>
        Protected m_TextIdentifier As String
        Protected m_NumericIdentifier As String
        Protected m_DateIdentifier As String
        Protected m_DateFormat As String

        Protected m_TextNull As String
        Protected m_NumericNull As String
        Protected m_DateNull As String

        ''' <summary>
        ''' The order of this list is the column order of every written line.
        ''' </summary>
        Protected m_Fields As New ArrayList()

        Public Enum FileLayoutType
            CSV
            FixedLength
        End Enum

        Protected m_Type As FileLayoutType

#End Region

        ''' <summary>	
        ''' Default constructor. Assigns default values to the class members.	
        ''' </summary>	
        ''' <remarks>	
        ''' The column separator is a comma, the null string for text and numeric is none.
        ''' </remarks>	
        Public Sub New()
            Me.m_ColumnSeparater = ","c
            Me.m_TextIdentifier = Nothing

            Me.m_TextNull = Nothing
            Me.m_NumericNull = Nothing
            Me.m_DateNull = Nothing

            Me.m_EndOfLine = vbCrLf

            Me.m_Type = FileLayoutType.CSV

            ' This is assigned through the property, so Nothing resolves to the
            ' DEFAULT_DATE_FORMAT app setting, or "yyyy-MM-dd" when that setting is absent.
            Me.DateFormat = Nothing
        End Sub

        ''' <summary>	
        ''' Adds the data field specified to the file layout's field collection.	
        ''' </summary>	
        ''' <param name="field">
        ''' Contains information of the new added field.
        ''' </param>
        ''' <returns>
        ''' Integer value which is the position of the field added in the collection
        ''' </returns>	
        Public Function AddFileField(ByVal field As RecordFieldObject) As Integer
            If field Is Nothing Then Return -1
            Return Me.m_Fields.Add(field)
        End Function

        ''' <summary>	
        ''' Removes the file field specified from the field collection.
        ''' </summary>	
        ''' <param name="field">
        ''' Contains information of the field will be removed from the collection.
        ''' </param>	
        Public Sub RemoveFileField(ByVal field As RecordFieldObject)
            Me.m_Fields.Remove(field)
        End Sub

        ''' <summary>	
        ''' Removes the file field specified at the position pointed by the index from the field collection.
        ''' </summary>	
        ''' <param name="idx">
        ''' Index used to locate the RecordFieldObject which results in the removing operation.
        ''' </param>
        Public Sub RemoveFileField(ByVal idx As Integer)
            Me.m_Fields.RemoveAt(idx)
        End Sub

        Public Property ColumnSeparater() As Char
            Get
                Return Me.m_ColumnSeparater
            End Get
            Set(ByVal value As Char)
                Select Case value
                    ' A space cannot be the separator and is replaced with a comma.
                    Case " "c
                        Me.m_ColumnSeparater = ","c
                    Case Else
                        Me.m_ColumnSeparater = value
                End Select
            End Set
        End Property

        Public Property TextIdentifier() As Char
            Get
                Return Me.m_TextIdentifier
            End Get
            Set(ByVal value As Char)
                Select Case value
                    ' A space is taken to mean that no identifier is used.
                    Case " "c
                        Me.m_TextIdentifier = Nothing
                    Case Else
                        Me.m_TextIdentifier = value
                End Select
            End Set
        End Property

        Public Property NumericIdentifier() As Char
            Get
                Return Me.m_NumericIdentifier
            End Get
            Set(ByVal value As Char)
                Select Case value
                    Case " "c
                        Me.m_NumericIdentifier = Nothing
                    Case Else
                        Me.m_NumericIdentifier = value
                End Select
            End Set
        End Property

        Public Property DateIdentifier() As Char
            Get
                Return Me.m_DateIdentifier
            End Get
            Set(ByVal value As Char)
                Select Case value
                    Case " "c
                        Me.m_DateIdentifier = Nothing
                    Case Else
                        Me.m_DateIdentifier = value
                End Select
            End Set
        End Property

        Public Property DateFormat() As String
            Get
                Return Me.m_DateFormat
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then
                    Me.m_DateFormat = ConfigurationManager.AppSettings("DEFAULT_DATE_FORMAT")
                Else
                    Me.m_DateFormat = Value
                End If
                ' Only a missing value falls back here. An empty string from configuration is kept
                ' as the format.
                If Me.m_DateFormat Is Nothing Then Me.m_DateFormat = "yyyy-MM-dd"
            End Set
        End Property


        Public Property EndOfLine() As String
            Get
                Return Me.m_EndOfLine
            End Get
            Set(ByVal value As String)
                Me.m_EndOfLine = value
            End Set
        End Property

        Public Property EndOfFile() As String
            Get
                Return Me.m_EndOfFile
            End Get
            Set(ByVal value As String)
                Me.m_EndOfFile = value
            End Set
        End Property

        Protected Function FormatOutputValue(ByVal value As String, ByVal recFldObj As RecordFieldObject) As String
            Select Case Me.m_Type
                Case FileLayoutType.CSV
                    Return value
                ' Values shorter than Length are padded on the right with spaces. Longer values
                ' are kept whole, which shifts every later column of the line.
                Case FileLayoutType.FixedLength
                    If value Is Nothing Then
                        ' A null value becomes Length spaces, or "" when Length is 0.
                        Return String.Empty.PadRight(recFldObj.Length)
                    Else
                        Return value.PadRight(recFldObj.Length)
                    End If
                Case Else
                    Return Nothing
            End Select

        End Function

        Protected Function FormatTextValue(ByVal value As String, ByVal recFldObj As RecordFieldObject) As String
            Dim formatedValue As String
            If value Is Nothing Then
                formatedValue = Me.m_TextNull
            Else
                formatedValue = value
            End If

            If Me.m_TextIdentifier Is Nothing Then
                If Not formatedValue Is Nothing AndAlso formatedValue.IndexOf(Me.ColumnSeparater) >= 0 Then
                    ' Without an identifier, a separator inside the text could not be told apart
                    ' from a column boundary, so output stops with an error. The check runs for
                    ' fixed-width layouts too.
                    Throw New Exception("Cannot identify column without text identifier")
                End If
                Return Me.FormatOutputValue(formatedValue, recFldObj)
            Else
                If Not formatedValue Is Nothing Then
                    ' Embedded identifiers are doubled. With " as identifier, He said "hi" is
                    ' written as "He said ""hi""".
                    formatedValue = formatedValue.Replace(Me.m_TextIdentifier, Me.m_TextIdentifier & Me.m_TextIdentifier)
                End If
                ' The identifiers count toward the fixed-width Length. A null text with an
                ' identifier is written as the two identifiers alone, for example "".
                Return Me.FormatOutputValue(Me.m_TextIdentifier & formatedValue & Me.m_TextIdentifier, recFldObj)
            End If

        End Function

        Protected Function FormatNumericValue(ByVal value As Object, ByVal nFormat As String, ByVal recFldObj As RecordFieldObject) As String
            Dim formatedValue As String
            If value Is Nothing Then
                formatedValue = Me.m_NumericNull
            ElseIf nFormat Is Nothing Then
                ' Without FieldSpec, the value's own string conversion is used.
                formatedValue = CType(value, String)
            Else
                ' FieldSpec is applied through Decimal, so 12.5 with "0.00" gives 12.50. The
                ' decimal separator follows the current culture.
                formatedValue = CType(value, Decimal).ToString(nFormat)
            End If

            If Me.m_NumericIdentifier Is Nothing Then
                ' Numeric values are not escaped or checked for the separator.
                Return Me.FormatOutputValue(formatedValue, recFldObj)
            Else
                Return Me.FormatOutputValue(Me.m_NumericIdentifier & formatedValue & Me.m_NumericIdentifier, recFldObj)
            End If

        End Function

        Protected Function FormatDateValue(ByVal value As Object, ByVal nFormat As String, ByVal recFldObj As RecordFieldObject) As String
            Dim formatedValue As String
            If value Is Nothing Then
                formatedValue = Me.m_DateNull
            ElseIf nFormat Is Nothing Then
                ' FieldSpec takes precedence over DateFormat, and DateFormat applies only when
                ' FieldSpec is Nothing.
                formatedValue = CType(value, Date).ToString(Me.m_DateFormat)
            Else
                formatedValue = CType(value, Date).ToString(nFormat)
            End If

            If Me.m_DateIdentifier Is Nothing Then
                Return Me.FormatOutputValue(formatedValue, recFldObj)
            Else
                Return Me.FormatOutputValue(Me.m_DateIdentifier & formatedValue & Me.m_DateIdentifier, recFldObj)
            End If
        End Function

        Public Overridable Function Write(ByVal rec As RecordObject) As String
            Dim elmts As New ArrayList()
            Dim recFldObj As RecordFieldObject
            Dim hasValue As Boolean

            For Each recFldObj In Me.m_Fields
                ' Lookup is by exact name. A layout field whose FieldName is not upper-case finds
                ' no record field and is written as null.
                hasValue = rec.HasDataField(recFldObj.FieldName)

                Select Case recFldObj.DataType
                    Case GenericDataType.GDType.GDTDate, GenericDataType.GDType.GDTDateTime
                        If hasValue Then
                            elmts.Add(Me.FormatDateValue(rec.DataFieldValue(recFldObj.FieldName), recFldObj.FieldSpec, recFldObj))
                        Else
                            elmts.Add(Me.FormatDateValue(Nothing, recFldObj.FieldSpec, recFldObj))
                        End If

                    Case GenericDataType.GDType.GDTNumber
                        If hasValue Then
                            elmts.Add(Me.FormatNumericValue(rec.DataFieldValue(recFldObj.FieldName), recFldObj.FieldSpec, recFldObj))
                        Else
                            elmts.Add(Me.FormatNumericValue(Nothing, recFldObj.FieldSpec, recFldObj))
                        End If

                    Case GenericDataType.GDType.GDTString
                        If hasValue Then
                            elmts.Add(Me.FormatTextValue(CStr(rec.DataFieldValue(recFldObj.FieldName)), recFldObj))
                        Else
                            elmts.Add(Me.FormatTextValue(Nothing, recFldObj))
                        End If

                    Case Else
                        ' A GDTObject field aborts the whole line, and no partial output is
                        ' returned.
                        Throw New Exception("Data type not supported by the file layout object")
                End Select
            Next

            ' Fixed-width columns are joined with the separator too.
            Return String.Join(Me.m_ColumnSeparater, CType(elmts.ToArray(GetType(String)), String()))
        End Function

        ''' <summary>
        ''' Writes every record of the table as a line of text.
        ''' </summary>
        ''' <param name="tbl">
        ''' A <b>TableObject</b> instance containing information of data to be written.
        ''' </param>
        ''' <returns>
        ''' The resultant text, each record followed by the end of line string.
        ''' </returns>
        Public Overridable Function Write(ByVal tbl As TableObject) As String
            Dim sb As New StringBuilder, i As Integer

            For i = 0 To tbl.RecordCount - 1
                ' Every line, the last one included, ends with EndOfLine.
                sb.Append(Me.Write(tbl.Record(i)) & Me.m_EndOfLine)
            Next

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Writes lines of data from the table to the text file specified by its path.
        ''' </summary>
        ''' <param name="path">
        ''' The path to the file containing table data to be written.
        ''' </param>
        ''' <param name="tbl">
        ''' A <b>TableObject</b> instance containing information of data to be written to the file.
        ''' </param>
        ''' <returns>
        ''' Boolean value indicating if the writing process succeeded.
        ''' </returns>
        Public Overridable Function Write(ByVal path As String, ByVal tbl As TableObject, Optional ByVal exceptionThrown As Boolean = False) As Boolean
            Dim tw As TextWriter = Nothing

            Try
                ' StreamWriter creates or overwrites the file before any text is built, so a
                ' formatting error leaves an empty file behind.
                tw = New StreamWriter(path)
                tw.Write(Me.Write(tbl))
                Return True

            Catch ex As Exception
                If exceptionThrown Then Throw ex
                Return False

            Finally
                ' Close flushes the buffered text. Without it the file can stay incomplete.
                If Not tw Is Nothing Then tw.Close()
            End Try
        End Function

        Public Overridable Function Read(ByVal path As String, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean, ByVal encoding As System.Text.Encoding) As Boolean

        End Function

        ''' <summary>	
        ''' Reads the text/CSV file specified and stores information to a table in terms of a defined generic table.	
        ''' </summary>	
        ''' <param name="path">
        ''' File path to an existing text/CSV file to be read.
        ''' </param>
        ''' <param name="tbl">
        ''' <b>TableObject</b> instance to store information of data read from file.
        ''' </param>
        ''' <param name="exceptionThrown">
        ''' A boolean value specifies if the exception, errors, issued while reading is thrown.
        ''' </param>
        ''' <returns>
        ''' A boolean value indicates if the file is read successfully.
        ''' </returns>
        ''' <remarks>
        ''' If the exception is thrown during the reading process, every records in the table will be reverted, and the table columns are also cleared to nothing.
        ''' If the exception is not thrown, the incorrect lines from the file are just ignored.
        ''' </remarks>	
        Public Overridable Function Read(ByVal path As String, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean) As Boolean
            Dim tr As TextReader = Nothing, ex As Exception

            Try
                Logger.LogInfo(String.Format("Start to load text file data from {0} ...", path))

                tr = New StreamReader(path)
                ' The Finally block below still closes the reader and logs, even though this
                ' Return exits from inside Try.
                Return Me.Read(tr, tbl, exceptionThrown)

            Catch ex
                If exceptionThrown Then Throw ex
                Return False
            Finally
                If Not tr Is Nothing Then
                    tr.Close()
                End If
                Logger.LogInfo("Finished to load text file data")
            End Try

        End Function

        ''' <summary>
        ''' Reads lines of data from the text reader.
        ''' </summary>
        ''' <param name="tr">
        ''' <b>TextReader</b> object containing the data will be read. This data can be retrieved from the text file, memory stream.
        ''' </param>
        ''' <param name="tbl">
        ''' <b>TableObject</b> instance to store information of data read from reader.
        ''' </param>
        ''' <param name="exceptionThrown">
        ''' A boolean value specifies if the exception, errors, issued while reading is thrown.
        ''' </param>
        ''' <returns>
        ''' A boolean value indicates if the reader is read successfully.
        ''' </returns>
        Public Overridable Function Read(ByVal tr As TextReader, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean) As Boolean
            Dim ln As String, rec As RecordObject, ex As Exception

            Try
                Logger.LogInfo("Start to read lines ...")

                ln = tr.ReadLine
                Do While Not ln Is Nothing
                    ' The record is added before its line is decoded. If DecodeLine throws, that
                    ' record stays in the table, reading stops, and earlier records remain. A
                    ' blank line also produces a record.
                    rec = tbl.AddNewRecord
                    Me.DecodeLine(ln, rec)

                    ln = tr.ReadLine
                Loop

                Return True

            Catch ex
                If exceptionThrown Then Throw ex
                Return False

            Finally
                Logger.LogInfo("Finished to read lines")
            End Try
        End Function

        ''' <summary>
        ''' Derived layouts override this to fill rec from one line. The base implementation leaves
        ''' rec unchanged.
        ''' </summary>
        Public Overridable Sub DecodeLine(ByVal lineStr As String, ByVal rec As RecordObject)

        End Sub

        Protected Function GetIdentifier(ByVal dataType As GenericDataType.GDType) As String
            Select Case dataType
                Case GenericDataType.GDType.GDTDate, GenericDataType.GDType.GDTDateTime
                    Return Me.m_DateIdentifier
                Case GenericDataType.GDType.GDTNumber
                    Return Me.m_NumericIdentifier
                Case Else
                    Return Me.m_TextIdentifier
            End Select
        End Function

        Protected Function MakeText(ByVal fieldValue As String) As String
            If Formatter.IsEmpty(fieldValue) Then Return Nothing
            ' The configured text-null marker reads back as Nothing, matching what FormatTextValue
            ' writes for Nothing.
            If String.Compare(fieldValue, Me.m_TextNull) = 0 Then Return Nothing

            Return fieldValue

        End Function

        Protected Function RemoveIdentifier(ByVal fieldValue As String, ByVal dataType As GenericDataType.GDType) As String
            Select Case dataType
                Case GenericDataType.GDType.GDTDate, GenericDataType.GDType.GDTDateTime
                    If Formatter.IsEmpty(Me.m_DateIdentifier) Then Return fieldValue
                    Return Me.RemoveIdentifier(fieldValue, Me.m_DateIdentifier)

                Case GenericDataType.GDType.GDTNumber
                    If (Formatter.IsEmpty(Me.m_NumericIdentifier)) Then Return fieldValue
                    Return Me.RemoveIdentifier(fieldValue, Me.m_NumericIdentifier)

                Case Else
                    If (Formatter.IsEmpty(Me.m_TextIdentifier)) Then Return fieldValue
                    Return Me.RemoveIdentifier(fieldValue, Me.m_TextIdentifier)
            End Select
        End Function

        ''' <summary>
        ''' fieldValue must not be Nothing, because ToCharArray is called on it. Only the first
        ''' character of identifier is compared at the ends of the value.
        ''' </summary>
        Protected Function RemoveIdentifier(ByVal fieldValue As String, ByVal identifier As String) As String
            Dim sb As New StringBuilder(fieldValue), values As Char(), identify As Char

            'Assume that the string must begin and end with text identifier.
            values = fieldValue.ToCharArray
            identify = identifier

            'if the identifier is not complete text identifier...
            If values.Length - 1 <= 0 Then Return sb.ToString.Replace(identifier & identifier, identifier)

            'otherwise, remove identifier.
            If values(values.Length - 1) = identify Then sb.Remove(values.Length - 1, 1)
            If values(0) = identify Then sb.Remove(0, 1)

            'Remove extra text identifier for escape reason.
            Return sb.ToString.Replace(identifier & identifier, identifier)
        End Function

    End Class
End Namespace
