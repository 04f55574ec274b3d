Namespace BounceMsgList.Dao
Public Class BounceMsgListDao
    Inherits Infrastructure.Db.RecordDao


    ''' <summary>
    ''' The default ordering for this search is by bounce message text.
    ''' </summary>
    Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.BounceMsgList.Entity.BounceMsgListRO) As DataTable
        Return SearchByField(sKeyValues, Entity.BounceMsgListRO.FN_BOUNCE_MSG)

    End Function
    ''' <summary>
    ''' True when the search ordered by bounce message returns at least one row.
    ''' </summary>
    Public Function SearchExistByField(ByVal sKeyValues As MELRANIX.App.BounceMsgList.Entity.BounceMsgListRO) As Boolean
        Return SearchByField(sKeyValues, Entity.BounceMsgListRO.FN_BOUNCE_MSG).Rows.Count > 0

    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty table when SearchDataTable reports failure, so callers
    ''' must check for Nothing.
    ''' </summary>
    Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.BounceMsgList.Entity.BounceMsgListRO, ByVal orderBy As String) As DataTable
        Dim dt As DataTable = New DataTable()
        If Me.SearchDataTable(dt, sKeyValues, orderBy) Then
            Return dt
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Paged variant: fromIndex and maxRecords go straight to SearchDataTable to limit the rows
    ''' returned.
    ''' </summary>
    Public Function SearchByField(ByVal sKeyValues As Entity.BounceMsgListRO, ByVal orderBy As String, ByVal fromIndex As Integer, ByVal maxRecords As Integer) As DataTable
        Dim dt As DataTable = New DataTable()
        If Me.SearchDataTable(dt, sKeyValues, orderBy, fromIndex, maxRecords) Then
            Return dt
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The default ordering for the typed list is by bounce type.
    ''' </summary>
    Public Function FindDtlByField(ByVal criteria As Entity.BounceMsgListRO) As Entity.BounceMsgListTO

        Return Me.FindDtlByField(criteria, Entity.BounceMsgListRO.FN_BOUNCE_TYPE)

    End Function
    ''' <summary>
    ''' Fills a BounceMsgListTO through SelectData and returns Nothing when SelectData reports
    ''' false.
    ''' </summary>
    Public Function FindDtlByField(ByVal criteria As Entity.BounceMsgListRO, ByVal orderBy As String) As Entity.BounceMsgListTO
        Dim dtObj As Entity.BounceMsgListTO = New Entity.BounceMsgListTO()
        If Me.SelectData(dtObj, criteria, orderBy) Then
            Return dtObj
        Else
            Return Nothing
        End If

    End Function

End Class
End Namespace
