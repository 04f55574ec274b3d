Imports System.Reflection
Imports Infrastructure.Logging
Imports Infrastructure.Data

Namespace Data
    ''' <summary>	
    ''' Represents a generic data record. Contains generic properties and methods to operate on the record fields and field values.
    ''' </summary>	
    <Serializable()> Public Class RecordObject
        Implements IDataCacheObject

#Region " Declarations "
        'Maintains key values if record's primary key is modified
        Protected m_KeyBackup As Hashtable

        'Flag indicating if record's primary key is modified
        Protected m_KeyModified As Boolean = False

        ''' <summary>
        ''' Specifies the prefix added to data field name when generating the members of the derived entity class.
        ''' </summary>
        Protected Const FIELD_PREFIX As String = "FLD_"

        'Integer for storing the data level of the record in the datatable
        'It's used as primary value for creating parent-child record in Formatter
        Public UpperLevelIndex As Integer

        'Refer to the owner table of this record
        Public ContainerTable As TableObject

        ''' <summary>
        ''' Specifies status of a record indicating if the record is modified.
        ''' </summary>
        ''' <remarks>
        ''' To simplify the handling activities, this information is assumed to manage manually by the developers rather than automatically detected by the system.
        ''' </remarks>
        Public Enum RecordStatus As Byte
            ''' <summary>
            ''' Record is newly added or created in the memory by developers.
            ''' </summary>
            NewlyCreated
            ''' <summary>
            ''' Record is newly inserted into the database. This status must be assigned manually by developers after inserting.
            ''' </summary>
            Inserted
            ''' <summary>
            ''' Record is retrieved from the database.
            ''' </summary>
            Retrieved
            ''' <summary>
            ''' At least one data field value is changed.
            ''' </summary>
            Modified
            ''' <summary>
            ''' Record is updated to the database. This status must be assigned manually by developers after updating.
            ''' </summary>
            Updated
            ''' <summary>
            ''' Record is marked as deleted. This status must be assigned manually by developers after deleting.
            ''' </summary>
            Deleted
            ''' <summary>
            ''' Record is virtualized, not saved to database.
            ''' </summary>
            Cancelled
        End Enum
        ''' <summary>
        ''' Setting a data field never changes Status. Callers must call Modify themselves after
        ''' editing a record that came from the database.
        ''' </summary>
        Public Status As RecordStatus = RecordStatus.NewlyCreated

        'Contains database table name on which the data field values are retrieved or updated
        Protected m_TableName As String

        'Contains all important properties of the record data fields
        Protected m_Fields As Hashtable
#End Region

#Region " Internal Functions "
        'Removes field name prefix
        Protected Shared Function ToDataFieldName(ByVal name As String) As String
            ' Exactly four characters are removed, which is the length of FIELD_PREFIX, so
            ' changing the prefix means changing this count too.
            Return name.Remove(0, 4).ToUpper
        End Function

        ''' <summary>
        ''' Indicates if the passed field info represents for a data field (with the field name prefix).
        ''' </summary>
        ''' <param name="fieldInfo">
        ''' <b>System.Reflection.FieldInfo</b> object containing information of a member.
        ''' </param>
        ''' <returns>
        ''' Boolean value indicating if the field info specified represents for a data field.
        ''' </returns>
        Protected Shared Function IsDataField(ByVal fieldInfo As FieldInfo) As Boolean
            ' The match is case-sensitive, so a field named fld_x is not treated as a data field.
            Return fieldInfo.Name.StartsWith(FIELD_PREFIX)
        End Function
