' Keeps an in-memory table of records of one record type in two lists: the full list of every
' record added, and an active list that leaves out records whose status is Deleted or Cancelled. A
' cursor index into the active list drives first, previous, next and last navigation. Most changes
' to the full list end in RefreshActiveRecords, which rebuilds the active list in full-list order
' and pulls the cursor back inside it. Deleting marks records through their own Delete, while
' Clean physically removes Cancelled ones. The table can also be searched, sorted through a
' DataView, cloned, appended to and converted to a DataTable.
Imports System
Imports System.Data

Namespace Data
    ''' <summary>
    ''' Summary description for TableObject.
    ''' </summary>
    <Serializable()> _
    Public Class TableObject
        Implements IDataCacheObject

#Region " Member "
        ''' <summary>
        ''' Type instantiated by CreateRecord; it needs a public parameterless constructor and must
        ''' derive from RecordObject, or creation or the cast fails.
        ''' </summary>
        Protected m_RecordType As System.Type
        ''' <summary>
        ''' Index into the active list, not the full list; -1 means there is no current record.
        ''' </summary>
        Protected m_Cursor As Integer = -1
        ''' <summary>
        ''' Full list, still holding Deleted and Cancelled records until they are removed.
        ''' </summary>
        Protected m_Records As ArrayList = New ArrayList
        ''' <summary>
        ''' Subset of the full list without Deleted and Cancelled records; rebuilt by
        ''' RefreshActiveRecords, except that AddNewRecord appends to it directly.
        ''' </summary>
        Protected m_ActiveRecords As ArrayList = New ArrayList
        ''' <summary>
        ''' Zero means no paging.
        ''' </summary>
        Public PageSize As Integer = 0
#End Region

#Region " Initialization "
        Public Sub New(ByVal recordType As Type)
            MyBase.New()
            m_RecordType = recordType
        End Sub
#End Region

#Region " Create and Add record "
        Public ReadOnly Property MaxPages() As Integer
            Get
                If PageSize = 0 Then
                    Return 0
                Else
                    ' Counts pages over all records, deleted ones included, rounding up: 25
                    ' records with PageSize 10 give 3 pages.
                    Return CInt(Math.Ceiling(RecordCount / PageSize))
                End If
            End Get
        End Property

        Public ReadOnly Property RecordCount() As Integer
            Get
                Return m_Records.Count
            End Get
        End Property

        ''' <summary>
        ''' The cache interface's record count is the active count, so deleted and cancelled records
        ''' are not reported there.
        ''' </summary>
        Public ReadOnly Property ActiveRecordCount() As Integer Implements IDataCacheObject.RecordCount
            Get
                Return m_ActiveRecords.Count
            End Get
        End Property

        ''' <summary>
        ''' Appends the new record to both lists without a rebuild and moves the cursor onto it,
        ''' using the index that ArrayList.Add returns for the active list.
        ''' </summary>
        Public Function AddNewRecord() As RecordObject
            Dim rec As RecordObject = CreateRecord()
            rec.ContainerTable = Me
            m_Records.Add(rec)
            m_Cursor = m_ActiveRecords.Add(rec)
            Return rec
        End Function

        ''' <summary>
        ''' Calls the record type's parameterless constructor through reflection; the new record is
        ''' not attached to this table.
        ''' </summary>
        Public Function CreateRecord() As RecordObject
            Dim objOutput As Object
            objOutput = Me.m_RecordType.InvokeMember("", Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing)
            Return CType(objOutput, RecordObject)
        End Function
#End Region

