Namespace BackupRestore.Entity
''' <summary>
''' One recorded backup of the database: the backup file name (yyyyMMddHHmmss.bak) and the time it
''' was made.
''' </summary>
<Serializable()> Public Class BackupRestoreRO
    Inherits Infrastructure.Data.RecordObject

    Public FLD_BACKUP_NAME As String
    Public FLD_LAST_MODIFY_DTTM As Object

    Public Shared ReadOnly FN_BACKUP_NAME As String = "backup_name"

    Public Sub New()
        m_TableName = "backup_list"
        SetPrimaryKey(FN_BACKUP_NAME)
    End Sub

End Class
End Namespace
