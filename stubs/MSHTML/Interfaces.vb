' Stand-in for the MSHTML interop types: the members the program calls, as interfaces like the real
' interop's, all filled by HTMLElement over a page that HtmlAgilityPack parsed.

Public Interface IHTMLElementCollection
    ReadOnly Property length() As Integer
    Default ReadOnly Property item(ByVal index As Integer) As Object
End Interface

Public Interface HTMLAnchorElement
    ReadOnly Property innerText() As String
    ReadOnly Property outerHTML() As String
End Interface

Public Interface HTMLTableCell
    ReadOnly Property className() As String
    ReadOnly Property innerText() As String
    ReadOnly Property innerHTML() As String
End Interface

Public Interface HTMLTable
    ReadOnly Property className() As String
    Function hasChildNodes() As Boolean
    ReadOnly Property children() As IHTMLElementCollection
End Interface

Public Interface HTMLTableSection
    ReadOnly Property children() As IHTMLElementCollection
End Interface

Public Interface HTMLTableRow
    ReadOnly Property children() As IHTMLElementCollection
End Interface
