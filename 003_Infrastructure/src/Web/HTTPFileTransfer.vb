Imports System.IO
Imports System.Web

Namespace Web
Public Class HTTPFileTransfer

    ''' <summary>
    ''' Sends the file at filePath as a download named fileName, then ends the response. A missing
    ''' file is logged with its path and raised as an exception.
    ''' </summary>
    Public Shared Sub PushFileToClient(ByVal httpResp As HttpResponse, ByVal fileName As String, _
        ByVal filePath As String, Optional ByVal enableClientCache As Boolean = True)

        Dim fInfo As New FileInfo(filePath)

        If fInfo.Exists Then
            ' Clearing the headers and buffered content first keeps anything already written out
            ' of the file body.
            httpResp.ClearHeaders()
            httpResp.ClearContent()

            If enableClientCache Then
                httpResp.Cache.SetCacheability(HttpCacheability.Private)
            Else
                httpResp.Cache.SetCacheability(HttpCacheability.NoCache)
            End If

            httpResp.ContentType = "application/octet-stream"
            httpResp.AppendHeader("Content-Disposition", "attachment;filename=" + fileName)
            httpResp.WriteFile(filePath)

            ' End stops further page processing, so nothing after this call runs for the request.
            httpResp.End()

        Else
            Logging.Logger.LogError("HTTPFileTransfer Error: File requested not found: " & _
                filePath)
            Throw New Exception("File requested not found")
        End If

    End Sub

End Class
End Namespace
