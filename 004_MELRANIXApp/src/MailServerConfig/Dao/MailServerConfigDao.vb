Imports MELRANIX.App.MailServerConfig.Entity
Namespace MailServerConfig.Dao

    ''' <summary>
    ''' Reads mail_server_config_list rows through RecordDao. Searches are ordered by server_type
    ''' unless an order is given.
    ''' </summary>
    Public Class MailServerConfigDao : Inherits Infrastructure.Db.RecordDao

        ''' <summary>
        ''' Query records by partial fields
        ''' </summary>
        ''' <param name="sKeyValues">Specifies which fields as search condition</param>
        Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.MailServerConfig.Entity.MailServerConfigRO) As DataTable
            Return SearchByField(sKeyValues, MailServerConfigRO.FN_SERVER_TYPE)
        End Function

        ''' <summary>
        ''' True when at least one row matches the fields set in sKeyValues.
        ''' </summary>
        Public Function SearchExistByField(ByVal sKeyValues As MELRANIX.App.MailServerConfig.Entity.MailServerConfigRO) As Boolean
            Return SearchByField(sKeyValues, MailServerConfigRO.FN_SERVER_TYPE).Rows.Count > 0
        End Function

        ''' <summary>
        ''' Query records by partial fields
        ''' </summary>
        ''' <param name="sKeyValues">Specifies which fields as search condition</param>
        Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.MailServerConfig.Entity.MailServerConfigRO, _
                                                    ByVal orderBy As String) As DataTable

            Dim dt As New DataTable

            ' Returns Nothing, not an empty table, when SearchDataTable reports failure, so
            ' callers must check for it.
            If SearchDataTable(dt, sKeyValues, orderBy) Then
                Return dt
            End If
            Return Nothing
        End Function

        '' Retrieve range data with partial field
        '' fromIndex: start from index
        '' maxRecords: maximum number of rows
        Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.MailServerConfig.Entity.MailServerConfigRO, _
                                                    ByVal orderBy As String, _
                                                    ByVal fromIndex As Integer, _
                                                    ByVal maxRecords As Integer) As DataTable


            Dim dt As New DataTable
            ' Follows the same rule as the unpaged search: Nothing on failure.
            If SearchDataTable(dt, sKeyValues, orderBy, fromIndex, maxRecords) Then
                Return dt
            End If
            Return Nothing

        End Function


    End Class

    ''' <summary>
    ''' Same pattern for the send_speed table, ordered by speed_id by default.
    ''' </summary>
    Public Class SendingSpeedConfigDao : Inherits Infrastructure.Db.RecordDao

        ''' <summary>
        ''' Query records by partial fields
        ''' </summary>
        ''' <param name="sKeyValues">Specifies which fields as search condition</param>
        Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.MailServerConfig.Entity.SendingSpeedConfigRO) As DataTable
            Return SearchByField(sKeyValues, SendingSpeedConfigRO.FN_SPEED_ID)
        End Function

        ''' <summary>
        ''' True when at least one send_speed row matches.
        ''' </summary>
        Public Function SearchExistByField(ByVal sKeyValues As MELRANIX.App.MailServerConfig.Entity.SendingSpeedConfigRO) As Boolean
            Return SearchByField(sKeyValues, SendingSpeedConfigRO.FN_SPEED_ID).Rows.Count > 0
        End Function

        ''' <summary>
        ''' Query records by partial fields
        ''' </summary>
        ''' <param name="sKeyValues">Specifies which fields as search condition</param>
        Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.MailServerConfig.Entity.SendingSpeedConfigRO, _
                                                    ByVal orderBy As String) As DataTable

            Dim dt As New DataTable

            ' Returns Nothing, not an empty table, on failure.
            If SearchDataTable(dt, sKeyValues, orderBy) Then
                Return dt
            End If
            Return Nothing
        End Function

        '' Retrieve range data with partial field
        '' fromIndex: start from index
        '' maxRecords: maximum number of rows
        Public Function SearchByField(ByVal sKeyValues As MELRANIX.App.MailServerConfig.Entity.SendingSpeedConfigRO, _
                                                    ByVal orderBy As String, _
                                                    ByVal fromIndex As Integer, _
                                                    ByVal maxRecords As Integer) As DataTable


            Dim dt As New DataTable
            If SearchDataTable(dt, sKeyValues, orderBy, fromIndex, maxRecords) Then
                Return dt
            End If
            Return Nothing
        End Function

        ' Find the default value of send speed
        Public Function FindDtlByField4DefaultSendingSpeed(ByVal criteria As MELRANIX.App.MailServerConfig.Entity.SendingSpeedConfigRO) As MELRANIX.App.MailServerConfig.Entity.SendingSpeedConfigTO
            Dim query As String
            Dim whereClause As String
            Dim list As New MELRANIX.App.MailServerConfig.Entity.SendingSpeedConfigTO

            InitDbConn()

            whereClause = m_SqlBuilder.BuildWhereClause(criteria, Nothing)
            ' The table name comes from criteria, so the query reads send_speed.
            query = "select * from " & criteria.TableName
            ' With an empty clause the query has no where, so every row is loaded.
            If String.Compare(Infrastructure.Formatter.ReplaceNullString(whereClause), "") <> 0 Then
                query &= " where " & whereClause
            End If
            FillTableObject(query, list)

            Return list

        End Function

        'Get the total data number of the current table
        Public Function FindDtlByField4TotalRecordCount() As Integer
            Dim criteria As New MELRANIX.App.MailServerConfig.Entity.SendingSpeedConfigRO
            InitDbConn()
            Dim dt As DataTable
            Dim query As String = "select count(*) from " & criteria.TableName

            dt = m_dbConn.GetDataTable(query)

            ' count(*) returns exactly one row with one cell.
            Return CInt(dt.Rows(0).Item(0))
        End Function
    End Class

End Namespace
