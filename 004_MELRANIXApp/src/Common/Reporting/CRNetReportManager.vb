' Wraps one Crystal Reports ReportDocument held in a private field, which OpenReport loads from a
' file and the other members then configure and export. OpenReport must run first, because every
' other member dereferences that field; after Clear sets it to Nothing, only OpenReport is usable.
' Connection setup flows from the credential overload into the ConnectionInfo overload, which logs
' on the main report and then each subreport through ApplyLogon. It throws at the first report
' whose tables fail the connectivity test.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Namespace Common.Reporting
    Public Class CRNetReportManager
        Inherits AbstractReportManager
        ''' <summary>
        ''' The only loaded document; it is Nothing until OpenReport runs and again after Clear.
        ''' </summary>
        Private crReportDocument As ReportDocument
        Public Sub New()
        End Sub

        Public Overrides Sub OpenReport(ByVal reportName As String)
            ' Closes any document loaded earlier, so reopening on the same manager does not leave
            ' the old one holding resources.
            If Not crReportDocument Is Nothing Then crReportDocument.Close()
            crReportDocument = New ReportDocument
            crReportDocument.Load(reportName)
        End Sub
        ''' <summary>
        ''' Set CrystalReports database connection information.
        ''' </summary>
        ''' <param name="crConnectionInfo">Confined ConnectionInfo object.</param>
        ''' <param name="schema">Database schema.</param>
        ''' <exception cref="System.Exception">Unable to logon represented database.</exception>
        ''' <remarks>
        ''' Database table twice logon work-around is made by Trim Leading schema name.
        ''' </remarks>
        Public Overrides Sub SetConnectionInfo(ByVal crConnectionInfo As ConnectionInfo, ByVal schema As String)
            '' connect main report
            If Not ApplyLogon(crReportDocument, crConnectionInfo, schema) Then
                Throw New Exception("Unable to logon main report.")
            End If
            '' connect subreport(s)
            Dim ro As ReportObject
            Dim subRO As SubreportObject
            ' Subreports carry their own table logons, so each subreport object in the main
            ' report's definition is opened and given the same connection and schema.
            For Each ro In crReportDocument.ReportDefinition.ReportObjects
                If (ro.Kind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject) Then
                    subRO = CType(ro, SubreportObject)
                    If Not ApplyLogon(crReportDocument.OpenSubreport(subRO.SubreportName), crConnectionInfo, schema) Then
                        Throw New Exception("Unable to logon sub report.")
                    End If
                End If
            Next
            crConnectionInfo = Nothing
        End Sub

        Public Overrides Sub SetConnectionInfo(ByVal userID As String, ByVal password As String, ByVal server As String, ByVal databaseName As String, ByVal schema As String)
            ' Builds a ConnectionInfo from the separate credential values and hands it to the
            ' other overload, so both paths share the same logon logic.
            Dim crConnectionInfo As New ConnectionInfo
            With crConnectionInfo
                .ServerName = server
                .DatabaseName = databaseName
                .UserID = userID
                .Password = password
            End With
            SetConnectionInfo(crConnectionInfo, schema)
        End Sub

        ''' <summary>
        ''' Perform report datasource location check and datasource location re-directs.
        ''' </summary>
        ''' <param name="cr">ReportDocument to be revised.</param>
        ''' <param name="ci">Connection information to apply.</param>
        ''' <param name="schema">database schema name.</param>
        ''' <remarks>Re-directing datasource location is ignored when a command query is used by a report.</remarks>
        Private Function ApplyLogon(ByVal cr As ReportDocument, ByVal ci As ConnectionInfo, ByVal schema As String) As Boolean
            Dim crTable As CrystalDecisions.CrystalReports.Engine.Table
            Dim crTableLogonInfo As TableLogOnInfo
            ' Each table gets the connection applied and is then tested; the first table that
            ' fails makes the function return False without visiting the remaining tables.
            For Each crTable In cr.Database.Tables
                crTableLogonInfo = crTable.LogOnInfo
                crTableLogonInfo.ConnectionInfo = ci
                crTable.ApplyLogOnInfo(crTableLogonInfo)
                '' issue: cannot distinguish schema changes of two databases.
                If crTable.TestConnectivity Then
                    '' skip parameter field of command query location changes
                    If String.Compare(crTable.Location, "Command", True) <> 0 Then
                        '' consider PL database be configured on same server.
                        If crTable.Location.IndexOf(".") > 0 Then
                            crTable.Location = crTable.Location.Substring(crTable.Location.LastIndexOf(".") + 1)
                        Else
                            crTable.Location = crTable.Location
                        End If
                    End If

                    ' With a non-empty schema, the stripped name gets a new prefix, so schema dbo
                    ' turns Orders into dbo.Orders; a Nothing or empty schema leaves the bare
                    ' table name.
                    If Not schema Is Nothing AndAlso String.Compare(crTable.Location, "Command", True) <> 0 Then
                        If Not schema.Equals("") Then
                            crTable.Location = schema + "." + crTable.Location
                        End If
                    End If
                Else
                    Return False
                End If
            Next
            Return True
        End Function

        Public Overrides Sub SetFormulaFields(ByVal formulafields As RptFieldItemCollection)
            Dim i As Integer
            ' Each item's Name is looked up among the report's existing formula fields, and its
            ' Value replaces that formula's text.
            For i = 0 To formulafields.Count - 1
                Me.crReportDocument.DataDefinition.FormulaFields.Item(formulafields(i).Name).Text = formulafields(i).Value
            Next
        End Sub

        Public Overrides Sub SetSelectionFormula(ByVal selectionformula As String)
            ' Replaces the report's record selection formula outright rather than adding to it.
            crReportDocument.DataDefinition.RecordSelectionFormula = selectionformula
        End Sub

        Public Overrides Sub Export(ByVal rmOption As ReportExportOption)
            Dim discFileDestinationOption As New CrystalDecisions.Shared.DiskFileDestinationOptions
            With discFileDestinationOption
                .DiskFileName = rmOption.DiskFileName
            End With
            With Me.crReportDocument.ExportOptions
                .DestinationOptions = discFileDestinationOption
                .ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                ' Only the PDF and Excel enum values are mapped; any other value throws before the
                ' export call is reached.
                Select Case rmOption.ExportFormat
                    Case ReportExportOption.ExportFormatEnum.AdobePDF
                        .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
                    Case ReportExportOption.ExportFormatEnum.ExcelDataOnly
                        .ExportFormatType = CrystalDecisions.Shared.ExportFormatType.Excel
                    Case Else
                        Throw New Exception("Invalid report export format.")
                End Select
            End With

            ' Page settings are forced to A4 with default duplex and no named printer just before
            ' exporting.
            With Me.crReportDocument.PrintOptions
                .PrinterName = Nothing
                .PrinterDuplex = PrinterDuplex.Default
                .PaperSize = PaperSize.PaperA4
            End With

            '' Method call starts export process 
            Me.crReportDocument.Export()
        End Sub

        '' === End of Report Exporting Functions ===

        '' === Begin Access Methods ===

        Public Overrides Sub SetParameter(ByVal idx As Integer, ByVal value As Object)
            ' Sets a parameter by its zero-based position; the overloads below address it by field
            ' name, optionally within a named subreport.
            Me.crReportDocument.SetParameterValue(idx, value)
        End Sub
        Public Overrides Sub SetParameter(ByVal fieldName As String, ByVal value As Object)
            Me.crReportDocument.SetParameterValue(fieldName, value)
        End Sub
        Public Overrides Sub SetParameter(ByVal fieldName As String, ByVal value As Object, ByVal subReport As String)
            Me.crReportDocument.SetParameterValue(fieldName, value, subReport)
        End Sub
        ''' <summary>
        ''' Report Object Accessor.
        ''' </summary>
        ''' <returns>ReportDocument object.</returns>
        Public Overrides Function GetReportDocument() As CrystalDecisions.CrystalReports.Engine.ReportDocument
            Return crReportDocument
        End Function

        '' release the resources explicitly.
        Public Overrides Sub Clear()
            ' Requires a loaded document, since the field is dereferenced before it is set to
            ' Nothing.
            crReportDocument.Close()
            crReportDocument = Nothing
        End Sub
        '=====================================================================
        ' End of Access Methods
        '---------------------------------------------------------------------
    End Class

End Namespace
