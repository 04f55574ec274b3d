Imports System.IO
Imports System.Text

Namespace Common.Mail

    ''' <summary>
    ''' One mail message of the mail client family (SMTPClient, POP3Client): the addresses as
    ''' ';'-separated lists, the texts, and the raw message source (m_SourceCode). POP3Client fills it
    ''' from a retrieved message; SMTPClient sends the source that EncodeMail builds. This file is
    ''' compiled into 005 and 006 alike, so it names its namespace relative to each RootNamespace.
    ''' </summary>
    Public Class EMail
        Public m_SourceCode As String
        Protected m_CustomHeaders As New ArrayList

        Public Property From As String
        Public Property [To] As String
        Public Property Cc As String
        Public Property Bcc As String
        Public Property ReplyTo As String
        Public Property Subject As String
        Public Property [Date] As Date
        Public Property InReplyTo As String
        Public Property Body As String
        Public Property BodyContent As String
        Public Property UniqueID As String

        Public Sub New()

        End Sub

        Public ReadOnly Property SourceCode() As String
            Get
                Return m_SourceCode
            End Get
        End Property

        Public Sub AddCustomHeaderField(ByVal name As String, ByVal value As String)
            m_CustomHeaders.Add(name & ": " & value)
        End Sub

        ''' <summary>
        ''' Builds the message source from the fields: headers (non-ASCII subject as an RFC 2047 word)
        ''' and the body in UTF-8 as base64, so that the source is plain ASCII with no line that starts
        ''' with a dot. Bcc stays out of the headers.
        ''' </summary>
        Public Sub EncodeMail()
            Dim source As New StringBuilder
            AppendHeader(source, "From", From)
            AppendHeader(source, "To", [To])
            AppendHeader(source, "Cc", Cc)
            AppendHeader(source, "Reply-To", ReplyTo)
            AppendHeader(source, "In-Reply-To", InReplyTo)
            AppendHeader(source, "Subject", EncodeWord(Subject))
            Dim sent As Date = IIf([Date] = Date.MinValue, Date.Now, [Date])
            AppendHeader(source, "Date", sent.ToString("ddd, dd MMM yyyy HH:mm:ss ", Globalization.CultureInfo.InvariantCulture) & sent.ToString("zzz").Replace(":", ""))
            For Each field As String In m_CustomHeaders
                source.Append(field).Append(vbCrLf)
            Next
            Dim text As String = IIf(Body Is Nothing, "", Body)
            source.Append("MIME-Version: 1.0" & vbCrLf)
            source.Append("Content-Type: text/" & IIf(text.IndexOf("<html", StringComparison.OrdinalIgnoreCase) >= 0, "html", "plain") & "; charset=utf-8" & vbCrLf)
            source.Append("Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf)
            Dim encoded As String = Convert.ToBase64String(Encoding.UTF8.GetBytes(text))
            For i As Integer = 0 To encoded.Length - 1 Step 76
                source.Append(encoded.Substring(i, Math.Min(76, encoded.Length - i))).Append(vbCrLf)
            Next
            m_SourceCode = source.ToString()
        End Sub

        ''' <summary>
        ''' The value of the first header field named fieldName ("Reply-To:") in the header part of
        ''' source, with folded lines joined; "" when the field is absent. matchCase compares the name
        ''' case-sensitively; withFieldName keeps the name in front of the value.
        ''' </summary>
        Public Function GetValueString(ByVal source As String, ByVal fieldName As String, ByVal matchCase As Boolean, ByVal withFieldName As Boolean) As String
            If source Is Nothing Then Return ""
            Dim header As String = source
            If header.IndexOf(vbCrLf & vbCrLf) >= 0 Then header = header.Substring(0, header.IndexOf(vbCrLf & vbCrLf))
            Dim lines() As String = header.Replace(vbCrLf & " ", " ").Replace(vbCrLf & vbTab, " ").Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
            Dim comparison As StringComparison = IIf(matchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            For Each line As String In lines
                If line.StartsWith(fieldName, comparison) Then
                    Return IIf(withFieldName, line, line.Substring(fieldName.Length)).Trim()
                End If
            Next
            Return ""
        End Function

        ''' <summary>Writes the message source to fileName (.eml); an existing file is replaced only when overwrite is set.</summary>
        Public Sub SaveToFile(ByVal fileName As String, ByVal overwrite As Boolean)
            Using stream As New FileStream(fileName, IIf(overwrite, FileMode.Create, FileMode.CreateNew), FileAccess.Write)
                Dim data() As Byte = Encoding.UTF8.GetBytes(IIf(m_SourceCode Is Nothing, "", m_SourceCode))
                stream.Write(data, 0, data.Length)
            End Using
        End Sub

        Private Shared Sub AppendHeader(ByVal source As StringBuilder, ByVal name As String, ByVal value As String)
            If value <> "" Then source.Append(name).Append(": ").Append(value).Append(vbCrLf)
        End Sub

        Private Shared Function EncodeWord(ByVal text As String) As String
            If text Is Nothing OrElse Encoding.UTF8.GetByteCount(text) = text.Length Then Return text
            Return "=?utf-8?B?" & Convert.ToBase64String(Encoding.UTF8.GetBytes(text)) & "?="
        End Function
    End Class

End Namespace