#Region " Get record "
        ''' <summary>
        ''' Returns the record under the cursor, or Nothing while the cursor is negative.
        ''' </summary>
        Public ReadOnly Property Cursor() As RecordObject
            Get
                If m_Cursor >= 0 Then
                    Return CType(m_ActiveRecords.Item(m_Cursor), RecordObject)
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Only the upper end is limited: with three active records a value of 7 becomes 2, while
        ''' negative values are stored as given.
        ''' </summary>
        Public Property CursorIndex() As Integer Implements IDataCacheObject.CursorIndex
            Get
                Return m_Cursor
            End Get
            Set(ByVal Value As Integer)

                ' Values past the last active record are clamped to it.
                m_Cursor = Math.Min(Value, m_ActiveRecords.Count - 1)
            End Set
        End Property

        ''' <summary>
        ''' Puts the cursor on index 0, or on -1 when no record is active, and returns that record
        ''' or Nothing.
        ''' </summary>
        Public Function FindFirstRecord() As RecordObject
            If m_ActiveRecords.Count > 0 Then
                m_Cursor = 0
            Else
                m_Cursor = -1
            End If
            Return Me.Cursor
        End Function

        ''' <summary>
        ''' Returns Nothing without moving when the cursor is already on the first record or nothing
        ''' is active.
        ''' </summary>
        Public Function FindPreviousRecord() As RecordObject
            If m_ActiveRecords.Count > 0 Then
                If m_Cursor = 0 Then
                    Return Nothing
                Else
                    m_Cursor -= 1
                    Return Me.Cursor
                End If
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Moves only from an existing position: a cursor of -1, or one on the last record, returns
        ''' Nothing and stays put. Navigation therefore needs FindFirstRecord or another positioning
        ''' call first.
        ''' </summary>
        Public Function FindNextRecord() As RecordObject
            If m_ActiveRecords.Count > 0 Then
                If m_Cursor >= 0 Then
                    If m_Cursor = m_ActiveRecords.Count - 1 Then
                        Return Nothing
                    Else
                        m_Cursor += 1
                        Return Me.Cursor
                    End If
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Jumps to the last active record; with none active the cursor is left unchanged.
        ''' </summary>
        Public Function FindLastRecord() As RecordObject
            If m_ActiveRecords.Count > 0 Then
                m_Cursor = m_ActiveRecords.Count - 1
                Return Me.Cursor
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Indexes the active list, so the same number can name a different record than Record does
        ''' when deleted records sit before it.
        ''' </summary>
        Default Public ReadOnly Property ActiveRecord(ByVal idx As Integer) As RecordObject
            Get
                Return CType(Me.m_ActiveRecords.Item(idx), RecordObject)
            End Get
        End Property

        ''' <summary>
        ''' Indexes the full list, including Deleted and Cancelled records.
        ''' </summary>
        Public ReadOnly Property Record(ByVal idx As Integer) As RecordObject
            Get
                Return CType(Me.m_Records.Item(idx), RecordObject)
            End Get
        End Property
#End Region

