' Stand-in for Word's automation object "Word.Application" (a host program, late-bound through
' CreateObject("Word.Application") by 006's OpenHtmlForm), with the members called there:
' Documents.Open(path), Document.SaveAs(path, 8), Document.Close(), Quit(). Open reads the document's
' text simply: the paragraphs of a .docx (word/document.xml), or the lines of any other file read as
' text. SaveAs with format 8 (wdFormatHTML) writes those paragraphs as an HTML page.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml

Namespace Word

    <ProgId("Word.Application")>
    Public Class Application
        Private ReadOnly m_documents As New Documents

        Public ReadOnly Property Documents() As Documents
            Get
                Return m_documents
            End Get
        End Property

        Public Sub Quit()
        End Sub
    End Class

    Public Class Documents
        Public Function Open(ByVal FileName As Object) As Document
            Return New Document(CStr(FileName))
        End Function
    End Class

    Public Class Document
        Private Const wdFormatHTML As Integer = 8
        Private Const WordNamespace As String = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"
        Private ReadOnly m_paragraphs As New List(Of String)

        Friend Sub New(ByVal path As String)
            If IsZip(path) Then
                Using archive As ZipArchive = ZipFile.OpenRead(path)
                    Dim xml As New XmlDocument
                    Using body As Stream = archive.GetEntry("word/document.xml").Open()
                        xml.Load(body)
                    End Using
                    Dim names As New XmlNamespaceManager(xml.NameTable)
                    names.AddNamespace("w", WordNamespace)
                    For Each paragraph As XmlNode In xml.SelectNodes("//w:body//w:p", names)
                        Dim text As New StringBuilder
                        For Each run As XmlNode In paragraph.SelectNodes(".//w:t|.//w:tab|.//w:br", names)
                            text.Append(If(run.LocalName = "t", run.InnerText, If(run.LocalName = "tab", vbTab, vbLf)))
                        Next
                        m_paragraphs.Add(text.ToString())
                    Next
                End Using
            Else
                m_paragraphs.AddRange(File.ReadAllLines(path, Encoding.Default))
            End If
        End Sub

        Public Sub SaveAs(ByVal FileName As Object, ByVal FileFormat As Object)
            If CInt(FileFormat) <> wdFormatHTML Then Throw New COMException("Only the HTML format (8) is supported.")
            Dim html As New StringBuilder
            html.AppendLine("<html>")
            html.AppendLine("<head><meta http-equiv=""Content-Type"" content=""text/html; charset=" & Encoding.Default.WebName & """></head>")
            html.AppendLine("<body>")
            For Each paragraph As String In m_paragraphs
                html.AppendLine("<p>" & WebUtility.HtmlEncode(paragraph).Replace(vbLf, "<br>") & "</p>")
            Next
            html.AppendLine("</body>")
            html.AppendLine("</html>")
            File.WriteAllText(CStr(FileName), html.ToString(), Encoding.Default)
        End Sub

        Public Sub Close()
        End Sub

        Private Shared Function IsZip(ByVal path As String) As Boolean
            Using stream As FileStream = File.OpenRead(path)
                Return stream.ReadByte() = &H50 AndAlso stream.ReadByte() = &H4B
            End Using
        End Function
    End Class

End Namespace