#End Region

        ''' <summary>
        ''' Constructor. Initializes the basic members and build all datafields (fields that starts with the RECORDfield prefix) information.
        ''' </summary>
        Public Sub New()
            Dim fields As FieldInfo()
            Dim fldInfo As FieldInfo
            Dim fldObj As RecordFieldObject

            ' The table must exist before the loop below fills it.
            Me.m_Fields = New Hashtable

            'Get all field information of the current instance
            fields = Me.GetType().GetFields()

            'For every field defined in the class...
            For Each fldInfo In fields

                'if the name of the field is recognized as a data field...
                If IsDataField(fldInfo) Then
                    'create a RecordFieldObject instance containing information of that database field.
                    fldObj = New RecordFieldObject(ToDataFieldName(fldInfo.Name), GenericDataType.ToGenericDataType(fldInfo.FieldType))

                    'Add that RecordFieldObject into hashtable for storing
                    Me.m_Fields.Add(fldObj.FieldName, fldObj)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sets field information on whether it is the primary key.
        ''' </summary>
        ''' <param name="fieldName">
        ''' Name of the field to be set.
        ''' </param>
        ''' <remarks>
        ''' Must be implemented manually in the derived classes.
        ''' </remarks>
        Protected Sub SetPrimaryKey(ByVal fieldName As String)
            ' Keys are stored upper-case. A name that matches no data field is ignored without
            ' error.
            fieldName = fieldName.ToUpper()

            If Me.m_Fields.Contains(fieldName) Then
                Dim recFldObj As RecordFieldObject = DirectCast(Me.m_Fields(fieldName), RecordFieldObject)
                recFldObj.PrimaryKey = True
            End If
        End Sub

        ''' <summary>
        ''' Specifies or retrieves the database table name.
        ''' </summary>
        ''' <value>
        ''' The database table name.
        ''' </value>
        Public Property TableName() As String
            Get
                Return Me.m_TableName
            End Get
            Set(ByVal value As String)
                Me.m_TableName = value
            End Set
        End Property

        ''' <summary>
        ''' Retrieves important information of all database fields.
        ''' </summary>
        ''' <value>
        ''' Array of <b>RecordFieldObject</b> that contains all important property of the record data fields.
        ''' </value>
        Public ReadOnly Property DataFields() As RecordFieldObject()
            Get
                ' Hashtable order is unspecified, so this array has no stable order. With no data
                ' fields, fields(-1) yields an empty array.
                Dim fields(Me.m_Fields.Values.Count - 1) As RecordFieldObject
                Me.m_Fields.Values.CopyTo(fields, 0)

                Return fields
            End Get
        End Property

        ''' <summary>
        ''' Retrieves all data field names.
        ''' </summary>
        ''' <value>
        ''' Array of text string which are the organized data field names.
        ''' </value>
        Public ReadOnly Property DataFieldNames() As String()
            Get
                Dim fields(Me.m_Fields.Keys.Count - 1) As String
                Me.m_Fields.Keys.CopyTo(fields, 0)
                ' Sorting gives the order that DataFieldValues, Equals and ToDataTable rely on.
                Array.Sort(fields)

                Return fields
            End Get
        End Property

        ''' <summary>
        ''' Retrieves all data field values.
        ''' </summary>
        ''' <value>
        ''' Array of objects containing data element values.
        ''' </value>
        ''' <remarks>
        ''' These values are returned in the order of the data fields (organized in alphabetical order)
        ''' </remarks>
        Public ReadOnly Property DataFieldValues() As Object()
            Get
                Dim fields As String()
                Dim values As New ArrayList
                Dim fldName As String

                'Arrange every field value into the array according to the order in alphabetical order of the field names.
                fields = Me.DataFieldNames
                For Each fldName In fields
                    ' values(i) always belongs to fields(i), because both come from the same
                    ' sorted name list.
                    values.Add(Me.DataFieldValue(fldName))
                Next

                Return values.ToArray
            End Get
        End Property

        ''' <summary>
        ''' Retrieves names of primary key data fields.
        ''' </summary>
        ''' <value>
        ''' String array containing primary key data field names.
        ''' </value>
        Public ReadOnly Property PrimaryKeyNames() As String()
            Get
                Dim primaryKeys As New ArrayList
                Dim dataFields As RecordFieldObject()
                Dim i As Integer

                'whenever a data field is defined as the primary key...
                dataFields = Me.DataFields
                For i = 0 To dataFields.Length - 1
                    If dataFields(i).PrimaryKey Then

                        'it's stored.
                        primaryKeys.Add(dataFields(i).FieldName)
                    End If
                Next

                ' The order follows DataFields, not the alphabet. The result is an empty array
                ' when no field was passed to SetPrimaryKey.
                Return primaryKeys.ToArray(GetType(String))
            End Get
        End Property

        ''' <summary>
        ''' Specifies or retrieves the value of the data field specified.
        ''' </summary>
        ''' <param name="dataFieldName">
        ''' Data field name.
        ''' </param>
        ''' <value>
        ''' Data field value.
        ''' </value>
        Default Public Property DataFieldValue(ByVal dataFieldName As String) As Object
            Get
                Dim fields As FieldInfo()
                Dim fldInfo As FieldInfo
                ' An unknown field and a field holding Nothing both return Nothing, so use
                ' HasDataField to tell them apart.
                Dim value As Object = Nothing

                'Normalize the data field name to upper case
                dataFieldName = dataFieldName.ToUpper

                'if the requested field is a known database field...
                If Me.m_Fields.Contains(dataFieldName) Then
                    'Retrieve the information of all class field names 
                    fields = Me.GetType().GetFields()

                    'and look for the class field corresponds to the database field name passed in to get that field's value
                    For Each fldInfo In fields
                        If IsDataField(fldInfo) AndAlso ToDataFieldName(fldInfo.Name) = dataFieldName Then
                            value = fldInfo.GetValue(Me)
                        End If
                    Next

                    Return value
                Else
                    'otherwise, just return a null value.
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As Object)
                Dim fields As FieldInfo()
                Dim fldInfo As FieldInfo

                dataFieldName = dataFieldName.ToUpper

                ' Setting an unknown field is silently ignored. A value that cannot be stored in
                ' the class field's type makes SetValue throw.
                If Me.m_Fields.Contains(dataFieldName) Then
                    fields = Me.GetType().GetFields()

                    For Each fldInfo In fields
                        If IsDataField(fldInfo) AndAlso ToDataFieldName(fldInfo.Name) = dataFieldName Then
                            fldInfo.SetValue(Me, Value)
                            Exit For
                        End If
                    Next
                End If
            End Set
        End Property

        Public ReadOnly Property BackupKeyValue(ByVal keyName As String) As Object
            Get
                ' The backup exists only between ModifyKey and ResetKeyModified.
                If Me.m_KeyBackup Is Nothing Then Return Nothing
                ' Backup keys are the upper-case names from PrimaryKeyNames, and keyName is not
                ' upper-cased here. A name in another case therefore returns Nothing.
                Return Me.m_KeyBackup.Item(keyName)
            End Get
        End Property

        ''' <summary>
        ''' Verifies if this RecordObject instance has the data field specified.
        ''' </summary>
        ''' <param name="fieldName">
        ''' Data field name.
        ''' </param>
        ''' <returns>
        ''' Boolean value indicating if the instance has the data field specified.
        ''' </returns>
        Public Function HasDataField(ByVal fieldName As String) As Boolean
            ' Unlike DataFieldValue, the name is not upper-cased here, so only the upper-case form
            ' is found.
            Return Me.m_Fields.ContainsKey(fieldName)
        End Function

        ''' <summary>
        ''' Duplicates itself into a new RecordObject instance with values being equal .
        ''' </summary>
        ''' <returns>
        ''' The RecordObject instance resulted.
        ''' </returns>
        ''' <remarks>
        ''' This function prevents the copied instance from having the same reference with the original instance. The copied RecordObject keeps the record status of the original.
        ''' </remarks>
        Public Overridable Function Clone() As RecordObject
            Dim copiedRec As RecordObject
            Dim recFldObj As RecordFieldObject
            Dim dataFields As RecordFieldObject()

            'Create a new instance as a copy
            copiedRec = CType(Me.GetType.InvokeMember("", BindingFlags.CreateInstance, Nothing, Nothing, Nothing), RecordObject)
            dataFields = Me.DataFields

            copiedRec.Status = Me.Status


            'Copy all the fields from the original instance to the new one
            For Each recFldObj In dataFields
                ' Values are assigned as they are. Value types are copied, but a field holding a
                ' reference object shares that object with the original.
                copiedRec.DataFieldValue(recFldObj.FieldName) = Me.DataFieldValue(recFldObj.FieldName)
            Next

            Return copiedRec
        End Function

        ''' <summary>
        ''' Duplicates this instance into a new one is considered newly created.
        ''' </summary>
        ''' <returns>
        ''' A <b>RecordObject</b> instance is duplicated from the current object.
        ''' </returns>
        Public Overridable Function CopyToNew() As RecordObject
            CopyToNew = Me.Clone
            ' The clone keeps the original's status, so it is reset here to make the copy insert
            ' as a new record.
            CopyToNew.Status = RecordStatus.NewlyCreated
        End Function

        ''' <summary>
        ''' Copies all the value of the data fields which are contained in both this instance and the RecordObject to this instance.
        ''' </summary>
        ''' <param name="rec">
        ''' <b>RecordObject</b> instance to be copied from.
        ''' </param>
        Public Overridable Sub CopyFieldValues(ByVal rec As RecordObject)
            Dim fieldNames As String()
            Dim i As Integer

            ' Only names present on both records are copied. Fields that exist only on this
            ' instance keep their current values.
            fieldNames = rec.DataFieldNames

            For i = 0 To fieldNames.Length - 1
                If Me.m_Fields.Contains(fieldNames(i)) Then
                    Me.DataFieldValue(fieldNames(i)) = rec.DataFieldValue(fieldNames(i))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Determines whether the record object specified is equal to the current record object instance.
        ''' </summary>
        ''' <param name="recordObj">
        ''' <b>RecordObject</b> instance to be checked for equality with this instance.
        ''' </param>
        ''' <returns>
        ''' Boolean value which is set True if the record object specified is equal to the current RecordObject instance. Otherwise, it is set False.
        ''' </returns>
        ''' <remarks>
        ''' The RecordObject instance is considered equal to this instance if all of its data fields are valued equally to the corresponding fields on this instance.
        ''' </remarks>
        Public Function Equals(ByVal recordObj As RecordObject) As Boolean
            Dim fldName As String, fldValue1 As Object, fldValue2 As Object

            ' recordObj must not be Nothing. Records of different classes are never equal, even
            ' when their field values match.
            If String.Compare(Me.GetType.FullName, recordObj.GetType.FullName) = 0 Then

                'Check equality of all field values.
                For Each fldName In Me.DataFieldNames
                    fldValue1 = Me.DataFieldValue(fldName)
                    fldValue2 = recordObj.DataFieldValue(fldName)

                    ' Status and key backup are not compared. Numbers are compared by value and
                    ' all other values as trimmed, case-insensitive text.
                    If Not GenericDataType.AreEqual(fldValue1, fldValue2) Then Return False
                Next
            Else
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Modifies the record status to <b>Modified</b> of it is currently at status <b>Retrieved</b>, <b>Updated</b> or <b>Inserted</b>.
        ''' </summary>
        ''' <remarks>
        ''' Central point of modifying record status. Can be overrided to perform specific process.
        ''' </remarks>
        Public Overridable Sub Modify()
            ' Only records that already exist in the database become Modified. NewlyCreated stays
            ' as it is so the record is still inserted, and Deleted and Cancelled are not
            ' overwritten.
            If Me.Status = RecordStatus.Retrieved Or Me.Status = RecordStatus.Updated Or Me.Status = RecordStatus.Inserted Then
                Me.Status = RecordStatus.Modified
            End If
        End Sub

        ''' <summary>
        ''' Stores original key value when the record primary key is modified for tracking purpose.
        ''' </summary>
        Public Overridable Sub ModifyKey()
            Dim keys As String(), i As Integer

            'If the key is already backupped or modified, do nothing
            If Me.m_KeyBackup Is Nothing And Not Me.m_KeyModified Then
                Me.m_KeyBackup = New Hashtable

                'For every primary key values...
                keys = Me.PrimaryKeyNames
                For i = 0 To keys.Length - 1

                    'Stores its original key value.
                    Me.m_KeyBackup.Add(keys(i), Me.DataFieldValue(keys(i)))
                Next

                Me.m_KeyModified = True
            End If
        End Sub

        ''' <summary>
        ''' Resets the keys modified status to false. Releases all values of keys that have been modified.
        ''' </summary>
        Public Overridable Sub ResetKeyModified()
            ' Call this once the key change has been saved. Until then BackupKeyValue returns the
            ' old key values.
            Me.m_KeyModified = False
            If Not Me.m_KeyBackup Is Nothing Then
                Me.m_KeyBackup.Clear()
                Me.m_KeyBackup = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Deletes the record and removes it from the table which is its owner
        ''' </summary>
        Public Sub Delete(Optional ByVal toClean As Boolean = True)
            'A newly created record is just cancelled
            'A record that is already cancelled is left as it is
            'Or else, modify and set its status to Deleted
            If Me.Status = RecordStatus.NewlyCreated Then
                ' A record that was never saved is only cancelled, so nothing is deleted from the
                ' database.
                Me.Status = RecordStatus.Cancelled
            ElseIf Me.Status <> RecordStatus.Cancelled Then
                ' Modify is still called so that an override sees the change before the status is
                ' set to Deleted.
                Me.Modify()
                Me.Status = RecordStatus.Deleted
            End If

            If Not Me.ContainerTable Is Nothing Then
                ' The status is set first, so the table receives the record already marked Deleted
                ' or Cancelled.
                Me.ContainerTable.DeleteRecord(Me, toClean)
            End If
        End Sub

        ''' <summary>
        ''' Checks this record object status to see if it is a modified one . In other words, if this record is modified, deleted or newly created.
        ''' </summary>
        Public Function IsModified() As Boolean Implements IDataCacheObject.IsModified
            ' Inserted, Updated, Retrieved and Cancelled count as unchanged, so a cancelled record
            ' is never written.
            If Me.Status = RecordStatus.Modified Or Me.Status = RecordStatus.NewlyCreated Or Me.Status = RecordStatus.Deleted Then Return True

            Return False
        End Function

        ''' <summary>
        ''' Extract all the value of the record object to return as DataTable object
        ''' </summary>
        ''' <returns>
        ''' All information of this record in a DataTable object.
        ''' </returns>
        Public Function ToDataTable() As DataTable Implements IDataCacheObject.ToDataTable
            Dim dt As New DataTable
            Dim recFldName As String
            Dim dr As DataRow
            Dim fieldNames As String()

            'Get all information about the database table field
            fieldNames = Me.DataFieldNames()

            'For every field...
            For Each recFldName In fieldNames
                If Me.DataFieldValue(recFldName) Is Nothing Then
                    ' A column's type comes from the current value, so the same record class can
                    ' produce Object or a concrete type depending on which fields are Nothing.
                    dt.Columns.Add(recFldName).DataType = GetType(Object)
                Else
                    'create a DataTable column with its name and data type.
                    dt.Columns.Add(recFldName).DataType = Me.DataFieldValue(recFldName).GetType
                End If
            Next

            'Then create a new row on the DataTable to store the value of the fields.
            dr = dt.NewRow
            For Each recFldName In fieldNames

                'Assign field value into DataRow. Nothing values are assigned DBNull value
                dr.Item(recFldName) = Formatter.ReplaceByDBNull(Me.DataFieldValue(recFldName))
            Next
            dt.Rows.Add(dr)

            Return dt
        End Function


        Public Property CursorIndex() As Integer Implements IDataCacheObject.CursorIndex
            Get
                ' A single record acts as a one-row cache object: the cursor is always 0 and
                ' assigned values are discarded.
                Return 0
            End Get
            Set(ByVal Value As Integer)

            End Set
        End Property

        Public ReadOnly Property RecordCount() As Integer Implements IDataCacheObject.RecordCount
            Get
                Return 1
            End Get
        End Property


        Public Overridable Sub FillDefaults()

        End Sub
        Public Function GetDataFieldNamesLike(ByVal filter As String) As String()
            Dim list As New ArrayList, i As Integer
            Dim dataFields As String()

            dataFields = Me.DataFieldNames()
            For i = 0 To dataFields.Length - 1
                ' Uses VB Like wildcards (*, ?, #, [..]). Field names are upper-case, so under
                ' Option Compare Binary "AMT*" matches AMT_TOTAL but "amt*" matches nothing.
                If dataFields(i) Like filter Then
                    list.Add(dataFields(i))
                End If
            Next
            list.Sort()

            Return list.ToArray(GetType(String))
        End Function

        ''' <summary>
        ''' Rolls back record status to differ from current according to the database operation.
        ''' </summary>
        ''' <remarks>
        ''' It was called after the record data was submitted to the database and withdrawn from it.
        ''' </remarks>
        Public Sub RollbackStatus()
            Dim newStatus As RecordObject.RecordStatus

            ' Undoes the status given after a database write: Inserted returns to NewlyCreated and
            ' Updated to Modified. All other statuses, including Deleted, stay unchanged.
            Select Case Me.Status
                Case RecordObject.RecordStatus.Inserted
                    newStatus = RecordObject.RecordStatus.NewlyCreated

                Case RecordObject.RecordStatus.Updated
                    newStatus = RecordObject.RecordStatus.Modified

                Case Else
                    Return
            End Select

            Me.Status = newStatus
        End Sub

        ''' <summary>
        ''' Refreshes the RecordObject's data fields using the database row information.
        ''' </summary>
        ''' <param name="row">
        ''' Contains information of the row will be refreshed to the record object.
        ''' </param>
        ''' <param name="toReset">
        ''' Specifies whether to reset values of the fields in the record that have no associated columns in the row.
        ''' </param>
        Public Sub LoadData(ByVal row As DataRow, Optional ByVal toReset As Boolean = False)
            Dim fields As String(), cols As DataColumnCollection, col As String
            Dim data As DataTable

            ' A missing row, or a row without a table, leaves the record unchanged.
            If row Is Nothing Then Return
            data = row.Table
            If data Is Nothing Then Return

            cols = data.Columns
            fields = Me.DataFieldNames

            For Each col In fields
                ' if the column is a data field, copy its value to the record objects's field.
                If cols.Contains(col) Then
                    Me.DataFieldValue(col) = Formatter.ReplaceDBNull(row(col))

                    ' if the column requires resetting...
                ElseIf toReset Then
                    ' Without toReset, fields that have no matching column keep their previous
                    ' values.
                    Me.DataFieldValue(col) = Nothing
                End If
            Next
        End Sub

        Public ReadOnly Property KeyModified() As Boolean
            Get
                Return Me.m_KeyModified
            End Get
        End Property
    End Class

End Namespace
