Imports Microsoft.Win32
Public Class VerifyMSApplicationExist


    Private Enum MSApplications
        Excel = 0
        Word = 1
        Access = 2
    End Enum
#Region "Common Functions"
    ''' <summary>
    ''' Checking Whether the Application is Installed in the Client Machine
    ''' </summary>
    ''' <param name="App">Name of the Application to be Checked</param>
    ''' <returns>True/False</returns>
    ''' <remarks>Reads the Registry from HKEY_CLASSES_ROOT registry key in the client machine.</remarks>
    Private Function isInstalled(ByVal App As MSApplications) As Boolean
        Dim progId As String = ""
        Select Case App
            Case MSApplications.Excel
                progId = "Excel.Application"
            Case MSApplications.Word
                progId = "Word.Application"
            Case MSApplications.Access
                progId = "Access.Application"
        End Select
        Try
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
            Dim appKey As Microsoft.Win32.RegistryKey = key.OpenSubKey(progId)
            If Not appKey Is Nothing Then
                Dim curVerKey As Microsoft.Win32.RegistryKey = appKey.OpenSubKey("CurVer")
                If Not curVerKey Is Nothing Then
                    Dim ver As String = CType(curVerKey.GetValue(""), String)
                    If App = MSApplications.Excel Then
                        Return CheckExcelCurrentVersion(ver)
                    End If
                End If
                Return True
            Else
                key.Close()
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function
#End Region
    Private Function CheckExcelCurrentVersion(ByVal curVer As String) As Boolean
        Try
            curVer = curVer.Replace("Excel.Application.", "")
            If Int32.Parse(curVer) > InfConstant.EXCEL_VERSION_9 Then
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Checks Whether the MS Excel Exist in the Client machin with the required version
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks>It will work for MS Office version 10 and later</remarks>
    Public Function IsExcelExistWithVersion10() As Boolean
        Return isInstalled(MSApplications.Excel)
    End Function

    ''' <summary>
    ''' Checks Whether the MS Word Exist in the Client machine
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Public Function IsWordExist() As Boolean
        Return isInstalled(MSApplications.Word)
    End Function

    ''' <summary>
    ''' Checks Whether the MS Access Exist in the Client machine
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Public Function IsAccessExist() As Boolean
        Return isInstalled(MSApplications.Access)
    End Function

End Class
