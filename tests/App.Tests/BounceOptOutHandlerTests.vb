Imports Xunit
Imports MELRANIX.App.BounceList.Entity
Imports MELRANIX.App.BounceList.Handler
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.App.OptOut.Handler

''' <summary>The bounce and opt-out lists, written as the service (005) and the import form (006) write them.</summary>
Public Class BounceOptOutHandlerTests
    ''' <summary>One bounce of the address as 005's AddBounceListTO records it: a new row, or one more count on the row.</summary>
    Private Shared Sub RecordBounce(ByVal handler As BounceListHandler, ByVal email As String, ByVal bounceType As Integer)
        Dim ro As New BounceListRO
        ro.FLD_EMAIL = email
        If handler.KeyExist(ro) Then
            ro = handler.FindByPK(ro)
            ro.FLD_BOUNCE_TYPE = bounceType
            If bounceType = 0 Then ro.FLD_COUNT_HARD_BOUNCE += 1 Else ro.FLD_COUNT_SOFT_BOUNCE += 1
            ro.Modify()
        Else
            ro.FLD_BOUNCE_TYPE = bounceType
            ro.FLD_LAST_MODIFY_DTTM = Date.Now
            ro.FLD_EMAIL_SUBJECT = "Undelivered"
            ro.FLD_EMAIL_CONTENT = "550 no such user"
            If bounceType = 0 Then ro.FLD_COUNT_HARD_BOUNCE = 1 Else ro.FLD_COUNT_SOFT_BOUNCE = 1
        End If
        Dim t As New BounceListTO
        t.AddRecord(ro)
        handler.SaveDetail(t)
    End Sub

    <Fact>
    Public Sub BouncesAreCountedPerAddress()
        Dim handler As New BounceListHandler(TestDb.NewSession())
        RecordBounce(handler, "ann@x.org", 0)
        RecordBounce(handler, "ann@x.org", 1)
        RecordBounce(handler, "bob@x.org", 1)

        Dim list As BounceListTO = handler.FindDtlByField4UpdateBounce()
        handler.Remove()
        Assert.Equal(2, list.ActiveRecordCount)
        Dim ann As BounceListRO = list.Search(BounceListRO.FN_EMAIL, "ann@x.org")(0)
        Assert.Equal({"1", "1", "1"}, {CStr(ann.FLD_BOUNCE_TYPE), CStr(ann.FLD_COUNT_HARD_BOUNCE), CStr(ann.FLD_COUNT_SOFT_BOUNCE)})
        Assert.Equal("550 no such user", ann.FLD_EMAIL_CONTENT)
    End Sub

    <Fact>
    Public Sub UndeterminedBounceGetsNextNumberAndIsRemovedWithItsRow()
        Dim session = TestDb.NewSession()
        Dim handler As New BounceListHandler(session)
        Dim t As Infrastructure.Application.AppTransaction = handler.Transaction
        t.BeginTrans()
        handler.Transaction = t
        For i As Integer = 1 To 2
            Dim seq As New Infrastructure.Resource.SequenceCatalog(session)
            seq.Transaction = t
            Dim ro As New BounceUndetermineListRO
            ro.FLD_EMAIL_ID = Format(Long.Parse(seq.GetNextValue(BounceUndetermineListRO.RUNTYPE_UNDETERMINE_ID).ToString), "0000000000")
            ro.FLD_EMAIL_SENT_FROM = "mailer-daemon@x.org"
            ro.Modify()
            handler.Save(ro)
            seq.Remove()
        Next
        t.CommitTrans()

        Dim stored As BounceUndetermineListTO = handler.FindBounceUndetermineDtlByField(New BounceUndetermineListRO)
        Dim kept As New DataTable
        kept.Columns.Add(BounceUndetermineListRO.FN_EMAIL_ID)
        kept.Rows.Add(stored(1).FLD_EMAIL_ID)
        handler.UpdateUndetermineBounceEmailList(kept, stored)
        Dim left As BounceUndetermineListTO = handler.FindBounceUndetermineDtlByField(New BounceUndetermineListRO)
        handler.Remove()

        Assert.Equal(2, stored.ActiveRecordCount)
        Assert.Equal(10, stored(0).FLD_EMAIL_ID.Length)
        Assert.Equal(Long.Parse(stored(0).FLD_EMAIL_ID) + 1, Long.Parse(stored(1).FLD_EMAIL_ID))
        Assert.Equal(1, left.ActiveRecordCount)
        Assert.Equal(stored(1).FLD_EMAIL_ID, left(0).FLD_EMAIL_ID)
    End Sub

    <Fact>
    Public Sub OptOutIsSavedOnceAndFoundByAddress()
        Dim session = TestDb.NewSession()
        For Each optOutType As String In New String() {"1", "0"}
            Dim handler As New OptOutHandler(session)
            Dim ro As New OptOutRO
            ro.FLD_EMAIL = "ann@x.org"
            If handler.KeyExist(ro) Then
                ro = handler.FindByPrimaryKey(ro)
                ro.Modify()
            End If
            ro.FLD_OPT_OUT_TYPE = optOutType
            ro.FLD_LAST_MODIFY_DTTM = Date.Now
            Dim t As New OptOutTO
            t.AddRecord(ro)
            handler.SaveDetail(t)
            handler.Remove()
        Next

        Dim finder As New OptOutHandler(session)
        Dim key As New OptOutRO
        key.FLD_EMAIL = "ann@x.org"
        Assert.Equal("0", finder.FindByPrimaryKey(key).FLD_OPT_OUT_TYPE)
        key.FLD_EMAIL = "bob@x.org"
        Assert.False(finder.KeyExist(key))
        Assert.Null(finder.FindByPrimaryKey(key))
        finder.Remove()
    End Sub

    <Fact>
    Public Sub UndeterminedOptOutMailIsNumberedFromItsSequence()
        Dim session = TestDb.NewSession()
        Dim handler As New OptOutHandler(session)
        Dim t As Infrastructure.Application.AppTransaction = handler.Transaction
        t.BeginTrans()
        handler.Transaction = t
        Dim seq As New Infrastructure.Resource.SequenceCatalog(session)
        seq.Transaction = t
        Dim ro As New OptOutUndetermineListRO
        ro.FLD_EMAIL_ID = Format(Long.Parse(seq.GetNextValue(OptOutUndetermineListRO.RUNTYPE_UNDETERMINE_ID).ToString), "0000000000")
        ro.FLD_EMAIL_SUBJECT = "please remove"
        ro.Modify()
        Assert.True(handler.Save(ro))
        seq.Remove()
        t.CommitTrans()
        handler.Remove()

        Dim dao As New Infrastructure.Db.RecordDao
        Dim found As OptOutUndetermineListRO = dao.FindByPrimaryKey(ro)
        dao.CloseDbConn()
        Assert.Equal("please remove", found.FLD_EMAIL_SUBJECT)
    End Sub
End Class
