' Stand-in for the mshtml interop (HTMLDocument, IHTMLElement, IHTMLElementCollection): only the members MELRANIX
' calls, over an HtmlAgilityPack document.
Imports HtmlAgilityPack

Namespace mshtml

    Public Interface IHTMLElement
        Property innerHTML() As String
        ReadOnly Property outerHTML() As String
        ReadOnly Property innerText() As String
        ReadOnly Property parentElement() As IHTMLElement
        Function getAttribute(ByVal strAttributeName As String, Optional ByVal lFlags As Integer = 0) As Object
        Sub setAttribute(ByVal strAttributeName As String, ByVal AttributeValue As Object, Optional ByVal lFlags As Integer = 1)
    End Interface

    Public Interface IHTMLElementCollection
        Inherits IEnumerable
        Function item(Optional ByVal name As Object = Nothing, Optional ByVal index As Object = Nothing) As Object
    End Interface

    ''' <summary>An element of the document; background is the body / table / cell attribute.</summary>
    Public Class HTMLElement
        Implements IHTMLElement
        Private ReadOnly m_Node As HtmlNode
        Friend Sub New(ByVal node As HtmlNode)
            m_Node = node
        End Sub
        Public Property innerHTML() As String Implements IHTMLElement.innerHTML
            Get
                Return m_Node.InnerHtml
            End Get
            Set(ByVal value As String)
                m_Node.InnerHtml = If(value, "")
            End Set
        End Property
        Public ReadOnly Property outerHTML() As String Implements IHTMLElement.outerHTML
            Get
                Return m_Node.OuterHtml
            End Get
        End Property
        Public ReadOnly Property innerText() As String Implements IHTMLElement.innerText
            Get
                Return HtmlEntity.DeEntitize(m_Node.InnerText)
            End Get
        End Property
        Public ReadOnly Property parentElement() As IHTMLElement Implements IHTMLElement.parentElement
            Get
                If m_Node.ParentNode Is Nothing OrElse m_Node.ParentNode.NodeType <> HtmlNodeType.Element Then Return Nothing
                Return New HTMLElement(m_Node.ParentNode)
            End Get
        End Property
        Public Function getAttribute(ByVal strAttributeName As String, Optional ByVal lFlags As Integer = 0) As Object Implements IHTMLElement.getAttribute
            Dim a As HtmlAttribute = m_Node.Attributes(strAttributeName)
            Return If(a Is Nothing, Nothing, HtmlEntity.DeEntitize(a.Value))
        End Function
        Public Sub setAttribute(ByVal strAttributeName As String, ByVal AttributeValue As Object, Optional ByVal lFlags As Integer = 1) Implements IHTMLElement.setAttribute
            m_Node.SetAttributeValue(strAttributeName, CStr(AttributeValue))
        End Sub
        Public Property background() As String
            Get
                Return CStr(getAttribute("background"))
            End Get
            Set(ByVal value As String)
                setAttribute("background", value)
            End Set
        End Property
    End Class

    Friend Class HTMLElementCollection
        Implements IHTMLElementCollection
        Private ReadOnly m_Items As New List(Of HTMLElement)
        Friend Sub New(ByVal nodes As IEnumerable(Of HtmlNode))
            For Each n As HtmlNode In nodes
                m_Items.Add(New HTMLElement(n))
            Next
        End Sub
        ''' <summary>By position when name is a number.</summary>
        Public Function item(Optional ByVal name As Object = Nothing, Optional ByVal index As Object = Nothing) As Object Implements IHTMLElementCollection.item
            Dim i As Integer = CInt(If(name, 0))
            Return If(i >= 0 AndAlso i < m_Items.Count, m_Items(i), Nothing)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' An HTML document. write() loads markup; a document without html/body elements gets them, as a
    ''' browser's parser would.
    ''' </summary>
    Public Class HTMLDocument
        Private m_Doc As New HtmlAgilityPack.HtmlDocument()

        Public Sub New()
            write("")
        End Sub

        Public Sub write(ByVal ParamArray psarray() As Object)
            Dim html As String = String.Concat(psarray)
            m_Doc = New HtmlAgilityPack.HtmlDocument()
            m_Doc.LoadHtml(html)
            If m_Doc.DocumentNode.SelectSingleNode("//body") Is Nothing Then
                m_Doc = New HtmlAgilityPack.HtmlDocument()
                m_Doc.LoadHtml("<html><head></head><body>" & html & "</body></html>")
            End If
        End Sub

        Public ReadOnly Property body() As IHTMLElement
            Get
                Return New HTMLElement(m_Doc.DocumentNode.SelectSingleNode("//body"))
            End Get
        End Property

        Public Function getElementsByTagName(ByVal v As String) As IHTMLElementCollection
            Return New HTMLElementCollection(m_Doc.DocumentNode.Descendants(v.ToLowerInvariant()))
        End Function
    End Class

End Namespace
