Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Namespace Common.Reporting

    ''' <summary>
    ''' RptHelper class, only for existing application backward compatibility.
    ''' use ReportManagerFactory to get used of a saperate reporting functions.
    ''' </summary>
    Public Class ReportHelper
        ''' <summary>
        ''' Each helper owns its own manager, so one helper works on one report at a time.
        ''' </summary>
        Private rm As AbstractReportManager = ReportManagerFactory.GetReportManager
        ''' <summary>
        ''' Open report file to memory buffer.
        ''' </summary>
        ''' <param name="reportPath">Full report file path and name</param>
        Public Sub OpenReport(ByVal reportPath As String)
            ' Opening a report replaces any document this helper already holds; call it before
            ' every other member.
            rm.OpenReport(reportPath)
        End Sub
        ''' <summary>
        ''' Set CrystalReports database connection information.
        ''' </summary>
        ''' <exception cref="Exception"></exception>
        ''' <remarks>
        ''' Database table twice logon work-around is made by Trim Leading schema name.
        ''' </remarks>
        Private Sub SetConnectionInfo(ByVal userID As String, ByVal password As String, ByVal server As String, ByVal databaseName As String, ByVal schema As String)
            rm.SetConnectionInfo(userID, password, server, databaseName, schema)
        End Sub


        ''' <summary>
        ''' Set CrystalReports database connection information.
        ''' </summary>
        Public Sub SetConnectionInfo(ByVal connInfo As ConnectionInfo, ByVal schema As String)
            rm.SetConnectionInfo(connInfo, schema)
        End Sub

        Public Sub SetConnectionInfo(ByVal userID As String, ByVal password As String, ByVal server As String, ByVal databaseName As String)
            ' A Nothing schema leaves every table location without a schema prefix.
            rm.SetConnectionInfo(userID, password, server, databaseName, Nothing)
        End Sub
        ''' <summary>
        ''' Set Parameter Value during runtime.
        ''' </summary>
        ''' <param name="idx">parameter order begins w/0.</param>
        Public Sub SetParameter(ByVal idx As Integer, ByVal value As Object)
            ' Index is zero-based in the main report's parameter order.
            rm.SetParameter(idx, value)
        End Sub
        ''' <summary>
        ''' Set Parameter Value during runtime.
        ''' </summary>
        ''' <param name="fieldName">Parameter field name.</param>
        Public Sub SetParameter(ByVal fieldName As String, ByVal value As Object)
            rm.SetParameter(fieldName, value)
        End Sub
        ''' <summary>
        ''' Set Parameter Value during runtime.
        ''' </summary>
        ''' <param name="fieldName">Parameter field name.</param>
        ''' <param name="subReport">subreport name</param>
        Public Sub SetParameter(ByVal fieldName As String, ByVal value As Object, ByVal subReport As String)
            ' The subReport name selects which subreport receives the value.
            rm.SetParameter(fieldName, value, subReport)
        End Sub

        Public Sub SetFormulaFields(ByVal formulafields As RptFieldItemCollection)
            rm.SetFormulaFields(formulafields)
        End Sub
        ''' <param name="selectionformula">Complete selection formula</param>
        Public Sub SetSelectionFormula(ByVal selectionformula As String)
            rm.SetSelectionFormula(selectionformula)
        End Sub

        ''' <summary>
        ''' The export format must be set; an unset format is rejected by the manager.
        ''' </summary>
        Public Sub Export(ByVal rmOption As ReportExportOption)
            rm.Export(rmOption)
        End Sub
        ''' <summary>
        ''' release report resource.
        ''' </summary>
        Public Sub Clear()
            ' After Clear the document is gone, so every member except OpenReport needs a new
            ' OpenReport first.
            rm.Clear()
        End Sub

        ''' <summary>
        ''' Find out the relative path to access reports.
        ''' In the installed Release version, Reports directory should be in same level of bin directory.
        ''' </summary>
        ''' <returns>Path to reports folder.</returns>
        Public Shared Function GetReportDirectory() As String
            Dim reportPath As String = System.AppDomain.CurrentDomain.BaseDirectory
            ' BaseDirectory already ends with a separator, so the folder name is appended
            ' directly. If an Operation folder exists here, this folder is the reports folder.
            Dim rptDir As String = reportPath & "Operation"
            Dim dirInfo As New System.IO.DirectoryInfo(rptDir)
            If Not dirInfo.Exists Then
                ' Cuts "bin\" by length only, so the base directory is expected to end in bin\.
                ' For example, C:\App\bin\ becomes C:\App\.
                Return reportPath.Substring(0, reportPath.Length - "bin\".Length)
            Else
                Return reportPath
            End If
        End Function

        Public Shared Function GetConnectionInfo() As ConnectionInfo
            Dim ci As New ConnectionInfo
            With ci
                .ServerName = "..\PR-MMM.dbm"
                ' The catalog name comes from configuration; the other values are fixed here.
                .DatabaseName = Infrastructure.Resource.ConfigManager.GetConfig("DB_INITIAL_CATALOG")
                .UserID = ""
                .Password = "YOUR_DB_PASSWORD"
            End With
            Return ci
        End Function

        Public Function GetReportDocument() As ReportDocument
            ' Returns the live document, which is Nothing before OpenReport or after Clear.
            Return rm.GetReportDocument
        End Function
        '=====================================================================
        ' End of Access Methods
        '---------------------------------------------------------------------
    End Class

End Namespace
