Imports System.IO
Imports System.Data
Imports Infrastructure.Data
Imports Infrastructure.Logging
Imports MELRANIX.App.Common.Data
Imports MELRANIX.App.ADOConnection.Dao
Imports MELRANIX.App.Campaign.Entity

Namespace Common.Data
    ''' <summary>
    ''' Moves data between a TableObject and Excel. Column positions follow the order of m_Fields
    ''' from the base layout, not the record's own field order. Worksheets are handled through Excel
    ''' interop, and there is also an ADO path that creates a worksheet and inserts rows.
    ''' </summary>
    <Serializable()> _
    Public Class ExcelFileLayoutObject
        Inherits UnicodeFileLayoutObject

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Opens the file if it exists, or creates a new workbook, fills the first sheet, and
        ''' saves. It returns True on success. On error it returns False, or rethrows when
        ''' exceptionThrown is set.
        ''' </summary>
        Public Function Write(ByVal path As String, ByVal tbl As TableObject, Optional ByVal exceptionThrown As Boolean = False) As Boolean
            Dim excelApp As Excel.Application
            Dim excelWb As Excel.Workbook
            Dim workSheet As Excel.Worksheet
            Try
                Logger.LogInfo("Start to write rows in Excel ...")
                excelApp = New Excel.Application
                ' An existing workbook is overwritten cell by cell, so cells beyond the written
                ' rows and columns keep their old content.
                If (File.Exists(path)) Then
                    excelWb = excelApp.Workbooks.Open(path)
                Else
                    excelWb = excelApp.Workbooks.Add
                End If
                workSheet = CType(excelWb.Sheets.Item(1), Excel.Worksheet)
                Me.Write(workSheet, tbl, exceptionThrown)
                ' Need to save it again to persist the changed data
                If (File.Exists(path)) Then
                    excelWb.Save()
                Else
                    ' A new workbook has no file name yet, so it needs SaveAs with the path
                    ' instead of Save.
                    excelWb.SaveAs(path)
                End If
                Return True
            Catch ex As Exception
                If (exceptionThrown) Then
                    Throw ex
                Else
                    Return False
                End If
            Finally
                workSheet = Nothing
                ' The Finally block runs after Return True as well. Close(False) discards only
                ' changes made after the save, and Quit ends the Excel instance started above. The
                ' Nothing checks cover a failure before either object was created.
                If (Not excelWb Is Nothing) Then
                    excelWb.Close(False)
                    excelWb = Nothing
                End If
                If (Not excelApp Is Nothing) Then
                    excelApp.Workbooks.Close()
                    excelApp.Quit()
                    excelApp = Nothing
                End If
                Logger.LogInfo("Finished to write excel file")
            End Try
        End Function

        ''' <summary>
        ''' Writes record idx to sheet row idx + 1 and field jdx to column jdx + 1, because Excel
        ''' cells are 1-based. For example, record 0, field 2 goes to cell (1,3). Fields the record
        ''' lacks leave their cells untouched, and no header row is added here.
        ''' </summary>
        Public Function Write(ByVal objWorkSheet As Excel.Worksheet, ByVal tbl As TableObject, Optional ByVal exceptionThrown As Boolean = False) As Boolean
            Dim idx As Integer
            Dim jdx As Integer
            Dim rec As RecordObject
            Dim fld As RecordFieldObject
            Dim objEmptyRecord As New RecordObject
            For idx = 0 To tbl.ActiveRecordCount - 1
                rec = tbl.ActiveRecord(idx)
                For jdx = 0 To Me.m_Fields.Count - 1
                    fld = CType(m_Fields(jdx), RecordFieldObject)
                    If (rec.HasDataField(fld.FieldName)) Then
                        objWorkSheet.Cells.Item(idx + 1, jdx + 1) = rec.DataFieldValue(fld.FieldName)
                    End If
                Next
            Next
            Return True
        End Function

        ''' <summary>
        ''' A limit of 0 means the read takes every row.
        ''' </summary>
        Public Function Read(ByVal path As String, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean) As Boolean
            Return Me.Read(path, tbl, exceptionThrown, 0)
        End Function
        ''' <summary>
        ''' Treats active record 0 as the header row and inserts each later record with its own
        ''' INSERT statement. A field is included only when the record has it and the header value
        ''' is not empty, which matches the columns that ReadToADO derives. The table must hold at
        ''' least the header record.
        ''' </summary>
        Public Function Write(ByVal tbl As TableObject, ByVal adoConn As ADOConnectionDao, ByVal campaignName As String) As Boolean
            Dim rec As RecordObject
            Dim idx As Integer
            Dim jdx As Integer
            Dim fld As RecordFieldObject
            Dim strSQL As String
            Dim objEmptyRecord As New RecordObject
            Dim headerRecord As RecordObject
            strSQL = ""
            headerRecord = tbl.ActiveRecord(0)

            Try
                For idx = 1 To tbl.ActiveRecordCount - 1
                    rec = tbl.ActiveRecord(idx)
                    strSQL = " INSERT INTO " & campaignName & " VALUES ("
                    For jdx = 0 To Me.m_Fields.Count - 1
                        fld = CType(m_Fields(jdx), RecordFieldObject)
                        If (rec.HasDataField(fld.FieldName)) AndAlso _
                        (Not (String.Compare(Formatter.ReplaceNullString(headerRecord.DataFieldValue(fld.FieldName)), "") = 0)) Then
                            ' Each value is trimmed and cut to 255 characters before
                            ' Formatter.ToSQLString formats it for the statement.
                            strSQL += Formatter.ToSQLString(Left(Trim(CType(rec.DataFieldValue(fld.FieldName), String)), 255))

                            ' A comma follows every included value except at the record's last
                            ' field index. If a later field is skipped, a trailing comma can
                            ' remain, and the step below removes it. For example, with three
                            ' fields and an empty header for the third field, "a,b," becomes
                            ' "a,b".
                            If jdx <> rec.DataFields.Length - 1 Then strSQL += ","
                        End If
                    Next
                    If strSQL.EndsWith(",") Then
                        strSQL = strSQL.Remove(strSQL.Length - 1, 1)
                    End If

                    strSQL = strSQL & " )"
                    adoConn.InsertWorkSheet(strSQL)
                Next
                Return True

            Catch ex As Exception
                Throw ex
            Finally

            End Try

        End Function

        ''' <summary>
        ''' Opens an ADO connection to the file and cleans the campaign name with
        ''' ReplaceSpecialChar, so the sheet and the INSERT statements use the same name. It then
        ''' creates the sheet from the header's column names and inserts the data rows. If
        ''' CreateWorkSheet fails, the function ends without a Return and gives False. The
        ''' connection is closed in every case.
        ''' </summary>
        Public Function Write(ByVal path As String, ByVal tbl As TableObject, ByVal isExportCSV As Boolean, ByVal campaignName As String) As Boolean
            Dim adoConn As New ADOConnectionDao(False, False)

            Try
                adoConn.SetDataSource(path)
                adoConn.MakeConnection()
                campaignName = adoConn.ReplaceSpecialChar(campaignName)
                Dim cols As ArrayList = ReadToADO(tbl.ActiveRecord(0))

                If adoConn.CreateWorkSheet(campaignName, cols) Then
                    Return Me.Write(tbl, adoConn, campaignName)
                End If
            Catch ex As Exception
                Throw ex
            Finally
                adoConn.CloseConnection()
            End Try
        End Function

        ''' <summary>
        ''' Turns the header record's non-empty values into unique column names, in m_Fields order.
        ''' A repeated name gets a numeric suffix from Str, which puts a leading space before
        ''' positive numbers. For example, three "Name" headers become "Name", "Name 1" and "Name
        ''' 2".
        ''' </summary>
        Public Function ReadToADO(ByVal campaignRO As RecordObject) As ArrayList
            Dim fld As RecordFieldObject
            Dim idx As Integer
            Dim colName As ArrayList
            Dim inc As String
            Dim isLoopNeeded As Boolean
            Dim colValue As String
            Dim objEmptyRecord As New RecordObject
            colName = New ArrayList
            isLoopNeeded = True
            inc = "0"

            For idx = 0 To Me.m_Fields.Count - 1
                fld = CType(m_Fields(idx), RecordFieldObject)

                If (campaignRO.HasDataField(fld.FieldName)) AndAlso _
                (Not (String.Compare(Formatter.ReplaceNullString(campaignRO.DataFieldValue(fld.FieldName)), "") = 0)) Then
                    isLoopNeeded = True
                    inc = "0"
                    colValue = CType(campaignRO.DataFieldValue(fld.FieldName), String)
                    While isLoopNeeded
                        ' inc stays "0" until the bare name clashes. After that, each clash with
                        ' the name plus its suffix raises the suffix by one: CInt(" 1") + 1 gives
                        ' Str value " 2".
                        If (inc = "0" And colName.Contains(colValue)) Then
                            inc = Str(CInt(inc) + 1)
                        ElseIf (inc <> "0" And colName.Contains(colValue & inc)) Then
                            inc = Str(CInt(inc) + 1)
                        Else
                            If Not (inc = "0") Then
                                colValue = colValue & inc
                            End If
                            isLoopNeeded = False
                        End If
                    End While
                    colName.Add(colValue)
                End If
            Next
            Return colName
        End Function

        ''' <summary>
        ''' Opens the workbook, reads the used range of its first sheet, and always closes Excel in
        ''' Finally, the same way the file Write does.
        ''' </summary>
        Public Function Read(ByVal path As String, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean, ByVal limitOfRecord As Integer) As Boolean
            Dim excelApp As Excel.Application
            Dim excelWb As Excel.Workbook
            Dim workSheet As Excel.Worksheet
            Try
                excelApp = New Excel.Application
                excelWb = excelApp.Workbooks.Open(path)
                workSheet = CType(excelWb.Sheets.Item(1), Excel.Worksheet)
                Return Read(workSheet.UsedRange, tbl, exceptionThrown, limitOfRecord)
            Catch ex As Exception
                If (exceptionThrown) Then
                    Throw ex
                Else
                    Return False
                End If
            Finally
                workSheet = Nothing
                If (Not excelWb Is Nothing) Then
                    excelWb.Close(False)
                    excelWb = Nothing
                End If
                If (Not excelApp Is Nothing) Then
                    excelApp.Workbooks.Close()
                    excelApp.Quit()
                    excelApp = Nothing
                End If
                Logger.LogInfo("Finished to load excel file data")
            End Try
        End Function

        ''' <summary>
        ''' Appends one new record for each row of the used range, with the first row included, so a
        ''' header row becomes record 0. Because UsedRange starts at the first used cell, column 1
        ''' here is that cell's column, not necessarily A.
        ''' </summary>
        Public Function Read(ByVal objUsedRange As Excel.Range, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean, ByVal limitOfRecord As Integer) As Boolean
            Dim idx As Integer
            Dim jdx As Integer
            Dim rowRng As Excel.Range
            Dim rec As RecordObject
            Dim fld As RecordFieldObject
            Dim validString As String
            Dim count As Integer = 1
            Try
                Logger.LogInfo("Start to read rows in Excel ...")
                For idx = 1 To objUsedRange.Rows.Count
                    ' count starts at 1, so a limit of 3 stops before the fourth row. A limit of 0
                    ' never stops early.
                    If ((limitOfRecord <> 0) AndAlso (limitOfRecord + 1 <= count)) Then
                        Exit For
                    End If
                    rec = tbl.AddNewRecord
                    rowRng = CType(objUsedRange.Rows.Item(idx, System.Reflection.Missing.Value), Excel.Range)
                    For jdx = 0 To Me.m_Fields.Count - 1
                        fld = CType(m_Fields(jdx), RecordFieldObject)
                        If (jdx + 1 <= rowRng.Columns.Count) Then
                            ' The cell value is converted to a string, and an empty cell gives
                            ' Nothing. The result then goes through RemoveIdentifier with the
                            ' field's data type, and then MakeText.
                            validString = CType(CType(rowRng.Cells(1, jdx + 1), Excel.Range).Value, String)
                            If (rec.HasDataField(fld.FieldName)) Then
                                rec.DataFieldValue(fld.FieldName) = MakeText(RemoveIdentifier(validString, fld.DataType))
                            End If
                        End If
                    Next
                    count += 1
                Next
                Return True
            Catch ex As Exception
                If (exceptionThrown) Then
                    Throw ex
                Else
                    Return False
                End If
            Finally
                rowRng = Nothing
                Logger.LogInfo("Finished to read rows in Excel")
            End Try
        End Function

        ''' <summary>
        ''' Same mapping as the range reader, but over a 0-based DataTable. Formatter.ReplaceDBNull
        ''' is applied before the string cast, so a database null does not reach the conversion. The
        ''' limit works as it does above.
        ''' </summary>
        Public Function Read(ByVal dt As DataTable, ByVal tbl As TableObject, ByVal exceptionThrown As Boolean, ByVal limitOfRecord As Integer) As Boolean
            Dim idx As Integer
            Dim jdx As Integer
            Dim rec As RecordObject
            Dim fld As RecordFieldObject
            Dim validString As String
            Dim count As Integer = 1
            Try
                Logger.LogInfo("Start to read rows in Excel ...")
                For idx = 0 To dt.Rows.Count - 1
                    If ((limitOfRecord <> 0) AndAlso (limitOfRecord + 1 <= count)) Then
                        Exit For
                    End If
                    rec = tbl.AddNewRecord
                    For jdx = 0 To Me.m_Fields.Count - 1
                        fld = CType(m_Fields(jdx), RecordFieldObject)
                        If (jdx + 1 <= dt.Columns.Count) Then
                            validString = CType(Formatter.ReplaceDBNull(dt.Rows.Item(idx).Item(jdx)), String)
                            If (rec.HasDataField(fld.FieldName)) Then
                                rec.DataFieldValue(fld.FieldName) = MakeText(RemoveIdentifier(validString, fld.DataType))
                            End If
                        End If
                    Next
                    count += 1
                Next
                Return True
            Catch ex As Exception
                If (exceptionThrown) Then
                    Throw ex
                Else
                    Return False
                End If
            Finally
                Logger.LogInfo("Finished to read rows in Excel")
            End Try
        End Function


    End Class

End Namespace
