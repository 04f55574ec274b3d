Imports System.IO

''' <summary>A new database for a test: the stand-in makes PR-MMM.dbm again from PR-MMM.sql.</summary>
Public Module TestDb
    Public Function NewSession() As Infrastructure.Application.AppSession
        For Each f As String In Directory.GetFiles(TestHost.Root, "PR-MMM.dbm*")
            File.Delete(f)
        Next
        Return New Infrastructure.Application.AppSession
    End Function
End Module
