' Extends RecordObject with a last-modified timestamp field and the timestamp originally read.
' Modify stamps the field with the system time. The copy methods decide which of the two
' timestamps the copy keeps.
Namespace Data
    <Serializable()> _
    Public Class ConcurrentRecordObject
        Inherits RecordObject

        ''' <summary>
        ''' The column name that holds the modification timestamp.
        ''' </summary>
        Public Const TIMESTAMP_FIELD_NAME As String = "last_modify_dttm"
        Public FLD_LAST_MODIFY_DTTM As Object = Nothing
        Public OriginalLastUpdateDTTM As Object = Nothing

        Public Overrides Sub Modify()
            MyBase.Modify()
            FLD_LAST_MODIFY_DTTM = SystemUtility.GetSystemDateTime()
        End Sub

        Public Overloads Function Clone() As ConcurrentRecordObject
            Dim result As ConcurrentRecordObject = MyBase.Clone()
            ' Copied explicitly so that a clone keeps the timestamp originally read along with the
            ' record data.
            result.OriginalLastUpdateDTTM = Me.OriginalLastUpdateDTTM
            Return result
        End Function

        Public Overloads Function CopyToNew() As ConcurrentRecordObject
            ' A copy meant to be inserted drops both timestamps and is marked NewlyCreated. As a
            ' result, it is saved as a new record with no earlier modification time.
            Dim result As ConcurrentRecordObject = Clone()
            result.Status = RecordObject.RecordStatus.NewlyCreated
            result.OriginalLastUpdateDTTM = Nothing
            result.FLD_LAST_MODIFY_DTTM = Nothing
            Return result
        End Function

    End Class

End Namespace
