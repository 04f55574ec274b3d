Namespace Db

    ''' <summary>
    ''' Wraps every SQL call for RecordObject and TableObject values: m_SqlBuilder writes the
    ''' statements, the inherited m_dbConn runs them, and the results are copied back into records
    ''' with a status that Save, SaveAll and SaveCursor later use to pick insert, update or delete.
    ''' </summary>
    Public Class RecordDao
        Inherits DataAccessObject

        ''' <summary>
        ''' One builder per DAO creates every SELECT, INSERT, UPDATE, DELETE and WHERE clause this
        ''' class runs, so the SQL follows the record's table name, keys and field list.
        ''' </summary>
        Protected m_SqlBuilder As New Data.Sql.SqlBuilder()

        ''' <summary>
        ''' Copies each name in DataFieldNames from the row into the record, with DBNull replaced
        ''' through Formatter.ReplaceDBNull. The row must have a column for every field name, or the
        ''' DataRow indexer throws. It leaves Status unchanged, so callers set it afterwards.
        ''' </summary>
        Protected Sub FillRecordByRow(ByVal recordObj As Data.RecordObject, ByVal rowData As DataRow)
            For Each fieldName As String In recordObj.DataFieldNames
                recordObj.DataFieldValue(fieldName) = Formatter.ReplaceDBNull(rowData(fieldName))
            Next
            ' Runs after all fields are loaded, so the concurrency baseline is the timestamp just
            ' read.
            UpdateConcurrency(recordObj)
        End Sub
        ''' <summary>
        ''' The argument supplies only the key values and the runtime type. The result is a new
        ''' instance of that type, filled from the first returned row, or Nothing when no row
        ''' matches.
        ''' </summary>
        Public Function FindByPrimaryKey(ByVal recordObj As Infrastructure.Data.RecordObject) As Infrastructure.Data.RecordObject
            If recordObj Is Nothing Then Return Nothing
            Dim selectStatement As String = m_SqlBuilder.CreateSelectByKeysStatement(recordObj)
            Dim data As DataTable = Nothing
            Try
                InitDbConn()
                data = m_dbConn.GetDataTable(selectStatement)
                If data.Rows.Count > 0 Then
                    ' InvokeMember with CreateInstance calls the type's public parameterless
                    ' constructor, so a subclass passed in comes back as the same subclass.
                    Dim resultRecord As Infrastructure.Data.RecordObject = _
                        CType(recordObj.GetType().InvokeMember(String.Empty _
                        , Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing), Infrastructure.Data.RecordObject)
                    FillRecordByRow(resultRecord, data.Rows(0))
                    resultRecord.Status = Infrastructure.Data.RecordObject.RecordStatus.Retrieved
                    Return resultRecord
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw ex
            Finally
                ' Disposing is safe here because FillRecordByRow has already copied the values out
                ' of the row.
                If data IsNot Nothing Then data.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns the affected row count. Only a positive count marks the record Updated,
        ''' refreshes its concurrency baseline and calls ResetKeyModified; a count of zero leaves
        ''' the record as it was and calls CheckConcurrency.
        ''' </summary>
        Public Function Update(ByVal recordObj As Infrastructure.Data.RecordObject) As Integer
            If recordObj Is Nothing Then Return 0

            Dim count As Integer = 0
            Dim updateStatement As String = m_SqlBuilder.CreateUpdateStatement(recordObj)
            Try
                InitDbConn()
                count = m_dbConn.ExecuteNonQuery(updateStatement)
                If count <= 0 Then
                    CheckConcurrency(recordObj)
                Else
                    recordObj.Status = Infrastructure.Data.RecordObject.RecordStatus.Updated
                    UpdateConcurrency(recordObj)
                    recordObj.ResetKeyModified()
                End If
                Return count
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Status becomes Inserted only when the INSERT affects a row, so a record that fails stays
        ''' NewlyCreated and a later Save would try the insert again.
        ''' </summary>
        Public Overloads Function Insert(ByVal recordObj As Infrastructure.Data.RecordObject) As Integer
            If recordObj Is Nothing Then Return 0
            Dim count As Integer = 0
            Dim insertStatement As String = m_SqlBuilder.CreateInsertStatement(recordObj)
            Try
                InitDbConn()
                count = m_dbConn.ExecuteNonQuery(insertStatement)
                If count > 0 Then
                    recordObj.Status = Infrastructure.Data.RecordObject.RecordStatus.Inserted
                    UpdateConcurrency(recordObj)
                End If
                Return count
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Runs DeleteAll for each record against tableName and totals the counts. In VB a Nothing
        ''' string equals String.Empty, so a Nothing tableName also returns 0 without touching the
        ''' database.
        ''' </summary>
        Public Function DeleteAll(ByVal tableObj As Infrastructure.Data.TableObject, ByVal tableName As String) As Integer
            If tableObj Is Nothing OrElse tableObj.RecordCount = 0 OrElse tableName = String.Empty Then Return 0
            Dim count As Integer = 0
            Dim tmpCount As Integer
            Dim recordObj As Infrastructure.Data.RecordObject
            Try
                ' Walks backwards so that RemoveRecord(i) does not shift records not yet visited.
                ' For example, with three records, removing index 2 leaves indexes 0 and 1 where
                ' they were.
                For i As Integer = tableObj.RecordCount - 1 To 0 Step -1
                    recordObj = tableObj.Record(i)
                    tmpCount = DeleteAll(recordObj, tableName)
                    If tmpCount > 0 Then
                        count += tmpCount
                        ' DeleteAll does not change Status, so a record is removed from the table
                        ' only if it was already marked Deleted before the call.
                        If recordObj.Status = Data.RecordObject.RecordStatus.Deleted Then
                            tableObj.RemoveRecord(i)
                        End If
                    End If
                Next
                Return count
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Runs the builder's delete-all statement for this record and tableName and returns the
        ''' raw count. The record's Status is not changed.
        ''' </summary>
        Public Function DeleteAll(ByVal recordObj As Infrastructure.Data.RecordObject, ByVal tableName As String) As Integer
            If recordObj Is Nothing Then Return 0
            Dim deleteStatement As String = m_SqlBuilder.CreateDeleteAllStatement(recordObj, tableName)
            Try
                InitDbConn()
                Return m_dbConn.ExecuteNonQuery(deleteStatement)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Status is not set here. Save and SaveAll reach this only for records already marked
        ''' Deleted, and they use that status to drop the record from its table.
        ''' </summary>
        Public Function Delete(ByVal recordObj As Infrastructure.Data.RecordObject) As Integer
            If recordObj Is Nothing Then Return 0

            Dim count As Integer = 0
            Dim deleteStatement As String = m_SqlBuilder.CreateDeleteStatement(recordObj)
            Try
                InitDbConn()
                count = m_dbConn.ExecuteNonQuery(deleteStatement)
                If count <= 0 Then
                    CheckConcurrency(recordObj)
                End If
                Return count
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' forSearch picks the search-style WHERE builder (True, the default) or the plain one. The
        ''' flag is passed on, but the string overload does not read it.
        ''' </summary>
        Public Overloads Function SelectCount(ByVal tableName As String, ByVal criteria As Infrastructure.Data.RecordObject _
            , Optional ByVal forSearch As Boolean = True) As Long
            If tableName Is Nothing Then Return 0
            Dim whereClause As String

            If forSearch Then
                whereClause = m_SqlBuilder.BuildSearchWhereClause(criteria, Nothing)
            Else
                whereClause = m_SqlBuilder.BuildWhereClause(criteria, Nothing)
            End If
            Return SelectCount(tableName, whereClause, forSearch)
        End Function

        ''' <summary>
        ''' A Nothing whereClause counts every row in the table. COALESCE keeps the scalar non-null,
        ''' so the conversion to Long does not see DBNull.
        ''' </summary>
        Public Overloads Function SelectCount(ByVal tableName As String, ByVal whereClause As String _
            , Optional ByVal forSearch As Boolean = True) As Long
            If tableName Is Nothing Then Return 0
            Dim counter As Long
            Dim sql As New Text.StringBuilder()
            sql.Append("SELECT COALESCE(COUNT(1),0) AS COUNTER FROM ")
            sql.Append(tableName)
            If whereClause IsNot Nothing Then
                sql.Append(" WHERE ")
                sql.Append(whereClause)
            End If
            Try
                InitDbConn()
                ' The scalar is converted implicitly to Long.
                counter = m_dbConn.ExecuteScalar(sql.ToString())
                Return counter
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Zero start and zero max mean no paging: the full result is fetched.
        ''' </summary>
        Public Function SearchDataTable(ByRef resultTable As DataTable, ByVal criteria As Infrastructure.Data.RecordObject, ByVal orderByClause As String) As Boolean
            Return SearchDataTable(resultTable, criteria, orderByClause, 0, 0)
        End Function
        Public Function SearchData(ByVal resultTable As Infrastructure.Data.TableObject, ByVal criteria As Infrastructure.Data.RecordObject, ByVal orderByClause As String) As Boolean
            Return SearchData(resultTable, criteria, orderByClause, 0, 0)
        End Function

        ''' <summary>
        ''' criteria supplies both the column list and the search filter. The first table of the
        ''' result set is returned through the ByRef resultTable.
        ''' </summary>
        Public Function SearchDataTable(ByRef resultTable As DataTable, ByVal criteria As Infrastructure.Data.RecordObject, ByVal orderByClause As String, ByVal startIndex As Integer, ByVal maxRecords As Integer) As Boolean
            Dim whereClause As String
            Dim data As DataSet
            Dim selectStatement As String = m_SqlBuilder.CreateSelectStatement(criteria)

            whereClause = m_SqlBuilder.BuildSearchWhereClause(criteria, Nothing)
            If whereClause IsNot Nothing Then selectStatement &= " WHERE " & whereClause
            If orderByClause IsNot Nothing Then selectStatement &= " ORDER BY " & orderByClause
            Try
                InitDbConn()
                ' Paging is skipped only when both values are 0. For example, start 0 with max 50
                ' still takes the paged GetDataSet call.
                If startIndex = 0 And maxRecords = 0 Then
                    data = m_dbConn.GetDataSet(selectStatement)
                Else
                    data = m_dbConn.GetDataSet(selectStatement, startIndex, maxRecords)
                End If
                resultTable = data.Tables(0)
                data = Nothing
                Return True
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The column list comes from a blank record made by resultTable.CreateRecord, and criteria
        ''' only filters. Each returned row is added to resultTable as a Retrieved record.
        ''' </summary>
        Public Function SearchData(ByVal resultTable As Infrastructure.Data.TableObject, ByVal criteria As Infrastructure.Data.RecordObject, ByVal orderByClause As String, ByVal startIndex As Integer, ByVal maxRecords As Integer) As Boolean
            If resultTable Is Nothing Then Return False

            Dim data As DataSet
            Dim tmpRecord As Infrastructure.Data.RecordObject = resultTable.CreateRecord()
            Dim selectStatement As String = m_SqlBuilder.CreateSelectStatement(tmpRecord)
            Dim whereClause As String = m_SqlBuilder.BuildSearchWhereClause(criteria, Nothing)

            If whereClause IsNot Nothing Then selectStatement &= " WHERE " & whereClause
            If orderByClause IsNot Nothing Then selectStatement &= " ORDER BY " & orderByClause
            Try
                InitDbConn()
                If startIndex = 0 And maxRecords = 0 Then
                    data = m_dbConn.GetDataSet(selectStatement)
                Else
                    data = m_dbConn.GetDataSet(selectStatement, startIndex, maxRecords)
                End If
                FillTableObject(data.Tables(0), resultTable)
                data = Nothing
                Return True
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Unlike the Search methods, a WHERE or ORDER BY that is empty or only whitespace is left
        ''' out here, not just one that is Nothing. tableAlias and moreFrom are passed to the
        ''' builder for the FROM part.
        ''' </summary>
        Public Function SelectData(ByVal resultTable As Infrastructure.Data.TableObject, ByVal tableAlias As String, ByVal moreFrom As String, ByVal whereClause As String, ByVal orderByClause As String) As Boolean
            If resultTable Is Nothing Then Return False
            Dim tmpRecord As Infrastructure.Data.RecordObject = resultTable.CreateRecord()
            Dim sql As New Text.StringBuilder()
            sql.Append(m_SqlBuilder.CreateSelectStatement(tmpRecord, tableAlias, moreFrom))
            If whereClause IsNot Nothing AndAlso whereClause.Trim().Length > 0 Then
                sql.Append(" WHERE ")
                sql.Append(whereClause)
            End If
            If orderByClause IsNot Nothing AndAlso orderByClause.Trim().Length > 0 Then
                sql.Append(" ORDER BY ")
                sql.Append(orderByClause)
            End If

            Try
                InitDbConn()
                ' The string overload relies on InitDbConn having just run, since it uses m_dbConn
                ' directly.
                FillTableObject(sql.ToString(), resultTable)
                Return True
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function SelectData(ByVal resultTable As Infrastructure.Data.TableObject, ByVal whereClause As String, ByVal orderByClause As String) As Boolean
            Return SelectData(resultTable, Nothing, Nothing, whereClause, orderByClause)
        End Function
        Public Function SelectData(ByVal resultTable As Infrastructure.Data.TableObject) As Boolean
            Return SelectData(resultTable, Nothing)
        End Function

        Public Function SelectData(ByVal resultTable As Infrastructure.Data.TableObject, ByVal criteria As Infrastructure.Data.RecordObject) As Boolean
            Return SelectData(resultTable, criteria, Nothing)
        End Function

        Public Function SelectData(ByVal resultTable As Infrastructure.Data.TableObject, ByVal criteria As Infrastructure.Data.RecordObject, ByVal orderByClause As String) As Boolean
            Dim whereClause As String
            ' DirectCast to String makes VB pick the whereClause overload. A bare Nothing would
            ' leave the RecordObject and String overloads both possible.
            If criteria Is Nothing Then Return SelectData(resultTable, DirectCast(Nothing, String), orderByClause)
            ' The plain WHERE builder is used, not the search builder that the SearchData methods
            ' use.
            whereClause = m_SqlBuilder.BuildWhereClause(criteria, Nothing)
            Return SelectData(resultTable, whereClause, orderByClause)
        End Function

        ''' <summary>
        ''' Loads the query into a DataTable and appends its rows. Finally disposes the table and
        ''' calls ClearCursor even when the query or the fill throws.
        ''' </summary>
        Protected Sub FillTableObject(ByVal sql As String, ByVal resultTable As Infrastructure.Data.TableObject)
            Dim data As DataTable = Nothing
            Try
                data = m_dbConn.GetDataTable(sql)
                FillTableObject(data, resultTable)
            Finally
                If data IsNot Nothing Then data.Dispose()
                resultTable.ClearCursor()
            End Try
        End Sub
        Protected Sub FillTableObject(ByVal data As DataTable, ByVal resultTable As Infrastructure.Data.TableObject)
            Dim recordObj As Infrastructure.Data.RecordObject
            For Each drow As DataRow In data.Rows
                ' Each row is added through AddNewRecord, filled, and only then marked Retrieved,
                ' because FillRecordByRow does not set Status.
                recordObj = resultTable.AddNewRecord()
                FillRecordByRow(recordObj, drow)
                recordObj.Status = Infrastructure.Data.RecordObject.RecordStatus.Retrieved
            Next
        End Sub

        ''' <summary>
        ''' Sends the record to Insert, Update or Delete by its Status. Any other status, such as
        ''' Retrieved, returns 0 without any SQL. For example, a Modified record goes to Update and
        ''' returns its row count.
        ''' </summary>
        Public Function Save(ByVal recordObj As Infrastructure.Data.RecordObject) As Integer
            If recordObj Is Nothing Then Return 0
            With recordObj
                Select Case .Status
                    Case Infrastructure.Data.RecordObject.RecordStatus.NewlyCreated
                        Return Insert(recordObj)
                    Case Infrastructure.Data.RecordObject.RecordStatus.Modified
                        Return Update(recordObj)
                    Case Infrastructure.Data.RecordObject.RecordStatus.Deleted
                        Return Delete(recordObj)
                    Case Else
                        Return 0
                End Select
            End With
        End Function

        ''' <summary>
        ''' Runs the given SQL as-is and commits at once. InitDbConn is not called, so m_dbConn must
        ''' already be set. The result is True whenever no exception is thrown.
        ''' </summary>
        Public Function InsertOwnSendingSpeed(ByVal sql As String) As Boolean
            m_dbConn.ExecuteNonQuery(sql)
            m_dbConn.CommitTrans()
            Return True
        End Function

        ''' <summary>
        ''' Inserts every record whose status is not Deleted, including Retrieved ones, and sums
        ''' only the positive counts. Records are never removed, so a forward loop is fine here.
        ''' </summary>
        Public Function InsertAll(ByVal tableObj As Infrastructure.Data.TableObject) As Integer

            If tableObj Is Nothing OrElse tableObj.RecordCount = 0 Then Return 0
            Dim count As Integer = 0
            Dim recordObj As Infrastructure.Data.RecordObject
            Dim tmpCount As Integer
            Try
                For i As Integer = 0 To tableObj.RecordCount - 1
                    recordObj = tableObj.Record(i)
                    If recordObj.Status <> Data.RecordObject.RecordStatus.Deleted Then
                        tmpCount = Insert(recordObj)
                        If tmpCount > 0 Then
                            count += tmpCount
                        End If
                    End If
                Next
                Return count
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        Public Function SaveAll(ByVal tableObj As Infrastructure.Data.TableObject) As Integer
            If tableObj Is Nothing OrElse tableObj.RecordCount = 0 Then Return 0
            Dim count As Integer = 0
            Dim recordObj As Infrastructure.Data.RecordObject
            Dim delIndexes As New ArrayList
            Dim tmpCount As Integer
            Try
                For i As Integer = 0 To tableObj.RecordCount - 1
                    recordObj = tableObj.Record(i)
                    ' Only records with a pending status are saved. Retrieved records are skipped.
                    If recordObj.Status = Data.RecordObject.RecordStatus.NewlyCreated _
                        Or recordObj.Status = Data.RecordObject.RecordStatus.Modified _
                        Or recordObj.Status = Data.RecordObject.RecordStatus.Deleted Then
                        tmpCount = Save(recordObj)
                        If tmpCount > 0 Then
                            count += tmpCount
                            If recordObj.Status = Data.RecordObject.RecordStatus.Deleted Then
                                ' Indexes are collected rather than removed at once, because
                                ' removing inside the forward loop would shift the records still
                                ' to be visited.
                                delIndexes.Add(i)
                            End If
                        End If
                    End If
                Next
                ' Removes from the highest index down. For example, with [1, 4], index 4 goes
                ' first, so index 1 still points at the right record.
                For i As Integer = delIndexes.Count - 1 To 0 Step -1
                    tableObj.RemoveRecord(CInt(delIndexes(i)))
                Next
                Return count
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Saves only the table's current cursor record. After a successful delete it removes that
        ''' record at CursorIndex.
        ''' </summary>
        Public Function SaveCursor(ByVal tableObj As Infrastructure.Data.TableObject) As Integer
            If tableObj Is Nothing OrElse tableObj.Cursor Is Nothing Then Return 0
            Dim recordObj As Infrastructure.Data.RecordObject = tableObj.Cursor
            Dim count As Integer = 0
            If recordObj.Status = Data.RecordObject.RecordStatus.NewlyCreated _
                Or recordObj.Status = Data.RecordObject.RecordStatus.Modified _
                Or recordObj.Status = Data.RecordObject.RecordStatus.Deleted Then
                count = Save(recordObj)
                If count > 0 AndAlso recordObj.Status = Data.RecordObject.RecordStatus.Deleted Then
                    tableObj.RemoveRecord(tableObj.CursorIndex)
                End If
            End If
            Return count
        End Function

        ''' <summary>
        ''' Only for ConcurrentRecordObject records: copies the in-memory last_modify_dttm value
        ''' into OriginalLastUpdateDTTM as the baseline. It runs after a fill, an update and an
        ''' insert.
        ''' </summary>
        Protected Sub UpdateConcurrency(ByVal recordObj As Infrastructure.Data.RecordObject)
            If GetType(Infrastructure.Data.ConcurrentRecordObject).IsInstanceOfType(recordObj) Then
                Dim cRecord As Infrastructure.Data.ConcurrentRecordObject = recordObj
                cRecord.OriginalLastUpdateDTTM = cRecord.DataFieldValue("last_modify_dttm")
            End If
        End Sub

        Protected Sub CheckConcurrency(ByVal recordObj As Infrastructure.Data.RecordObject)
        End Sub

        ''' <summary>
        ''' Unlike the other methods here, a Nothing record raises ArgumentNullException instead of
        ''' returning a default.
        ''' </summary>
        Public Function Exists(ByVal recordObj As Infrastructure.Data.RecordObject) As Boolean
            If recordObj Is Nothing Then Throw New ArgumentNullException()
            Dim existStatement As String = m_SqlBuilder.CreateCountByKeysStatement(recordObj)
            InitDbConn()
            ' The scalar goes through CDec, so any numeric count type works, and any count above
            ' zero means the key exists.
            Dim counter As Decimal = CDec(GetDbConn().ExecuteScalar(existStatement))
            If counter > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Function SearchData(ByVal tableDef As Infrastructure.Data.TableObject, ByRef resultTable As Infrastructure.Data.DataCacheObject, ByVal criteria As Infrastructure.Data.RecordObject, ByVal orderByClause As String) As Boolean
            Return SearchData(tableDef, resultTable, criteria, orderByClause, 0, 0)
        End Function

        ''' <summary>
        ''' tableDef only provides the column list. The ByRef resultTable is replaced by a new
        ''' DataCacheObject that holds the raw first DataTable, not RecordObject rows.
        ''' </summary>
        Public Function SearchData(ByVal tableDef As Infrastructure.Data.TableObject, ByRef resultTable As Infrastructure.Data.DataCacheObject, ByVal criteria As Infrastructure.Data.RecordObject, ByVal orderByClause As String, ByVal startIndex As Integer, ByVal maxRecords As Integer) As Boolean
            If tableDef Is Nothing Then Return False

            Dim data As DataSet
            Dim tmpRecord As Infrastructure.Data.RecordObject = tableDef.CreateRecord()
            Dim selectStatement As String = m_SqlBuilder.CreateSelectStatement(tmpRecord)
            Dim whereClause As String = m_SqlBuilder.BuildSearchWhereClause(criteria, Nothing)
            If whereClause IsNot Nothing Then selectStatement &= " WHERE " & whereClause
            If orderByClause IsNot Nothing Then selectStatement &= " ORDER BY " & orderByClause
            Try
                InitDbConn()
                If startIndex = 0 And maxRecords = 0 Then
                    data = m_dbConn.GetDataSet(selectStatement)
                Else
                    data = m_dbConn.GetDataSet(selectStatement, startIndex, maxRecords)
                End If
                resultTable = New Infrastructure.Data.DataCacheObject()
                resultTable.Data = data.Tables(0)
                Return True
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Matches with the plain WHERE builder on criteria's values. With orderBy set, the first
        ''' row in that order becomes a new instance of criteria's runtime type.
        ''' </summary>
        Public Function SelectRecord(ByVal criteria As Infrastructure.Data.RecordObject, ByVal orderBy As String) As Infrastructure.Data.RecordObject
            If criteria Is Nothing Then Return Nothing
            Dim selectStatement As String = m_SqlBuilder.CreateSelectStatement(criteria)
            Dim whereClause As String = m_SqlBuilder.BuildWhereClause(criteria, Nothing)
            If whereClause IsNot Nothing Then selectStatement &= " WHERE " & whereClause
            If orderBy IsNot Nothing Then selectStatement &= " ORDER BY " & orderBy
            Dim data As DataTable = Nothing
            Try
                InitDbConn()
                data = m_dbConn.GetDataTable(selectStatement)
                If data.Rows.Count > 0 Then
                    Dim resultRecord As Infrastructure.Data.RecordObject = _
                        CType(criteria.GetType().InvokeMember(String.Empty _
                        , Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing), Infrastructure.Data.RecordObject)
                    FillRecordByRow(resultRecord, data.Rows(0))
                    resultRecord.Status = Infrastructure.Data.RecordObject.RecordStatus.Retrieved
                    Return resultRecord
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw ex
            Finally
                If data IsNot Nothing Then
                    data.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Runs caller-supplied SQL and loads its first row into the given record in place through
        ''' LoadData, rather than building a new instance. Returns False when no row comes back,
        ''' leaving the record as it was.
        ''' </summary>
        Public Function SelectRecord(ByVal sql As String, ByVal recordObj As Infrastructure.Data.RecordObject) As Boolean
            If recordObj Is Nothing Then Return False
            Dim data As DataTable = Nothing
            Try
                InitDbConn()
                data = m_dbConn.GetDataTable(sql)
                If data.Rows.Count > 0 Then
                    recordObj.LoadData(data.Rows(0), False)
                    recordObj.Status = Infrastructure.Data.RecordObject.RecordStatus.Retrieved
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Throw ex
            Finally
                If data IsNot Nothing Then
                    data.Dispose()
                End If
            End Try
        End Function

    End Class

End Namespace
