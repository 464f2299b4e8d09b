' Stand-in for the MSHTML document and its elements over a page that HtmlAgilityPack parsed. Markup
' reads as the browser control gives it in its default mode: tag names in capitals.

''' <summary>
''' The page as the browser control's Document, and as its DomDocument.
''' </summary>
Public Class HTMLDocument
    Private ReadOnly m_page As HtmlAgilityPack.HtmlDocument

    Friend Sub New(ByVal html As String)
        m_page = New HtmlAgilityPack.HtmlDocument()
        m_page.LoadHtml(html)
    End Sub

    Public ReadOnly Property DomDocument() As Object
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property body() As Object
        Get
            ' A page with no body tag gives Nothing here, unlike MSHTML, whose parser always
            ' builds a BODY element.
            Dim node As HtmlNode = m_page.DocumentNode.Descendants("body").FirstOrDefault()
            Return If(node Is Nothing, Nothing, New HTMLElement(node))
        End Get
    End Property

    Public ReadOnly Property documentElement() As Object
        Get
            Return New HTMLElement(If(m_page.DocumentNode.Element("html"), m_page.DocumentNode))
        End Get
    End Property

    Public Function getElementsByTagName(ByVal tagName As String) As IHTMLElementCollection
        Return New HTMLElementCollection(m_page.DocumentNode.Descendants(tagName.ToLowerInvariant()))
    End Function
End Class

Public Class HTMLElementCollection
    Implements IHTMLElementCollection

    Private ReadOnly m_elements As HtmlNode()

    Friend Sub New(ByVal nodes As IEnumerable(Of HtmlNode))
        m_elements = nodes.ToArray()
    End Sub

    Public ReadOnly Property length() As Integer Implements IHTMLElementCollection.length
        Get
            Return m_elements.Length
        End Get
    End Property

    Default Public ReadOnly Property item(ByVal index As Integer) As Object Implements IHTMLElementCollection.item
        Get
            Return New HTMLElement(m_elements(index))
        End Get
    End Property
End Class

Public Class HTMLElement
    Implements HTMLAnchorElement, HTMLTableCell, HTMLTable, HTMLTableSection, HTMLTableRow

    Private ReadOnly m_node As HtmlNode

    Friend Sub New(ByVal node As HtmlNode)
        m_node = node
    End Sub

    Public ReadOnly Property className() As String Implements HTMLTableCell.className, HTMLTable.className
        Get
            Return m_node.GetAttributeValue("class", "")
        End Get
    End Property

    Public ReadOnly Property innerText() As String Implements HTMLAnchorElement.innerText, HTMLTableCell.innerText
        Get
            ' The text is the parsed text nodes joined as they stand, so a br adds no line break
            ' and whitespace is not collapsed; MSHTML's innerText gives the rendered text, with a
            ' line break for each br.
            Return HtmlEntity.DeEntitize(m_node.InnerText)
        End Get
    End Property

    Public ReadOnly Property innerHTML() As String Implements HTMLTableCell.innerHTML
        Get
            Return String.Concat(m_node.ChildNodes.Select(AddressOf Markup))
        End Get
    End Property

    Public ReadOnly Property outerHTML() As String Implements HTMLAnchorElement.outerHTML
        Get
            Return Markup(m_node)
        End Get
    End Property

    Public Function hasChildNodes() As Boolean Implements HTMLTable.hasChildNodes
        Return m_node.HasChildNodes
    End Function

    Public ReadOnly Property children() As IHTMLElementCollection Implements HTMLTable.children, HTMLTableSection.children, HTMLTableRow.children
        Get
            Return New HTMLElementCollection(m_node.ChildNodes.Where(Function(node) node.NodeType = HtmlNodeType.Element))
        End Get
    End Property

    Private Shared Function Markup(ByVal node As HtmlNode) As String
        ' Text is written back as the control does: entities decoded, then only &, < and > escaped.
        If node.NodeType = HtmlNodeType.Text Then Return HtmlEntity.DeEntitize(node.InnerText).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        If node.NodeType <> HtmlNodeType.Element Then Return node.OuterHtml
        Dim name As String = node.Name.ToUpperInvariant()
        Dim html As String = "<" & name & String.Concat(node.Attributes.Select(Function(a) " " & a.Name & "=""" & a.Value & """")) & ">"
        If HtmlNode.IsEmptyElement(node.Name) Then Return html
        Return html & String.Concat(node.ChildNodes.Select(AddressOf Markup)) & "</" & name & ">"
    End Function
End Class
