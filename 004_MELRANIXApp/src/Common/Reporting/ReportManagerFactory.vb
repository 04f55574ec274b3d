' Always supplies the Crystal Reports implementation of the abstract manager.
Namespace Common.Reporting
    Public Class ReportManagerFactory
        Public Shared Function GetReportManager() As AbstractReportManager
            Return New CRNetReportManager
        End Function
    End Class
End Namespace
