Imports System.IO
Imports System.Reflection
Imports System.Collections

Public Class FileSystemUtility

    'AppPath Property
    Public Function GetAppPath() As String
        Dim strAppPath As String
        ' The directory of the entry assembly, so the result follows the running executable, not
        ' the current working directory.
        strAppPath = Path.GetDirectoryName(Assembly.GetEntryAssembly.Location)
        ' A trailing backslash is added when missing, so callers can append a file name directly.
        If Right(strAppPath, 1) <> "\" Then
            strAppPath = strAppPath & "\"
        End If

        Return strAppPath
    End Function
    Public Sub CreateDirectory(ByVal strFilePath As String)
        If Not Directory.Exists(strFilePath) Then
            Directory.CreateDirectory(strFilePath)
        End If
    End Sub

    ''' <summary>
    ''' Duplicates are found with Hashtable key equality, which is case-sensitive for strings.
    ''' Hashtable enumeration order is not insertion order, which is why GetFileList sorts the
    ''' result. Every item must be a String, or the For Each cast throws.
    ''' </summary>
    Public Function GetDistinctFileList(ByVal fileList As ArrayList) As ArrayList
        Dim hashMap As New Hashtable
        Dim newList As New ArrayList

        For i As Integer = 0 To fileList.Count - 1
            If Not hashMap.ContainsKey(fileList(i)) Then
                hashMap.Add(fileList(i), fileList(i))
            End If
        Next

        For Each fName As String In hashMap.Values
            newList.Add(fName)
        Next

        Return newList
    End Function

    Public Function GetFileList(ByVal filePath As String, ByVal fileExtension As String, ByVal str As String) As String()

        Dim listFiles As New ArrayList()
        Dim tmpFileArray() As String
        ' For example, str "RPT" with fileExtension ".xls" gives the pattern "RPT_*.xls".
        Dim strPattern As String = str & "_*" & fileExtension
        tmpFileArray = GetFileList(filePath, strPattern)
        If tmpFileArray.Length > 0 Then
            listFiles.AddRange(tmpFileArray)
        End If
        listFiles = GetDistinctFileList(listFiles)
        listFiles.Sort()
        Return listFiles.ToArray(GetType(String))

    End Function

    Public Enum searchCriteria
        FileExtension
        FileName
    End Enum

    ''' <summary>
    ''' FileExtension with "txt" searches "*.txt", and FileName with "rep" searches "*rep*.*". Any
    ''' other enum value returns Nothing.
    ''' </summary>
    Public Function GetFileList(ByVal filePath As String, ByVal enumCriteria As searchCriteria, ByVal search As String) As String()
        If enumCriteria = searchCriteria.FileExtension Then

            Return GetFileList(filePath, "*." + search)

        ElseIf enumCriteria = searchCriteria.FileName Then

            Return GetFileList(filePath, "*" + search + "*.*")

        Else
            Return Nothing
        End If
    End Function

    Public Function GetFileList(ByVal filePath As String) As String()
        Dim fileArray() As String
        ' Returns both files and subdirectories as full paths, and throws if filePath does not
        ' exist.
        fileArray = Directory.GetFileSystemEntries(filePath)

        Return fileArray
    End Function

    'pattern format
    '	"*" - zero or more occurences of any character
    '	"*.any file extension"   -	it will retrieve all files with any name with the particular file extension
    '	"*.*" - it will retrieve all file names with single ( . )

    Public Function GetFileList(ByVal filePath As String, ByVal pattern As String) As String()
        Dim fileArray() As String
        fileArray = Directory.GetFileSystemEntries(filePath, pattern)

        Return fileArray

    End Function

    'create file from default template
    'copy file, save as a new file and strip read only attributes
    Public Function CreateFileFromTemplate(ByVal templatePath As String, ByVal destPath As String _
        , ByVal destFilePath As String) As String

        ' Copies the template to destPath plus destFilePath, creating the folder first. Any
        ' existing file is deleted, because File.Copy without overwrite throws when the target
        ' exists.
        Dim strCreatedFile As String
        Dim dirDest As New DirectoryInfo(destPath)
        strCreatedFile = destPath & Path.DirectorySeparatorChar & destFilePath

        If Not dirDest.Exists Then
            dirDest.Create()
        End If

        If File.Exists(strCreatedFile) Then
            File.Delete(strCreatedFile)
        End If
        File.Copy(templatePath, strCreatedFile)
        ' The copy keeps the template's attributes, so a read-only template would give a read-only
        ' result.
        File.SetAttributes(strCreatedFile, FileAttributes.Normal) 'strip attribute to normal (remove Read only)
        Return strCreatedFile
    End Function

    'check file existed or not
    Public Function FileExist(ByVal filePath As String) As Boolean
        If File.Exists(filePath) Then
            Return True
        Else
            Return False
        End If
    End Function

    'move file from original to new location
    Public Sub MoveFile(ByVal sourceFilePath As String, ByVal destFilePath As String)
        ' A missing source is silently ignored. An existing destination is deleted first, because
        ' File.Move throws when the target exists.
        If FileExist(sourceFilePath) Then
            If FileExist(destFilePath) Then
                File.Delete(destFilePath)
            End If
            File.Move(sourceFilePath, destFilePath)
        End If
    End Sub

    'delete file
    Public Sub DeleteFile(ByVal sourceFilePath As String)
        If FileExist(sourceFilePath) Then
            File.Delete(sourceFilePath)
        End If

    End Sub

    'delete folder
    Public Sub DeleteFolder(ByVal folderPath As String)

        Dim dirAttachDir As New DirectoryInfo(folderPath)
        If dirAttachDir.Exists Then
            ' True deletes the folder with all its files and subfolders.
            dirAttachDir.Delete(True)
        End If
        dirAttachDir = Nothing
    End Sub

    'copy a file
    Public Function CopyFile(ByVal sourceFilePath As String, ByVal destinationFilePath As String) As Boolean
        Dim flag As Boolean = False
        ' Returns False without touching the destination when the source is missing.
        If FileExist(sourceFilePath) Then
            If FileExist(destinationFilePath) Then
                File.Delete(destinationFilePath)
            End If

            File.Copy(sourceFilePath, destinationFilePath)
            flag = True
        Else
            flag = False
        End If
        Return flag
    End Function

    'extract file name from full path
    Public Function ExtractFielNameFromFullPath(ByVal fullPath As String) As String
        Dim fileName As String
        fileName = fullPath
        ' For example, "C:\dir\a.txt" has its last separator at index 6, so the result is "a.txt".
        ' A path whose only separator is at index 0 comes back unchanged.
        Dim nLastIndex As Integer = fullPath.LastIndexOf(Path.DirectorySeparatorChar)

        If nLastIndex > 0 Then
            fileName = fullPath.Substring(nLastIndex + 1)
        End If

        Return fileName
    End Function

    'Return file size in KB
    Public Function GetFileSize(ByVal fullPath As String) As String
        ' Divides by 1024 until the value falls below 1 at the next unit, stopping at GB. For
        ' example, 1536 bytes gives 1.5, then 1.5/1024 is below 1, so 1.5 is formatted with " KB",
        ' while 500 bytes stays in " Bytes".
        Dim fileSize As Double
        Dim strFileSize As String

        Try
            Dim fileInfo As New FileInfo(fullPath)
            fileSize = fileInfo.Length
            Dim unit As String = " Bytes"
            Dim size As Double = fileSize / 1024
            If Not size >= 1 Then
                strFileSize = Formatter.ToFormatNumeric(fileSize.ToString(), Formatter.DEC_FORMAT2) & unit
                Return strFileSize
            End If

            fileSize = size
            unit = " KB"
            size = fileSize / 1024
            If Not size >= 1 Then
                strFileSize = Formatter.ToFormatNumeric(fileSize.ToString(), Formatter.DEC_FORMAT2) & unit
                Return strFileSize
            End If

            fileSize = size
            unit = " MB"
            size = fileSize / 1024
            If Not size >= 1 Then
                strFileSize = Formatter.ToFormatNumeric(fileSize.ToString(), Formatter.DEC_FORMAT2) & unit
                Return strFileSize
            End If

            fileSize = size
            unit = " GB"
            strFileSize = Formatter.ToFormatNumeric(fileSize.ToString(), Formatter.DEC_FORMAT2) & unit

        Catch ex As FileNotFoundException
            ' FileInfo.Length throws FileNotFoundException for a missing file. In that case a
            ' formatted zero with no unit is returned, and other exceptions still propagate.
            strFileSize = Formatter.ToFormatNumeric("0", Formatter.DEC_FORMAT2)
        End Try
        Return strFileSize
    End Function

    Public Sub DisplayFile(ByVal fileFullPath As String)
        ' Files that do not exist are ignored rather than handed to the opener.
        If File.Exists(fileFullPath) Then
            OpenWithDesktop(fileFullPath)
        End If
    End Sub

    ''' <summary>
    ''' Starting a file path or a URL opens it in the program Windows associates with it;
    ''' elsewhere the desktop's opener (xdg-open) does, given a path in the system's own
    ''' separators.
    ''' </summary>
    Public Sub OpenWithDesktop(ByVal fileOrUrl As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' Backslashes become forward slashes, and the path is wrapped in quotes so that one
            ' with spaces reaches xdg-open as a single argument.
            Process.Start("xdg-open", """" & fileOrUrl.Replace("\"c, "/"c) & """")
        Else
            Process.Start(fileOrUrl)
        End If
    End Sub

End Class
