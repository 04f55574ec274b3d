Namespace BackupRestore.Dao
Public Class BackupRestoreDao
    Inherits Infrastructure.Db.RecordDao

    Public Function SearchByField(ByVal sKeyValues As Entity.BackupRestoreRO, ByVal orderBy As String) As DataTable
        Dim dt As DataTable = New DataTable()
        If Me.SearchDataTable(dt, sKeyValues, orderBy) Then
            Return dt
        Else
            Return Nothing
        End If
    End Function

End Class
End Namespace
