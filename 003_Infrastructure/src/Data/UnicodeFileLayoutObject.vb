' Moves records between text files and a TableObject, using the field list, separator and layout
' type held by the FileLayoutObject base. The path-based Read overloads open a StreamReader and
' pass it to the stream overload, which adds one record per line and fills it through DecodeLine.
' Write turns the table into text with the inherited Write and saves it. Each entry point either
' returns False on failure or rethrows, depending on exceptionThrown.
Imports System.Text
Imports System.IO
Imports System.Collections
Imports Infrastructure.Logging.Logger

Namespace Data
#Region " Encding Format "
    <System.Serializable()> _
    Public Class UnicodeFileLayoutObject
        Inherits FileLayoutObject
        Public isCSV As Boolean = False

        ''' <summary>
        ''' Overwrites any existing file and writes with Encoding.Default; the writer is closed in
        ''' Finally whether or not writing succeeds.
        ''' </summary>
        Public Overloads Function Write(ByVal path As String, ByVal tbl As TableObject, Optional ByVal exceptionThrown As Boolean = False) As Boolean
            Dim sw As StreamWriter = Nothing
            Try
                sw = New StreamWriter(path, False, Encoding.Default)
                sw.Write(Me.Write(tbl))
                Return True
            Catch ex As Exception
                If exceptionThrown Then
                    Throw ex
                Else
                    Return False
                End If
            Finally
                If sw IsNot Nothing Then
                    sw.Close()
                End If
            End Try
        End Function
        ' text read
        Public Overloads Function Read(ByVal path As String, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean, ByVal limitOfRecord As Integer) As Boolean
            Return Me.Read(path, tbl, exceptionThrown, limitOfRecord, Encoding.Default)
        End Function

        Public Overloads Function Read(ByVal path As String, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean, ByVal charSet As Encoding) As Boolean
            Return Me.Read(path, tbl, exceptionThrown, 0, charSet)
        End Function

        Public Overloads Function Read(ByVal path As String, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean) As Boolean
            Return Me.Read(path, tbl, exceptionThrown, 0, Encoding.Default)
        End Function


        ''' <summary>
        ''' A limitOfRecord of 0 means no limit. The reader detects a byte order mark, which then
        ''' takes priority over charSet. Start and finish are logged even when reading fails.
        ''' </summary>
        Public Overloads Function Read(ByVal path As String, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean, ByVal limitOfRecord As Integer, ByVal charSet As Encoding) As Boolean
            Dim sr As StreamReader = Nothing
            Try
                LogInfo(String.Format("Start to load text file data from {0} ...", path))

                sr = New StreamReader(path, charSet, True)
                Return Read(sr, tbl, exceptionThrown, limitOfRecord)
            Catch ex As Exception
                If exceptionThrown Then
                    Throw ex
                Else
                    Return False
                End If
            Finally
                If Not sr Is Nothing Then
                    sr.Close()
                End If

                LogInfo("Finished to load text file data")
            End Try
        End Function

        ''' <summary>
        ''' The limit is checked before each record is added, so a limit of 2 reads the first two
        ''' lines and stops at the third. Each record is added to the table before it is decoded, so
        ''' on a failure the records read so far, including the partly filled one, stay in tbl.
        ''' </summary>
        Public Overloads Function Read(ByVal sr As StreamReader, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean, ByVal limitOfRecord As Integer) As Boolean
            Dim curLine As String
            Dim curRecord As RecordObject
            Dim recNo As Integer
            Try
                LogInfo("Start to read lines ...")

                curLine = sr.ReadLine
                While curLine IsNot Nothing
                    If limitOfRecord <> 0 Then
                        If limitOfRecord <= recNo Then
                            Exit While
                        End If
                    End If

                    curRecord = tbl.AddNewRecord
                    Me.DecodeLine(curLine, curRecord)
                    curLine = sr.ReadLine
                    recNo += 1
                End While
                Return True
            Catch ex As Exception

                If exceptionThrown Then
                    Throw ex
                Else
                    Return False
                End If
            Finally
                LogInfo("Finished to read lines")
            End Try
        End Function


        ''' <summary>
        ''' CSV lines are split on the separator and tokens go to the layout's fields in order;
        ''' surplus tokens are ignored and fields without a token are left untouched. A token with
        ''' an odd number of the field type's identifier character is joined to the following
        ''' tokens, separator restored, until the count is even or the line runs out. With a comma
        ''' separator and a quote identifier, "a,b",c splits into "a and b" and c; the first two
        ''' rejoin as "a,b", and c goes to the next field. Fixed-length lines are cut from the front
        ''' by each field's Length and trimmed.
        ''' </summary>
        Public Overloads Sub DecodeLine(ByVal lineStr As String, ByVal rec As RecordObject)
            Dim identifyCount As Integer
            Dim ch As Char
            Dim fieldChars() As Char
            Dim identifierString As String
            Dim fieldText As String
            Dim separater() As Char
            separater = New Char(0) {Me.m_ColumnSeparater}
            Dim fld As RecordFieldObject
            Dim fldEnumerator As IEnumerator
            fldEnumerator = Me.m_Fields.GetEnumerator

            Dim i As Integer
            Select Case Me.m_Type
                Case FileLayoutType.CSV
                    Dim tokens() As String = lineStr.Split(separater)
                    For i = 0 To tokens.Length - 1
                        If fldEnumerator.MoveNext Then
                            fld = CType(fldEnumerator.Current, RecordFieldObject)
                            fieldText = tokens(i).TrimStart()
                            ' Blank tokens skip the identifier check.
                            If fieldText <> "" Then
                                fieldChars = fieldText.ToCharArray
                                identifyCount = -1
                                identifierString = GetIdentifier(fld.DataType)
                                ch = CChar(identifierString)
                                If Not Formatter.IsEmpty(identifierString) Then
                                    While identifyCount <> 0
                                        identifyCount = 0
                                        For Each ch In fieldChars
                                            If ch = CChar(identifierString) Then
                                                identifyCount += 1
                                            End If
                                        Next

                                        identifyCount = identifyCount Mod 2

                                        If identifyCount <> 0 Then
                                            If i >= tokens.Length - 1 Then
                                                Exit While
                                            End If
                                            ' Advancing i here consumes the joined token, so the
                                            ' For loop resumes after it.
                                            i += 1
                                            fieldText &= Me.m_ColumnSeparater & tokens(i)
                                            fieldChars = fieldText.ToCharArray
                                        End If
                                    End While
                                End If
                            End If

                            ' Values go through RemoveIdentifier and MakeText, and are written
                            ' only when the record has a field of that name.
                            If rec.HasDataField(fld.FieldName) Then
                                rec(fld.FieldName) = Me.MakeText(Me.RemoveIdentifier(fieldText, fld.DataType))
                            End If
                        End If
                    Next

                Case FileLayoutType.FixedLength
                    Dim strToProcess As StringBuilder = New StringBuilder(lineStr)
                    For i = 0 To Me.m_Fields.Count - 1
                        fld = CType(Me.m_Fields(i), RecordFieldObject)
                        ' A line shorter than the remaining field lengths makes Substring throw,
                        ' which Read turns into False or a rethrow.
                        fieldText = strToProcess.ToString.Substring(0, fld.Length).Trim
                        strToProcess.Remove(0, fld.Length)

                        If rec.HasDataField(fld.FieldName) Then
                            rec(fld.FieldName) = Me.MakeText(Me.RemoveIdentifier(fieldText, fld.DataType))
                        End If
                    Next
            End Select
        End Sub
    End Class
#End Region

End Namespace
