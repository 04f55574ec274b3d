' Thin shared helpers over System.IO.Path and Directory for splitting file paths, listing the
' files of one folder by extension or name fragment, and removing duplicates from a list.
Imports System
Imports System.IO

Partial Public Class FileSystemHelper
    Public Enum searchCriteria
        FileExtension
        FileName
    End Enum

    Public Shared Function GetFileNameWithoutExtension(ByVal FilePath As String) As String
        Return Path.GetFileNameWithoutExtension(FilePath)
    End Function

    Public Shared Function GetFileName(ByVal FilePath As String) As String
        Return Path.GetFileName(FilePath)
    End Function

    Public Shared Function GetFileExtension(ByVal FilePath As String) As String
        Return Path.GetExtension(FilePath)
    End Function


    ''' <summary>
    ''' Removes duplicates by using each item as a Hashtable key, so equality is the items' own
    ''' Equals, which for strings is case-sensitive. The result follows the Hashtable's enumeration
    ''' order, not the input order, and a Nothing item makes the Hashtable throw.
    ''' </summary>
    Public Shared Function GetDistinctFileList(ByVal fileList As ArrayList) As ArrayList
        Dim hObj As New Hashtable, i As Integer
        Dim returnList As New ArrayList


        For i = 0 To fileList.Count - 1
            If Not hObj.ContainsKey(fileList(i)) Then
                hObj.Add(fileList(i), fileList(i))
            End If
        Next

        Dim item As IEnumerator = hObj.Values.GetEnumerator

        While item.MoveNext
            returnList.Add(item.Current)
        End While

        Return returnList
    End Function

    Public Shared Function GetFileList(ByVal filePath As String, ByVal pattern As String) As String()
        Return Directory.GetFiles(filePath, pattern)
    End Function

    ''' <summary>
    ''' Builds a pattern for the overload above: FileExtension with "txt" gives "*.txt", and
    ''' FileName with "log" gives "*log*.*". Only the top folder is searched, and a value outside
    ''' the enum returns Nothing.
    ''' </summary>
    Public Shared Function GetFileList(ByVal filePath As String, ByVal enumCriteria As searchCriteria, ByVal search As String) As String()

        If enumCriteria = searchCriteria.FileExtension Then
            Return GetFileList(filePath, "*." & search)
        ElseIf enumCriteria = searchCriteria.FileName Then
            Return GetFileList(filePath, "*" & search & "*.*")
        Else
            Return Nothing
        End If

    End Function
End Class