#Region " Delete record "
        ''' <summary>
        ''' idx is a position in the full list; the active list and cursor are rebuilt afterwards.
        ''' </summary>
        Public Sub RemoveRecord(ByVal idx As Integer)
            m_Records.RemoveAt(idx)
            RefreshActiveRecords()
        End Sub

        ''' <summary>
        ''' Empties both lists and resets the cursor; ClearCursor below only drops the position.
        ''' </summary>
        Public Sub ClearAllRecords()
            m_Records.Clear()
            m_ActiveRecords.Clear()
            Me.m_Cursor = -1
        End Sub

        Public Sub ClearCursor()
            Me.m_Cursor = -1
        End Sub

        ''' <summary>
        ''' Walks backwards so RemoveAt does not shift records not yet visited. The active list is
        ''' not rebuilt here; each refresh already leaves Cancelled records out of it.
        ''' </summary>
        Public Sub Clean()
            Dim i As Integer
            For i = Me.m_Records.Count - 1 To 0 Step -1
                Dim rec As RecordObject = CType(Me.m_Records.Item(i), RecordObject)
                If rec.Status = RecordObject.RecordStatus.Cancelled Then
                    m_Records.RemoveAt(i)
                End If
            Next i
        End Sub

        ''' <summary>
        ''' Checks the full list, so a modified record counts even when it is deleted or cancelled.
        ''' </summary>
        Public Function IsModified() As Boolean Implements IDataCacheObject.IsModified
            Dim i As Integer
            Dim rec As RecordObject
            For i = 0 To Me.m_Records.Count - 1
                rec = CType(Me.m_Records(i), RecordObject)
                If rec.IsModified Then Return True
            Next

            Return False
        End Function

        ''' <summary>
        ''' A still-active record only gets its own Delete call here. A record already Deleted or
        ''' Cancelled instead triggers removal of Cancelled records, unless toClean is False, and a
        ''' rebuild of the active list.
        ''' </summary>
        Public Sub DeleteRecord(ByVal rec As RecordObject, Optional ByVal toClean As Boolean = True)
            If Not (rec.Status = RecordObject.RecordStatus.Deleted) And Not (rec.Status = RecordObject.RecordStatus.Cancelled) Then
                rec.Delete()
            Else
                If toClean Then Me.Clean()
                Me.RefreshActiveRecords()
            End If
        End Sub

        ''' <summary>
        ''' Calls Delete on each active record, from the last index down to 0.
        ''' </summary>
        Public Sub DeleteAllRecords()
            Dim i As Integer
            For i = ActiveRecordCount - 1 To 0 Step -1
                ActiveRecord(i).Delete()
            Next
        End Sub

        ''' <summary>
        ''' Deletes each active record whose UpperLevelIndex equals the given value, walking from
        ''' the end of the active list.
        ''' </summary>
        Public Sub DeleteDetailRecords(ByVal upperLevelIndex As Integer)
            Dim i As Integer
            For i = ActiveRecordCount - 1 To 0 Step -1
                Dim rec As RecordObject = ActiveRecord(i)
                If rec.UpperLevelIndex = upperLevelIndex Then
                    ActiveRecord(i).Delete()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the active list in full-list order from the records whose status is neither
        ''' Deleted nor Cancelled.
        ''' </summary>
        Protected Sub RefreshActiveRecords()
            Dim rec As RecordObject
            Dim i As Integer

            m_ActiveRecords.Clear()
            For i = 0 To Me.m_Records.Count - 1
                rec = CType(Me.m_Records.Item(i), RecordObject)
                If (rec.Status <> RecordObject.RecordStatus.Deleted AndAlso rec.Status <> RecordObject.RecordStatus.Cancelled) Then
                    m_ActiveRecords.Add(rec)
                End If
            Next
            ' The cursor keeps its index, limited to the last active record.
            m_Cursor = Math.Min(m_ActiveRecords.Count - 1, m_Cursor)
        End Sub
#End Region

#Region " Add / Insert Record "
        ''' <summary>
        ''' IndexOf gives -1 for a record not in the active list, which clears the cursor; the
        ''' resulting index is returned.
        ''' </summary>
        Public Function SetCursor(ByVal rec As RecordObject) As Integer
            m_Cursor = m_ActiveRecords.IndexOf(rec)
            Return CursorIndex
        End Function

        ''' <summary>
        ''' Returns the record's index in the full list, which can differ from its active index; the
        ''' cursor is not moved onto the new record.
        ''' </summary>
        Public Function AddRecord(ByVal rec As RecordObject) As Integer
            Dim idx As Integer = Me.m_Records.Add(rec)
            rec.ContainerTable = Me
            Me.RefreshActiveRecords()
            Return idx
        End Function

        ''' <summary>
        ''' idx is a full-list position; ArrayList.Insert accepts values from 0 up to the record
        ''' count.
        ''' </summary>
        Public Sub InsertRecord(ByVal idx As Integer, ByVal rec As RecordObject)
            Me.m_Records.Insert(idx, rec)
            rec.ContainerTable = Me
            RefreshActiveRecords()
        End Sub

        ''' <summary>
        ''' Turns an active position into a full-list position by counting active records until the
        ''' count equals idx, then inserts in front of that idx-th active record, counting from one.
        ''' With A active, B deleted, C active and idx 2, the loop stops at i = 2 and the record
        ''' lands before C. If the count never reaches idx, for example with idx 0, the loop ends
        ''' with i equal to the record count and the record is appended.
        ''' </summary>
        Public Sub InsertActiveRecord(ByVal idx As Integer, ByVal rec As RecordObject)
            Dim i As Integer
            Dim curRec As RecordObject
            Dim activeIdx As Integer = 0
            For i = 0 To Me.m_Records.Count - 1
                curRec = CType(Me.m_Records.Item(i), RecordObject)
                If curRec.Status <> RecordObject.RecordStatus.Deleted AndAlso curRec.Status <> RecordObject.RecordStatus.Cancelled Then
                    activeIdx += 1
                    If idx = activeIdx Then
                        Exit For
                    End If
                End If
            Next i
            Me.InsertRecord(i, rec)
        End Sub
