Namespace Xml
    Public Class XmlUtility

        ''' <summary>
        ''' A missing attribute returns Nothing before the value reaches Formatter.ToNullString.
        ''' </summary>
        Public Shared Function GetAttributeValue(ByVal attr As System.Xml.XmlAttribute) As String
            If attr Is Nothing Then
                Return Nothing
            Else
                Return Formatter.ToNullString(attr.Value)
            End If
        End Function

        ''' <summary>
        ''' A missing node returns Nothing, so callers must check the result before using it.
        ''' </summary>
        Public Shared Function GetNodeText(ByVal node As System.Xml.XmlNode) As String
            If node Is Nothing Then
                Return Nothing
            Else
                ' Returns Nothing rather than an empty string when the node has no text.
                Return Formatter.ToNullString(node.InnerText)
            End If
        End Function

    End Class
End Namespace
