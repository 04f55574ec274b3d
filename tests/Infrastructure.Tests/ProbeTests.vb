Imports Xunit
Public Class ProbeTests
    <Fact>
    Public Sub Probe()
        Dim r = TestHost.Root
        Console.WriteLine("APP=" & New Infrastructure.FileSystemUtility().GetAppPath())
    End Sub
End Class
