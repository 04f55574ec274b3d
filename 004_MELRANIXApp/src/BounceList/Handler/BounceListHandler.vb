Imports Infrastructure

Namespace BounceList.Handler
Public Class BounceListHandler
    Inherits Infrastructure.Application.AppHandler
    ''' <summary>
    ''' Created in the constructor. The base-class hooks SetDaoClientInfo, SetDaoTransaction and
    ''' RemoveDao all act on this one DAO. It serves the BounceListRO, BounceUndetermineListRO and
    ''' BounceExcludeListRO lookups alike.
    ''' </summary>
    Protected m_Dao As Dao.BounceListDao

    Public Sub New(ByVal ci As Infrastructure.Application.AppSession)
        MyBase.New(ci)
        m_Dao = New Dao.BounceListDao
    End Sub
#Region " Implementation of Base-class "
    ''' <summary>
    ''' Base-class hook that copies this handler's ClientInfo onto m_Dao.
    ''' </summary>
    Protected Overrides Sub SetDaoClientInfo()
        m_Dao.ClientInfo = ClientInfo
    End Sub
#End Region

#Region " Public Function "
    Public Function SearchCount(ByVal criteria As Entity.BounceListRO) As Long
        Return Me.m_Dao.SelectCount(criteria.TableName, criteria, True)
    End Function
    Public Function Search(ByVal criteria As Entity.BounceListRO) As DataTable
        Return m_Dao.SearchByField(criteria)
    End Function
    Public Function SearchExistByField(ByVal criteria As Entity.BounceListRO) As Boolean
        Return m_Dao.SearchExistByField(criteria)
    End Function

    Public Function Search(ByVal criteria As Entity.BounceListRO, ByVal orderBy As String) As DataTable
        Return m_Dao.SearchByField(criteria, orderBy)
    End Function
    ''' <summary>
    ''' Checks a BounceListRO against stored records; the overload below does the same for
    ''' undetermined bounces.
    ''' </summary>
    Public Function KeyExist(ByVal criteria As Entity.BounceListRO) As Boolean
        Return m_Dao.Exists(criteria)
    End Function
    ''' <summary>
    ''' UpdateUndetermineBounceEmailList uses this to skip e-mail IDs that are already gone before
    ''' it loads them by primary key.
    ''' </summary>
    Public Function UndetermineKeyExist(ByVal criteria As Entity.BounceUndetermineListRO) As Boolean
        Return m_Dao.Exists(criteria)
    End Function
    ''' <summary>
    ''' Returns True whenever m_Dao.Save returns. The DAO's own result, if any, is not passed on, so
    ''' a failure reaches the caller as an exception.
    ''' </summary>
    Public Function Save(ByVal record As Entity.BounceUndetermineListRO) As Boolean
        m_Dao.Save(record)
        Return True
    End Function
    Public Function Save(ByVal record As Entity.BounceListRO) As Boolean
        m_Dao.Save(record)
        Return True
    End Function

#End Region