#End Region

#Region " Copy record "
        ''' <summary>
        ''' Rolls back every record in the full list; the active list is not rebuilt afterwards.
        ''' </summary>
        Public Sub RollbackStatus()
            Dim i As Integer
            For i = 0 To RecordCount - 1
                CType(Me.m_Records.Item(i), RecordObject).RollbackStatus()
            Next i
        End Sub

        ''' <summary>
        ''' Creates an instance of the runtime type through a parameterless constructor and adds a
        ''' clone of every record, deleted and cancelled ones included. The clones' container
        ''' becomes the new table.
        ''' </summary>
        Public Function Clone() As TableObject
            Dim i As Integer
            Dim tbl As TableObject = CType(Me.GetType.InvokeMember("", Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing), TableObject)
            For i = 0 To Me.m_Records.Count - 1
                tbl.AddRecord(CType(Me.m_Records.Item(i), RecordObject).Clone())
            Next
            Return tbl
        End Function
#End Region


#Region " Search Record "
        ''' <summary>
        ''' Wraps the single field and value in one-element lists for the general overload.
        ''' </summary>
        Public Function Search(ByVal fieldName As String, ByVal fieldValue As Object, Optional ByVal activeRecordOnly As Boolean = True) As ArrayList
            Dim fieldNames As New ArrayList
            Dim fieldValues As New ArrayList
            fieldNames.Add(fieldName)
            fieldValues.Add(fieldValue)
            Return Search(fieldNames, fieldValues, activeRecordOnly)
        End Function

        ''' <summary>
        ''' A record matches only when every listed field equals its value by
        ''' GenericDataType.AreEqual, with fields and values paired by position. An empty field list
        ''' matches every record. Results are collected into a new list.
        ''' </summary>
        Public Function Search(ByVal fieldName As ArrayList, ByVal fieldValue As ArrayList, Optional ByVal activeRecordOnly As Boolean = True) As ArrayList
            Dim searchRecords As ArrayList
            If activeRecordOnly Then
                searchRecords = Me.m_ActiveRecords
            Else
                searchRecords = Me.m_Records
            End If

            Dim i, j As Integer
            Dim rec As RecordObject
            Dim tmpValue As Object
            Dim equal As Boolean
            Dim outputRecords As New ArrayList
            For i = 0 To searchRecords.Count - 1
                rec = CType(searchRecords.Item(i), RecordObject)
                equal = True
                For j = 0 To fieldName.Count - 1
                    tmpValue = rec(CType(fieldName(j), String))
                    If Not GenericDataType.AreEqual(tmpValue, fieldValue(j)) Then
                        equal = False
                        Exit For
                    End If
                Next
                If equal Then
                    outputRecords.Add(rec)
                End If
            Next
            Return outputRecords
        End Function
#End Region


