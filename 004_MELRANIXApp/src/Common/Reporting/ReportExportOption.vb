' Holds the target file path and format that the export step reads.
Namespace Common.Reporting
    Public Class ReportExportOption
        Public DiskFileName As String
        Public ExportFormat As ExportFormatEnum

        Public Enum ExportFormatEnum
            AdobePDF = 1
            ExcelDataOnly
        End Enum
    End Class
End Namespace
