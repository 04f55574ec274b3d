Imports System.IO

''' <summary>
''' Gives the code under test an application folder of its own: the empty TestHost.exe is copied to
''' a temp folder's bin\ and run in this AppDomain, so that Assembly.GetEntryAssembly (AppPath) is
''' there and AppPath\..\ (database, Log\, Backup\ ...) is the temp folder.
''' </summary>
Public NotInheritable Class TestHost
    Private Shared ReadOnly m_Lock As New Object
    Private Shared m_Root As String

    ''' <summary>The temp folder that plays the programs' out\ folder.</summary>
    Public Shared ReadOnly Property Root() As String
        Get
            SyncLock m_Lock
                If m_Root Is Nothing Then
                    Dim here As String = Path.GetDirectoryName(GetType(TestHost).Assembly.Location)
                    Dim folder As String = Path.Combine(Path.GetTempPath(), "melranix-tests-" & Guid.NewGuid().ToString("N"))
                    Directory.CreateDirectory(Path.Combine(folder, "bin"))
                    File.Copy(Path.Combine(here, "TestHost.exe"), Path.Combine(folder, "bin", "TestHost.exe"))
                    For Each sql As String In Directory.GetFiles(here, "*.sql")
                        File.Copy(sql, Path.Combine(folder, Path.GetFileName(sql)))
                    Next
                    AppDomain.CurrentDomain.ExecuteAssembly(Path.Combine(folder, "bin", "TestHost.exe"))
                    m_Root = folder
                End If
                Return m_Root
            End SyncLock
        End Get
    End Property
End Class
