' Defines what a report engine wrapper must do so callers can open a report file, point its tables
' at a database, and fill in parameters, formula fields and record selection. It then exports the
' report to a disk file. Callers are expected to call OpenReport before any other member, and to
' call Clear when done to release the loaded document.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Namespace Common.Reporting
    Public MustInherit Class AbstractReportManager
        Public MustOverride Sub OpenReport(ByVal reportName As String)
        Public MustOverride Sub SetConnectionInfo(ByVal userID As String, ByVal password As String, ByVal server As String, ByVal databaseName As String, ByVal schema As String)
        Public MustOverride Sub SetConnectionInfo(ByVal connInfo As ConnectionInfo, ByVal schema As String)

        Public MustOverride Sub SetParameter(ByVal idx As Integer, ByVal value As Object)
        Public MustOverride Sub SetParameter(ByVal fieldName As String, ByVal value As Object)
        Public MustOverride Sub SetParameter(ByVal fieldName As String, ByVal value As Object, ByVal subReport As String)
        '---------------------------------------------------------------------------
        '                   Formula Field Function Set
        '
        Public MustOverride Sub SetFormulaFields(ByVal formulafields As RptFieldItemCollection)
        '---------------------------------------------------------------------------
        '                   Selection Formula Function Set
        '
        Public MustOverride Sub SetSelectionFormula(ByVal selectionformula As String)

        Public MustOverride Sub Export(ByVal rmOption As ReportExportOption)

        '' release the resources explicitly.
        Public MustOverride Sub Clear()

        ''' <summary>
        ''' Exposes the underlying engine document so callers can reach features that the other
        ''' members do not cover.
        ''' </summary>
        Public MustOverride Function GetReportDocument() As ReportDocument
    End Class
End Namespace
