Namespace BounceList.Dao
Public Class BounceListDao
    Inherits Infrastructure.Db.RecordDao

    Public Function SearchByField(ByVal sKeyValues As Entity.BounceListRO) As DataTable
        Return SearchByField(sKeyValues, Entity.BounceListRO.FN_EMAIL)
    End Function

    Public Function SearchExistByField(ByVal sKeyValues As Entity.BounceListRO) As Boolean
        Dim dt As DataTable = SearchByField(sKeyValues)
        Return dt IsNot Nothing AndAlso dt.Rows.Count > 0
    End Function

    Public Function SearchByField(ByVal sKeyValues As Entity.BounceListRO, ByVal orderBy As String) As DataTable
        Dim dt As DataTable = New DataTable()
        If Me.SearchDataTable(dt, sKeyValues, orderBy) Then
            Return dt
        Else
            Return Nothing
        End If
    End Function

    Public Function FindDtlByField(ByVal criteria As Entity.BounceListRO) As Entity.BounceListTO
        Return Me.FindDtlByField(criteria, Entity.BounceListRO.FN_EMAIL)
    End Function

    Public Function FindDtlByField(ByVal criteria As Entity.BounceListRO, ByVal orderBy As String) As Entity.BounceListTO
        Return Fill(New Entity.BounceListTO(), criteria, orderBy)
    End Function

    Public Function FindBounceExcludeDtlByField(ByVal criteria As Entity.BounceExcludeListRO) As Entity.BounceExcludeListTO
        Return Fill(New Entity.BounceExcludeListTO(), criteria, Entity.BounceExcludeListRO.FN_EMAIL)
    End Function

    Public Function FindBounceUndetermineDtlByField(ByVal criteria As Entity.BounceUndetermineListRO) As Entity.BounceUndetermineListTO
        Return Fill(New Entity.BounceUndetermineListTO(), criteria, Entity.BounceUndetermineListRO.FN_EMAIL_ID)
    End Function

    ''' <summary>The rows whose fields equal the criteria's set fields, into the given table object.</summary>
    Private Function Fill(ByVal dtObj As Infrastructure.Data.TableObject, ByVal criteria As Infrastructure.Data.RecordObject, ByVal orderBy As String) As Infrastructure.Data.TableObject
        If Me.SelectData(dtObj, criteria, orderBy) Then
            Return dtObj
        Else
            Return Nothing
        End If
    End Function

End Class
End Namespace
