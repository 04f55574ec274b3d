Imports System.Text
Imports Infrastructure

Namespace Campaign.Dao
Public Class CampaignDao
    Inherits Infrastructure.Db.RecordDao


    ''' <summary>
    ''' The default order for this search is campaign name.
    ''' </summary>
    Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.Campaign.Entity.CampaignRO) As DataTable
        Return SearchByField(sKeyValues, Entity.CampaignRO.FN_CAMPAIGN_NAME)

    End Function
    Public Function SearchExistByField(ByVal sKeyValues As MELRANIX.App.Campaign.Entity.CampaignRO) As Boolean
        Return SearchByField(sKeyValues, Entity.CampaignRO.FN_CAMPAIGN_NAME).Rows.Count > 0

    End Function

    ''' <summary>
    ''' Sets subscribe = 0 in the mail list table of every active campaign, using sKeyValues
    ''' verbatim as the where condition. Example: campaigns with IDs 5 and 7 and sKeyValues "email =
    ''' 'a@b'" run "Update mail_list_5 set subscribe = 0 where email = 'a@b'" and then the same
    ''' update on mail_list_7.
    ''' </summary>
    Public Function UpdateOptOut(ByVal sKeyValues As String) As Boolean

        Dim count As Int32
        Dim nCounter As Integer
        Dim rowSQL As StringBuilder
        Dim canUpdate As Boolean = False
        Dim criteria As New Entity.CampaignRO
        Dim dtObj As New Entity.CampaignTO

        ' Open And Close Db Connection Individual
        Me.InitDbConn()

        ' The criteria has no fields set, so the campaign list is loaded without a field filter.
        dtObj = Me.FindByField(criteria)
        If Not dtObj Is Nothing Then
            For nCounter = 0 To dtObj.ActiveRecordCount - 1
                rowSQL = New StringBuilder
                rowSQL.Append("Update mail_list_" & dtObj.ActiveRecord(nCounter).FLD_CAMPAIGN_ID & " set subscribe = 0")
                rowSQL.Append(" where " & sKeyValues)

                count = m_dbConn.ExecuteNonQuery(rowSQL.ToString)

                ' The result reflects only the last table updated. A count of 0 still counts as
                ' success, and with no campaigns the method returns False.
                If count >= 0 Then
                    canUpdate = True
                Else
                    canUpdate = False
                End If

            Next
        End If

        Return canUpdate

    End Function

    Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.Campaign.Entity.CampaignRO, ByVal orderBy As String) As DataTable
        Dim dt As DataTable = New DataTable()
        If Me.SearchDataTable(dt, sKeyValues, orderBy) Then
            Return dt
        Else
            Return Nothing
        End If
    End Function

    Public Function SearchByField(ByVal sKeyValues As Entity.CampaignRO, ByVal orderBy As String, ByVal fromIndex As Integer, ByVal maxRecords As Integer) As DataTable
        Dim dt As DataTable = New DataTable()
        If Me.SearchDataTable(dt, sKeyValues, orderBy, fromIndex, maxRecords) Then
            Return dt
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' isExist is never changed, so the result is True for any record; the call still opens the
    ''' connection.
    ''' </summary>
    Public Function CheckDelete(ByVal record As Entity.CampaignRO) As Boolean
        Dim isExist As Boolean = False
        ' Open And Close Db Connection Individual
        Me.InitDbConn()

        Return Not (isExist)

    End Function

    ''' <summary>
    ''' Builds "select * from &lt;table&gt;" and adds " where " plus the clause only when
    ''' BuildWhereClause returns a non-empty string, so criteria with no clause read the whole
    ''' table. Unlike the SelectData-based finders, it returns the filled object rather than
    ''' Nothing.
    ''' </summary>
    Public Function FindDtlByField(ByVal criteria As Entity.CampaignDtlRO) As Entity.CampaignDtlTO
        Dim dtObj As Entity.CampaignDtlTO = New Entity.CampaignDtlTO()
        Dim sWhere As String = Me.m_SqlBuilder.BuildWhereClause(criteria, Nothing)

        Dim sSQL As String

        ' Build 'select' statement
        sSQL = "select * from " & criteria.TableName
        If String.Compare(Formatter.ReplaceNullString(sWhere), "") <> 0 Then sSQL &= " where " & sWhere

        ' Select Database
        Me.FillTableObject(sSQL, dtObj)

        Return dtObj
    End Function
    ''' <summary>
    ''' Follows the same query pattern as FindDtlByField, applied to the attachment table named by
    ''' the criteria.
    ''' </summary>
    Public Function FindAttachmentByField(ByVal criteria As Entity.AttachmentRO) As Entity.AttachmentTO
        Dim dtObj As Entity.AttachmentTO = New Entity.AttachmentTO()
        Dim sWhere As String = Me.m_SqlBuilder.BuildWhereClause(criteria, Nothing)

        Dim sSQL As String

        ' Build 'select' statement
        sSQL = "select * from " & criteria.TableName
        If String.Compare(Formatter.ReplaceNullString(sWhere), "") <> 0 Then sSQL &= " where " & sWhere

        ' Select Database
        Me.FillTableObject(sSQL, dtObj)

        Return dtObj
    End Function

    ''' <summary>
    ''' Here the text from BuildWhereClause is appended directly after the select statement, with no
    ''' " where " added in this method.
    ''' </summary>
    Public Function FindByField(ByVal criteria As Entity.CampaignRO) As Entity.CampaignTO
        Dim dtObj As Entity.CampaignTO = New Entity.CampaignTO()
        Dim whereSQL As String
        Dim sSQL As String

        ' Build 'select' statement
        sSQL = Me.m_SqlBuilder.CreateSelectStatement(criteria)

        ' Build 'where' statement
        whereSQL = Me.m_SqlBuilder.BuildWhereClause(criteria, Nothing)

        sSQL &= whereSQL

        ' Select Database
        Me.FillTableObject(sSQL, dtObj)

        Return dtObj

    End Function

    ''' <summary>
    ''' Creates a mail list table with the columns email, list_type, user_name, custom_1 to
    ''' custom_30, subscribe, status and dead_email, all TEXT(255); email, list_type, status and
    ''' dead_email are NOT NULL. GetDeadMailListUpdateSQL updates status and dead_email, and
    ''' UpdateOptOut updates subscribe. Success means ExecuteNonQuery returned zero or more.
    ''' </summary>
    Public Function CreateMailListTable(ByVal strTableName As String) As Boolean
        Dim canCreate As Boolean = False
        Dim iRowAffected As Integer

        ' Open And Close Db Connection Individual
        Me.InitDbConn()

        Dim rowSQL As String = "CREATE TABLE " & strTableName & " ("

        rowSQL &= "email TEXT(255)  NOT NULL,"
        rowSQL &= "list_type TEXT(255)  NOT NULL,"
        rowSQL &= "user_name TEXT(255)  ,"
        rowSQL &= "custom_1 TEXT(255)  ,"
        rowSQL &= "custom_2 TEXT(255)  ,"
        rowSQL &= "custom_3 TEXT(255)  ,"
        rowSQL &= "custom_4 TEXT(255)  ,"
        rowSQL &= "custom_5 TEXT(255)  ,"
        rowSQL &= "custom_6 TEXT(255)  ,"
        rowSQL &= "custom_7 TEXT(255)  ,"
        rowSQL &= "custom_8 TEXT(255)  ,"
        rowSQL &= "custom_9 TEXT(255)  ,"
        rowSQL &= "custom_10 TEXT(255)  ,"
        rowSQL &= "custom_11 TEXT(255)  ,"
        rowSQL &= "custom_12 TEXT(255)  ,"
        rowSQL &= "custom_13 TEXT(255)  ,"
        rowSQL &= "custom_14 TEXT(255)  ,"
        rowSQL &= "custom_15 TEXT(255)  ,"
        rowSQL &= "custom_16 TEXT(255)  ,"
        rowSQL &= "custom_17 TEXT(255)  ,"
        rowSQL &= "custom_18 TEXT(255)  ,"
        rowSQL &= "custom_19 TEXT(255)  ,"
        rowSQL &= "custom_20 TEXT(255)  ,"
        rowSQL &= "custom_21 TEXT(255)  ,"
        rowSQL &= "custom_22 TEXT(255)  ,"
        rowSQL &= "custom_23 TEXT(255)  ,"
        rowSQL &= "custom_24 TEXT(255)  ,"
        rowSQL &= "custom_25 TEXT(255)  ,"
        rowSQL &= "custom_26 TEXT(255)  ,"
        rowSQL &= "custom_27 TEXT(255)  ,"
        rowSQL &= "custom_28 TEXT(255)  ,"
        rowSQL &= "custom_29 TEXT(255)  ,"
        rowSQL &= "custom_30 TEXT(255)  ,"
        rowSQL &= "subscribe TEXT(255)  ,"
        rowSQL &= "status TEXT(255)  NOT NULL,"
        rowSQL &= "dead_email TEXT(255) NOT NULL"
        rowSQL &= ");"

        iRowAffected = m_dbConn.ExecuteNonQuery(rowSQL)
        If (iRowAffected >= 0) Then
            canCreate = True
        Else
            canCreate = False
        End If

        Return canCreate
    End Function

    ''' <summary>
    ''' Probes for the table by running a select on it. Any exception, whatever its cause, is read
    ''' as the table not existing.
    ''' </summary>
    Public Function MailListTableExist(ByVal strTableName As String) As Boolean
        Dim tableExists As Boolean = False
        Dim iRowAffected As Integer

        ' Open And Close Db Connection Individual
        Me.InitDbConn()
        Dim rowSQL As String = "select * from " & strTableName

        Try
            iRowAffected = m_dbConn.ExecuteNonQuery(rowSQL)
            If (iRowAffected >= 0) Then
                tableExists = True
            End If

        Catch ex As Exception
            'Meaning the table is not exist
            tableExists = False

        End Try


        Return tableExists

    End Function

    ''' <summary>
    ''' Loads the campaigns matching criteria, ordered by campaign ID, and returns Nothing when
    ''' SelectData reports false.
    ''' </summary>
    Public Function FindByField4CampaignID(ByVal criteria As Entity.CampaignRO) As Entity.CampaignTO
        Dim dtObj As Entity.CampaignTO = New Entity.CampaignTO()
        If Me.SelectData(dtObj, criteria, Entity.CampaignRO.FN_CAMPAIGN_ID) Then
            Return dtObj
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Builds the update for one mail list table; markDead and bounceSQL are inserted verbatim, and
    ''' isIgnore adds status = 3. Example: ("mail_list_5", M, " email in ('a')", True) gives "Update
    ''' mail_list_5 set dead_email = M , status = 3 where  email in ('a')".
    ''' </summary>
    Public Function GetDeadMailListUpdateSQL(ByVal mailListTableName As String, ByVal markDead As String, ByVal bounceSQL As String, ByVal isIgnore As Boolean) As String

        Dim updateSQL As StringBuilder = New StringBuilder()

        updateSQL.Append("Update " & mailListTableName & " set dead_email = " & markDead)
        If isIgnore Then
            updateSQL.Append(" , status = 3")
        End If
        updateSQL.Append(" where " & bounceSQL)

        Return updateSQL.ToString()

    End Function

    'Purpose: Create the email SQL string for updating Mail_List and    Deal_Email
    Public Function GetDeadEmailSQLString(ByVal bounceList As ArrayList)
        ' Turns bounceList into an OR of IN conditions, in batches of at most 100 addresses,
        ' doubling single quotes so O'Neil becomes O''Neil. Example: 250 addresses give three
        ' conditions of 100, 100 and 50 joined by " or ". An empty list gives an empty string.
        Dim arrBounceEmail() As String
        Dim emailCondition As String = ""
        Dim batchSize As Integer
        Dim batch As ArrayList

        If bounceList.Count > 0 Then
            Do While bounceList.Count > 0
                If bounceList.Count > 100 Then
                    batch = bounceList.GetRange(0, 100)
                    batchSize = 100
                Else
                    batch = bounceList.GetRange(0, bounceList.Count)
                    batchSize = bounceList.Count
                End If

                ' ToArray with the String type needs every entry to be a String; an entry of
                ' another type makes the call throw.
                arrBounceEmail = CType(batch.ToArray(Type.GetType("System.String")), String())

                For nIndex As Integer = 0 To arrBounceEmail.Length - 1
                    arrBounceEmail(nIndex) = Replace(arrBounceEmail(nIndex), "'", "''")
                Next

                If emailCondition.Trim.Length > 0 Then
                    emailCondition = emailCondition & " or "
                End If

                emailCondition = emailCondition & " email in ('" & String.Join("' , '", arrBounceEmail) & "')"

                ' GetRange returns a view on bounceList, so removing the range from batch removes
                ' those entries from bounceList itself. This is what ends the loop, and it leaves
                ' the caller's list empty.
                batch.RemoveRange(0, batchSize)
            Loop
        End If

        Return emailCondition

    End Function

    ''' <summary>
    ''' For each table in mailListTableName, runs up to two updates. Soft-bounce addresses get
    ''' dead_email set to InfConstant.STR_NOT_DEAD_EMAIL with status untouched, and hard-bounce
    ''' addresses get InfConstant.STR_DEAD_EMAIL and status = 3. Both conditions are built once
    ''' before the loop, and building them empties the softBounce and hardBounce lists passed in.
    ''' </summary>
    Public Sub UpdateDeadMailStatus(ByVal mailListTableName As ArrayList, ByVal softBounce As ArrayList, ByVal hardBounce As ArrayList)
        Dim softBounceSQL As String = ""
        Dim hardBounceSQL As String
        Dim nCounter As Integer

        hardBounceSQL = ""
        softBounceSQL = GetDeadEmailSQLString(softBounce)
        hardBounceSQL = GetDeadEmailSQLString(hardBounce)

        Try
            For nCounter = 0 To mailListTableName.Count - 1
                ' Do soft bounce only
                If Formatter.ReplaceNullString(softBounceSQL).Trim.Length > 0 Then
                    m_dbConn.ExecuteNonQuery(GetDeadMailListUpdateSQL(mailListTableName(nCounter), InfConstant.STR_NOT_DEAD_EMAIL, softBounceSQL, False))
                End If

                If Formatter.ReplaceNullString(hardBounceSQL).Trim.Length > 0 Then
                    m_dbConn.ExecuteNonQuery(GetDeadMailListUpdateSQL(mailListTableName(nCounter), InfConstant.STR_DEAD_EMAIL, hardBounceSQL, True))
                End If

            Next nCounter

        Catch ex As Exception
            ' A bare Throw rethrows with the original stack trace, and the Finally calls
            ' CloseDbConn whether the updates succeed or fail.
            Throw
        Finally
            Me.CloseDbConn()
        End Try

    End Sub

    ''' <summary>
    ''' Updates one mail list row identified by list_type and email; the condition text is appended
    ''' directly to the output of CreateUpdateStatement. Only an update of exactly one row returns
    ''' True, so zero or several matching rows return False.
    ''' </summary>
    Public Function SaveMailList(ByVal mailListRO As Entity.CampaignDtlRO) As Boolean
        Dim iRowAffected As Integer
        Dim updateSQL As String

        ' Open And Close Db Connection Individual
        Me.InitDbConn()
        updateSQL = m_SqlBuilder.CreateUpdateStatement(mailListRO)
        updateSQL &= Entity.CampaignDtlRO.FN_LIST_TYPE & " = " & Formatter.ToSQLString(mailListRO.FLD_LIST_TYPE)
        updateSQL &= " and " & Entity.CampaignDtlImportRO.FN_EMAIL & " = " & Formatter.ToSQLString(mailListRO.FLD_EMAIL)

        iRowAffected = m_dbConn.ExecuteNonQuery(updateSQL)
        If iRowAffected = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Drops the named table. Any exception, such as the table not existing, yields False instead
    ''' of propagating.
    ''' </summary>
    Public Function DropMailListTable(ByVal campaignTableName As String) As Boolean
        Dim iRowAffected As Integer
        Dim deleteSQL As String

        ' Open And Close Db Connection Individual
        Me.InitDbConn()

        deleteSQL = "drop table " & campaignTableName
        Try

            iRowAffected = m_dbConn.ExecuteNonQuery(deleteSQL)
            If iRowAffected >= 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
End Namespace