#Region "AppendFrom"
        ''' <summary>
        ''' The source table must have exactly the same runtime type, not merely a derived one. Each
        ''' record goes through AddRecord, so the active list is rebuilt once per record. Without
        ''' cloning, the same records are shared and their container is set to this table.
        ''' </summary>
        Public Sub AppendFrom(ByVal tbl As TableObject, Optional ByVal cloneRecord As Boolean = True)
            If tbl Is Nothing Then Throw New ArgumentNullException
            If tbl.GetType.Equals(Me.GetType) Then
                Dim i As Integer
                Dim rec As RecordObject

                For i = 0 To tbl.RecordCount - 1
                    If cloneRecord Then
                        rec = tbl.Record(i).Clone
                    Else
                        rec = tbl.Record(i)
                    End If
                    Me.AddRecord(rec)
                Next
            Else
                Throw New Exception("Cannot append due to different TableObject type")
            End If
        End Sub

#End Region

#Region "Sort"
        ''' <summary>
        ''' Only active records are sorted, because the view comes from the active-only DataTable.
        ''' The existing active records are marked deleted but stay in the full list, and sorted
        ''' copies are added as new records at the end of the active list. When there is at least
        ''' one copy, the cursor ends on the last one. Field values come back from DBNull through
        ''' Formatter.ReplaceDBNull.
        ''' </summary>
        Public Sub Sort(ByVal SortExpression As String)
            ' 1) First create a dataview from this table object
            Dim dv As DataView = Me.ToDataView
            dv.Sort = SortExpression
            Dim dr As DataRowView

            ' 2) Load dataview back to "active records" collection.
            Dim aField As String
            Dim fields() As String
            Dim j As Integer
            Dim rec As RecordObject
            ' 2.0) extract the field names first
            If Me.RecordCount > 0 Then
                rec = Me.Record(0)
            Else
                rec = CreateRecord()
            End If
            fields = rec.DataFieldNames
            ' 2.1) clear all records
            Me.DeleteAllRecords()
            ' 2.2) reload based on the data view
            For j = 0 To dv.Count - 1
                rec = Me.AddNewRecord
                dr = dv.Item(j)
                For Each aField In fields
                    rec(aField) = Formatter.ReplaceDBNull(dr.Row(aField))
                Next
            Next
        End Sub
#End Region

#Region " Convert To DataTable "
        ''' <summary>
        ''' Selects which list ToDataTable converts.
        ''' </summary>
        Public Enum ConversionMode
            ActiveOnly
            AllRecords
        End Enum

        ''' <summary>
        ''' The interface version converts active records only.
        ''' </summary>
        Public Overridable Function ToDataTable() As DataTable Implements IDataCacheObject.ToDataTable
            Return Me.ToDataTable(ConversionMode.ActiveOnly)
        End Function

        ''' <summary>
        ''' Column types come from the values of the first record in the full list, or of a fresh
        ''' record when the table is empty. A field holding an Integer gives an Int32 column; a
        ''' field holding Nothing gives an Object column. Values pass through
        ''' Formatter.ReplaceByDBNull before being stored.
        ''' </summary>
        Public Overridable Function ToDataTable(ByVal mode As ConversionMode) As DataTable
            Dim rec As RecordObject
            If Me.m_Records.Count > 0 Then
                rec = CType(Me.m_Records.Item(0), RecordObject)
            Else
                rec = CreateRecord()
            End If
            Dim records As ArrayList
            Dim row As DataRow
            Dim colName As String
            Dim column As DataColumn
            Dim obj As Object

            Dim tbl As DataTable = New DataTable(rec.TableName)
            Dim fields As String() = rec.DataFieldNames
            Dim field As String
            For Each field In fields
                column = tbl.Columns.Add(field)
                obj = rec(field)
                If obj Is Nothing Then
                    column.DataType = GetType(Object)
                Else
                    column.DataType = obj.GetType
                End If
            Next

            Select Case mode
                Case ConversionMode.ActiveOnly
                    records = Me.m_ActiveRecords
                Case Else
                    records = Me.m_Records
            End Select

            For Each rec In records
                row = tbl.NewRow
                For Each colName In fields
                    row.Item(colName) = Formatter.ReplaceByDBNull(rec(colName))
                Next
                tbl.Rows.Add(row)
            Next

            Return tbl
        End Function

        ''' <summary>
        ''' Wraps the active-only DataTable, so deleted and cancelled records are not in the view.
        ''' </summary>
        Public Overridable Function ToDataView() As DataView
            Return New DataView(ToDataTable)
        End Function
#End Region
    End Class
End Namespace
