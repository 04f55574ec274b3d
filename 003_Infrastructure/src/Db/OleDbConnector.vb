' Builds an OLE DB connection string from the DB_PROVIDER setting, a data source path under the
' application directory, an empty user ID, a password and an optional catalog. It then opens the
' connection and stores it with its type for DbConn.
Imports System.Data.OleDb
Imports Infrastructure.Resource
Imports System.Text

Namespace Db
    Public Class OleDbConnector
        Inherits AbstractDbConnector

        Public Sub New()
            Dim strConn As New StringBuilder()
            Dim fs As New FileSystemUtility()

            strConn.Append("Provider=")
            strConn.Append(ConfigManager.GetConfig("DB_PROVIDER"))
            strConn.Append(";Data Source=")
            strConn.Append(fs.GetAppPath() & InfConstant.DB_DATASOURCE)
            strConn.Append(";User ID=")
            strConn.Append("")
            strConn.Append(";Jet OLEDB:Database Password=")
            strConn.Append("<DB_PASSWORD>")

            Dim catalog As String = ConfigManager.GetConfig("DB_INITIAL_CATALOG")
            ' Initial Catalog is added only when the setting exists and Formatter.ToNullString of
            ' its trimmed text is not Nothing.
            If (catalog IsNot Nothing AndAlso Not Formatter.ToNullString(catalog.Trim()) Is Nothing) Then
                strConn.Append(";Initial Catalog=")
                strConn.Append(catalog)
            End If
            strConn.Append(";")

            Dim conn As New OleDbConnection(strConn.ToString())
            ' Opening here means a failed connection throws from the constructor, and so from
            ' DbConn's constructor through the factory.
            conn.Open()

            m_type = AbstractDbConnector.DbConnectorType.dbctOleDb
            m_conn = conn
        End Sub
    End Class
End Namespace
