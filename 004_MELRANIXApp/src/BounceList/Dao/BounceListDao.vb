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
        Dim dtObj As Entity.BounceListTO = New Entity.BounceListTO()
        If Me.SelectData(dtObj, criteria, orderBy) Then
            Return dtObj
        Else
            Return Nothing
        End If
    End Function

    Public Function FindBounceExcludeDtlByField(ByVal criteria As Entity.BounceExcludeListRO) As Entity.BounceExcludeListTO
        Dim dtObj As Entity.BounceExcludeListTO = New Entity.BounceExcludeListTO()
        If Me.SelectData(dtObj, criteria, Entity.BounceExcludeListRO.FN_EMAIL) Then
            Return dtObj
        Else
            Return Nothing
        End If
    End Function

    Public Function FindBounceUndetermineDtlByField(ByVal criteria As Entity.BounceUndetermineListRO) As Entity.BounceUndetermineListTO
        Dim dtObj As Entity.BounceUndetermineListTO = New Entity.BounceUndetermineListTO()
        If Me.SelectData(dtObj, criteria, Entity.BounceUndetermineListRO.FN_EMAIL_ID) Then
            Return dtObj
        Else
            Return Nothing
        End If
    End Function

End Class
End Namespace
