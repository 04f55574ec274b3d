' Holds database constants and helpers. These cover a NULL literal, date formats for each vendor,
' filling in missing values, and mapping a configured vendor name to DBVendor. GetDefaultDBVendor
' reads the DB_VENDOR setting and passes it to ToVendor, which falls back to Oracle for anything
' it does not recognise.
Imports Infrastructure.Resource

Namespace Data

    Public Class DataUtility

        Public Const STR_DB_NULL As String = "NULL"

        ''' <summary>
        ''' The Oracle date format puts the day first and uses the month abbreviation. The MSSQL
        ''' formats below put the month first.
        ''' </summary>
        Public Const STR_DB_FMT_DATE_ORACLE As String = "dd-MMM-yyyy"
        Public Const STR_DB_FMT_DTTM_ORACLE As String = "dd-MM-yyyy HH:mm:ss"
        Public Const STR_DB_FMT_DATE_MSSQL As String = "MM-dd-yyyy"
        Public Const STR_DB_FMT_DTTM_MSSQL As String = "MM-dd-yyyy HH:mm:ss"

        ''' <summary>
        ''' Works ByRef, so only a caller's variable that holds Nothing is replaced, and any
        ''' existing value is kept.
        ''' </summary>
        Public Shared Sub FillDefaultValue(ByRef fieldValue As Object, ByVal defaultValue As Object)
            If fieldValue Is Nothing Then
                fieldValue = defaultValue
            End If
        End Sub

        Public Shared Function GetDefaultDBVendor() As DBVendor
            Return ToVendor(ConfigManager.GetConfig("DB_VENDOR"))
        End Function

        Public Shared Function ToVendor(ByVal vendor As String) As DBVendor
            ' Comparing a String with Nothing in Visual Basic is true for both Nothing and an
            ' empty string, so both give Oracle.
            If vendor = Nothing Then
                Return DBVendor.Oracle
            End If
            ' The upper-casing makes the match case-insensitive. For example, "mssql" maps to
            ' MSSQL, while "oracle" or any unknown name drops through to the Oracle default.
            Dim v As String = vendor.ToUpper
            Select Case v
                Case "MSSQL"
                    Return DBVendor.MSSQL
                Case "DB2"
                    Return DBVendor.DB2
                Case "SYBASE"
                    Return DBVendor.Sybase
                Case "INFOMIX"
                    Return DBVendor.Infomix
                Case "POSTGRESQL"
                    Return DBVendor.PostgreSQL
                Case "MYSQL"
                    Return DBVendor.MySQL
                Case "ACCESS"
                    Return DBVendor.Access
            End Select
            Return DBVendor.Oracle
        End Function

    End Class

End Namespace