#Region " Implementation of Base-class "
    ''' <summary>
    ''' Base-class hook for releasing the DAO; it closes the DAO's database connection.
    ''' </summary>
    Protected Overrides Sub RemoveDao()
        m_Dao.CloseDbConn()
    End Sub

    ''' <summary>
    ''' Passes the handler's current m_AppTrans to the DAO, so DAO statements join the handler's
    ''' transaction.
    ''' </summary>
    Protected Overrides Sub SetDaoTransaction()
        m_Dao.SetTransaction(m_AppTrans)
    End Sub

#End Region

#Region " Additional Function "
    Public Function FindByPK(ByVal criteria As Entity.BounceListRO) As Entity.BounceListRO
        Return Me.m_Dao.FindByPrimaryKey(criteria)
    End Function
    ''' <summary>
    ''' Loads the stored undetermined-bounce record so that a deletion works on the persisted row
    ''' rather than on a criteria object.
    ''' </summary>
    Public Function FindUndetermineByPrimaryKey(ByVal criteria As Entity.BounceUndetermineListRO) As Entity.BounceUndetermineListRO
        Return Me.m_Dao.FindByPrimaryKey(criteria)
    End Function
    Public Function FindDtlByField(ByVal criteria As Entity.BounceListRO) As Entity.BounceListTO
        Return Me.m_Dao.FindDtlByField(criteria)
    End Function
    Public Function FindBounceExcludeDtlByField(ByVal criteria As Entity.BounceExcludeListRO) As Entity.BounceExcludeListTO
        Return Me.m_Dao.FindBounceExcludeDtlByField(criteria)
    End Function
    Public Function FindBounceUndetermineDtlByField(ByVal criteria As Entity.BounceUndetermineListRO) As Entity.BounceUndetermineListTO
        Return Me.m_Dao.FindBounceUndetermineDtlByField(criteria)
    End Function
    ''' <summary>
    ''' Passes a criteria object with no fields set, so the bounce list is read without a field
    ''' filter. Rows are sorted by last-modify time, newest first, then by email.
    ''' </summary>
    Public Function FindDtlByField4UpdateBounce() As Entity.BounceListTO
        Dim criteria As Entity.BounceListRO = New Entity.BounceListRO
        Return Me.m_dao.FindDtlByField(criteria, Entity.BounceListRO.FN_LAST_MODIFY_DTTM & " desc, " & Entity.BounceListRO.FN_EMAIL)
    End Function

    ''' <summary>
    ''' Marks bounce records for deletion according to strMode and saves them in one transaction.
    ''' Mode "1" marks every record, "2" only those selected in dataSource (see IsSelectedRecord),
    ''' "3" hard bounces and "4" soft bounces. Any other mode marks nothing but still calls
    ''' SaveDetail. An empty dataSource makes the method do nothing, even for the modes that ignore
    ''' the selection.
    ''' </summary>
    Public Sub DeleteBounceList(ByVal dataSource As DataTable, ByVal strMode As String)
        Dim dtObj As Entity.BounceListTO
        Dim nCounter As Integer
        Dim appHandler As Campaign.Handler.CampaignHandler
        Dim appTransaction As Infrastructure.Application.AppTransaction = Me.Transaction

        If dataSource.Rows.Count > 0 Then
            Try
                ' The begun transaction is assigned back to this handler and to the
                ' CampaignHandler below, so both work on the same transaction and the deletion
                ' commits or rolls back as one unit.
                appTransaction.BeginTrans()
                Me.Transaction = appTransaction

                appHandler = New MELRANIX.App.Campaign.Handler.CampaignHandler(m_ClientInfo)

                appHandler.Transaction = appTransaction

                dtObj = New Entity.BounceListTO()
                ' The whole bounce list is loaded, not just the selected rows; each record is then
                ' tested against the mode in the loop.
                dtObj = Me.FindDtlByField4UpdateBounce()

                If Not dtObj Is Nothing Then
                    For nCounter = 0 To dtObj.RecordCount - 1
                        If String.Compare(strMode, "1") = 0 Then
                            dtObj(nCounter).Delete(True)

                        ElseIf String.Compare(strMode, "2") = 0 Then
                            If IsSelectedRecord(dataSource, dtObj(nCounter).FLD_EMAIL) Then
                                dtObj(nCounter).Delete(True)
                            End If
                        ElseIf String.Compare(strMode, "3") = 0 Then   'Delete all dead (hard) bounce
                            If String.Compare(dtObj(nCounter).FLD_BOUNCE_TYPE, InfConstant.BOUNCE_HARD_TYPE) = 0 Then
                                dtObj(nCounter).Delete(True)
                            End If
                        ElseIf String.Compare(strMode, "4") = 0 Then
                            If String.Compare(dtObj(nCounter).FLD_BOUNCE_TYPE, InfConstant.BOUNCE_SOFT_TYPE) = 0 Then
                                dtObj(nCounter).Delete(True)
                            End If
                        End If
                    Next

                    ' The loop only marks records with Delete(True); SaveDetail is the step that
                    ' writes the marked list.
                    Me.SaveDetail(dtObj)
                End If

                appTransaction.CommitTrans()

            Catch exp As Exception
                ' Any failure rolls back the whole batch and rethrows, so a partial deletion is
                ' never committed.
                appTransaction.RollbackTrans()
                Throw exp
            Finally
                appHandler.Remove()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' True when some row of dataSource has Action "1" and an email equal to strEmail. Comparisons
    ''' are exact and case-sensitive, and the scan stops at the first match. Example: rows (a@x,
    ''' "1") and (b@x, "0") select a@x only.
    ''' </summary>
    Private Function IsSelectedRecord(ByVal dataSource As DataTable, ByVal strEmail As String)
        Dim nCounter As Long
        Dim bSelected As Boolean = False

        For nCounter = 0 To dataSource.Rows.Count - 1
            If String.Compare(dataSource.Rows(nCounter).Item("Action").ToString(), "1") = 0 And _
               String.Compare(dataSource.Rows(nCounter).Item(Entity.BounceListRO.FN_EMAIL).ToString(), strEmail) = 0 Then
                bSelected = True
                Exit For
            End If
        Next nCounter
        Return bSelected
    End Function

    'Purpose: Remove email from Dead_Email Table
    Public Sub UpdateMailList(ByVal dataSource As DataTable)
        ' Splits dataSource by its Action column: rows with Action "1" go to the ignore list and
        ' all others to the remove list. Both lists go to CampaignHandler.UpdateDeadMailStatus
        ' inside one transaction, which is rolled back and rethrown on failure. With no rows, no
        ' transaction is begun.
        Dim appHandler As Campaign.Handler.CampaignHandler
        Dim nCounter As Integer
        Dim arrRemoveList As ArrayList = New ArrayList
        Dim arrIgnoreList As ArrayList = New ArrayList
        Dim appTransaction As Infrastructure.Application.AppTransaction = Me.Transaction

        For nCounter = 0 To dataSource.Rows.Count - 1
            If String.Compare(dataSource.Rows(nCounter).Item("Action"), "1") = 0 Then
                arrIgnoreList.Add(dataSource.Rows(nCounter).Item(Entity.BounceListRO.FN_EMAIL).ToString())
            Else
                arrRemoveList.Add(dataSource.Rows(nCounter).Item(Entity.BounceListRO.FN_EMAIL).ToString())
            End If
        Next nCounter

        If arrRemoveList.Count > 0 OrElse arrIgnoreList.Count > 0 Then
            Try
                appTransaction.BeginTrans()
                Me.Transaction = appTransaction

                appHandler = New MELRANIX.App.Campaign.Handler.CampaignHandler(m_ClientInfo)

                appHandler.Transaction = appTransaction

                appHandler.UpdateDeadMailStatus(arrRemoveList, arrIgnoreList)

                appTransaction.CommitTrans()

            Catch exp As Exception
                appTransaction.RollbackTrans()
                Throw exp
            Finally
                appHandler.Remove()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes the undetermined-bounce records whose e-mail IDs were active in
    ''' originalBounceUndetermineListTO but no longer appear in bounceUndetermineListDT. Example:
    ''' original IDs A, B and C, with grid rows A, C and a blank row, give removeIdList = B, so only
    ''' B is deleted.
    ''' </summary>
    Public Sub UpdateUndetermineBounceEmailList(ByVal bounceUndetermineListDT As DataTable, ByVal originalBounceUndetermineListTO As Entity.BounceUndetermineListTO)

        Dim recordAddDttm As DateTime = SystemUtility.GetSystemDateTime()
        Dim strEmailId As String
        Dim i As Integer
        Dim bounceUndetermineObj As Entity.BounceUndetermineListRO
        Dim removeIdList As Collections.ArrayList
        Dim oldIdList As Collections.ArrayList
        Dim currentIdList As Collections.ArrayList
        Dim newIdList As Collections.ArrayList
        Try
            removeIdList = New Collections.ArrayList
            oldIdList = New Collections.ArrayList
            currentIdList = New Collections.ArrayList
            newIdList = New Collections.ArrayList

            ' copy original list into oldIdList
            For i = 0 To originalBounceUndetermineListTO.ActiveRecordCount - 1
                bounceUndetermineObj = originalBounceUndetermineListTO.ActiveRecord(i)
                oldIdList.Add(originalBounceUndetermineListTO.ActiveRecord(i).FLD_EMAIL_ID)
            Next

            ' collect the e-mail IDs still in the grid
            For i = 0 To bounceUndetermineListDT.Rows.Count - 1
                strEmailId = bounceUndetermineListDT.Rows(i).Item(Entity.BounceUndetermineListRO.FN_EMAIL_ID).ToString.Trim
                ' Blank IDs are skipped and duplicates kept out, so currentIdList holds each
                ' trimmed ID once.
                If (String.Compare(Formatter.ReplaceNullString(strEmailId), "") <> 0) AndAlso (Not currentIdList.Contains(strEmailId)) Then
                    currentIdList.Add(bounceUndetermineListDT.Rows(i).Item(Entity.BounceUndetermineListRO.FN_EMAIL_ID).ToString.Trim)
                End If
            Next i

            ' search out those Email_ID has been remove from oldIdList
            For i = 0 To oldIdList.Count - 1
                If Not currentIdList.Contains(oldIdList(i)) Then
                    removeIdList.Add(oldIdList(i))
                End If
            Next

            ' if found removed email
            If removeIdList.Count > 0 Then
                Dim deleteBounceUndetermineTO As Entity.BounceUndetermineListTO = New Entity.BounceUndetermineListTO
                ' set delete action flag for removing Email_ID
                For i = 0 To removeIdList.Count - 1
                    bounceUndetermineObj = New Entity.BounceUndetermineListRO
                    bounceUndetermineObj.FLD_EMAIL_ID = removeIdList(i)

                    ' IDs that no longer exist are skipped. Each remaining record is loaded by
                    ' primary key, marked for deletion and collected, so all deletions are written
                    ' by the single SaveDetail call after the loop.
                    If Me.UndetermineKeyExist(bounceUndetermineObj) Then

                        bounceUndetermineObj = Me.FindUndetermineByPrimaryKey(bounceUndetermineObj)
                        bounceUndetermineObj.Delete(True)
                        deleteBounceUndetermineTO.AddRecord(bounceUndetermineObj)

                    End If
                Next i
                Me.SaveDetail(deleteBounceUndetermineTO)
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
#End Region

End Class
End Namespace
