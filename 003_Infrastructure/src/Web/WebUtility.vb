Namespace Web
    ''' <summary>
    ''' Content-Disposition with application/octet-stream makes a browser treat a response as a file
    ''' download.
    ''' </summary>
    Public Class WebUtility
        ''' <summary>
        '''  HTTP header field name for content disposition
        ''' </summary>
        ''' <remarks></remarks>
        Public Const HTTP_HDR_CONTENT_DISP As String = "Content-Disposition"

        ''' <summary>
        ''' mime type for application octet stream
        ''' </summary>
        ''' <remarks></remarks>
        Public Const MIME_TYPE_APPL_OCTET_STREAM As String = "application/octet-stream"

    End Class
End Namespace
