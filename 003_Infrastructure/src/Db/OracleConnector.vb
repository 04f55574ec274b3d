' Builds an OracleClient connection string with a fixed data source, credentials, Unicode enabled
' and pooling options read from configuration. It then opens the connection and stores it with its
' type for DbConn, so opening failures throw from the constructor.
Imports System.Data.OracleClient
Imports System.Text

Imports Infrastructure.Resource


Namespace Db
    Public Class OracleConnector
        Inherits AbstractDbConnector

        Public Sub New()

            Dim strConn As New StringBuilder()

            strConn.Append("Data Source=")
            strConn.Append("..\PR-TORRADOR.dbm")
            strConn.Append(";User ID=")
            strConn.Append("")
            strConn.Append(";Password=")
            strConn.Append("<DB_PASSWORD>")
            strConn.Append(";Unicode=true")

            ' Only the text TRUE, in any letter case, turns pooling on; a missing or other value
            ' turns it off.
            If String.Compare(ConfigManager.GetConfig("DB_CONN_POOLING"), _
                "TRUE", True) = 0 Then
                strConn.Append(";Pooling=true")
            Else
                strConn.Append(";Pooling=false")
            End If

            Dim str As String = ConfigManager.GetConfig("DB_CONN_LIFETIME")
            ' Settings that are present are inserted verbatim, for example "60" gives ";Connection
            ' Lifetime=60"; missing ones add nothing and leave the provider default.
            If Not str Is Nothing Then
                strConn.Append(";Connection Lifetime=")
                strConn.Append(str)
            End If

            str = ConfigManager.GetConfig("DB_MAX_POOL_SIZE")
            If Not str Is Nothing Then
                strConn.Append(";Max Pool Size=")
                strConn.Append(str)
            End If

            strConn.Append(";")

            Dim conn As New OracleConnection(strConn.ToString())
            conn.Open()

            m_type = AbstractDbConnector.DbConnectorType.dbctOracleDb
            m_conn = conn

        End Sub
    End Class
End Namespace
