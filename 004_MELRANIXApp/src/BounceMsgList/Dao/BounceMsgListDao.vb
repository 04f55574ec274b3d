Namespace BounceMsgList.Dao
Public Class BounceMsgListDao
    Inherits Infrastructure.Db.RecordDao


    Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.BounceMsgList.Entity.BounceMsgListRO) As DataTable
        Dim orderBy As String

        orderBy = Entity.BounceMsgListRO.FN_BOUNCE_MSG
        Return SearchByField(sKeyValues, orderBy)

    End Function
    Public Function SearchExistByField(ByVal sKeyValues As MELRANIX.App.BounceMsgList.Entity.BounceMsgListRO) As Boolean
        Dim orderBy As String
        Dim dt As DataTable
        Dim isExist As Boolean = False

        orderBy = Entity.BounceMsgListRO.FN_BOUNCE_MSG
        dt = SearchByField(sKeyValues, orderBy)
        If dt.Rows.Count > 0 Then
            isExist = True
        End If

        Return isExist

    End Function

    Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.BounceMsgList.Entity.BounceMsgListRO, ByVal orderBy As String) As DataTable
        Dim dt As DataTable = New DataTable()
        If Me.SearchDataTable(dt, sKeyValues, orderBy) Then
            Return dt
        Else
            Return Nothing
        End If
    End Function

    Public Function SearchByField(ByVal sKeyValues As Entity.BounceMsgListRO, ByVal orderBy As String, ByVal fromIndex As Integer, ByVal maxRecords As Integer) As DataTable
        Dim dt As DataTable = New DataTable()
        If Me.SearchDataTable(dt, sKeyValues, orderBy, fromIndex, maxRecords) Then
            Return dt
        Else
            Return Nothing
        End If
    End Function

    Public Function FindDtlByField(ByVal criteria As Entity.BounceMsgListRO) As Entity.BounceMsgListTO

        Return Me.FindDtlByField(criteria, Entity.BounceMsgListRO.FN_BOUNCE_TYPE)

    End Function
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
