Imports System.IO

''' <summary>A new database for a test: the stand-in makes PR-MMM.dbm again from PR-MMM.sql.</summary>
Public Module TestDb
    Public Function NewSession() As Infrastructure.Application.AppSession
        Dim db As String = Path.Combine(TestHost.Root, "PR-MMM.dbm")
        If File.Exists(db) Then File.Delete(db)
        Return New Infrastructure.Application.AppSession
    End Function
End Module
