' Stand-in for the MSXML 4.0 COM types (Interop.MSXML2) over System.Xml: the members the programs call.
Namespace MSXML2

    ''' <summary>A node of the document; wraps a System.Xml node.</summary>
    Public Class IXMLDOMNode
        Friend ReadOnly Node As XmlNode

        Friend Sub New(ByVal node As XmlNode)
            Me.Node = node
        End Sub

        Friend Shared Function Wrap(ByVal node As XmlNode) As IXMLDOMNode
            If node Is Nothing Then Return Nothing
            If TypeOf node Is XmlElement Then Return New IXMLDOMElement(node)
            Return New IXMLDOMNode(node)
        End Function

        ''' <summary>The node and its content as markup ("" for an empty document).</summary>
        Public ReadOnly Property xml() As String
            Get
                Return Node.OuterXml
            End Get
        End Property

        ''' <summary>The text content; setting it replaces the children with one text node.</summary>
        Public Property text() As String
            Get
                Return Node.InnerText
            End Get
            Set(ByVal value As String)
                Node.InnerText = value
            End Set
        End Property

        ''' <summary>The name without a namespace prefix.</summary>
        Public ReadOnly Property baseName() As String
            Get
                Return Node.LocalName
            End Get
        End Property

        Public ReadOnly Property firstChild() As IXMLDOMNode
            Get
                Return Wrap(Node.FirstChild)
            End Get
        End Property

        Public ReadOnly Property childNodes() As IXMLDOMNodeList
            Get
                Return New IXMLDOMNodeList(Node.ChildNodes)
            End Get
        End Property

        Public Function hasChildNodes() As Boolean
            Return Node.HasChildNodes
        End Function

        Public Function appendChild(ByVal newChild As IXMLDOMNode) As IXMLDOMNode
            Return Wrap(Node.AppendChild(newChild.Node))
        End Function
    End Class

    Public Class IXMLDOMElement
        Inherits IXMLDOMNode

        Friend Sub New(ByVal node As XmlNode)
            MyBase.New(node)
        End Sub

        Public Sub setAttribute(ByVal name As String, ByVal value As Object)
            CType(Node, XmlElement).SetAttribute(name, Convert.ToString(value))
        End Sub

        ''' <summary>The attribute's value, or DBNull (a VT_NULL variant) when it is absent.</summary>
        Public Function getAttribute(ByVal name As String) As Object
            Dim attr As XmlAttribute = CType(Node, XmlElement).GetAttributeNode(name)
            If attr Is Nothing Then Return DBNull.Value
            Return attr.Value
        End Function
    End Class

    Public Class IXMLDOMNodeList
        Implements IEnumerable

        Private ReadOnly list As XmlNodeList

        Friend Sub New(ByVal list As XmlNodeList)
            Me.list = list
        End Sub

        Public ReadOnly Property length() As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim nodes As New ArrayList
            For Each n As XmlNode In list
                nodes.Add(Wrap(n))
            Next
            Return nodes.GetEnumerator()
        End Function

        Private Shared Function Wrap(ByVal n As XmlNode) As IXMLDOMNode
            Return IXMLDOMNode.Wrap(n)
        End Function
    End Class

    ''' <summary>The document (declared type); creatable with New like the COM coclass.</summary>
    Public Class DOMDocument40
        Inherits IXMLDOMNode

        Public Property async() As Boolean = True
        Public Property resolveExternals() As Boolean

        Public Sub New()
            MyBase.New(New XmlDocument())
        End Sub

        Private ReadOnly Property Doc() As XmlDocument
            Get
                Return CType(Node, XmlDocument)
            End Get
        End Property

        ''' <summary>Replaces the content with the parsed text; on bad XML the document is left
        ''' empty and False is returned (no exception), also for Nothing.</summary>
        Public Function loadXML(ByVal bstrXML As String) As Boolean
            Dim check As New XmlDocument()
            check.XmlResolver = Nothing
            Try
                check.LoadXml(bstrXML)
            Catch ex As Exception
                Doc.RemoveAll()
                Return False
            End Try
            If Not resolveExternals Then Doc.XmlResolver = Nothing
            Doc.LoadXml(bstrXML)
            Return True
        End Function

        Public ReadOnly Property documentElement() As IXMLDOMElement
            Get
                Return CType(Wrap(Doc.DocumentElement), IXMLDOMElement)
            End Get
        End Property

        ''' <summary>Type is a DOM node type number (1 = element).</summary>
        Public Function createNode(ByVal type As Object, ByVal name As String, ByVal namespaceURI As String) As IXMLDOMNode
            Return Wrap(Doc.CreateNode(CType(CInt(type), XmlNodeType), name, namespaceURI))
        End Function

        Public Function createElement(ByVal tagName As String) As IXMLDOMElement
            Return New IXMLDOMElement(Doc.CreateElement(tagName))
        End Function
    End Class

    Public Class DOMDocument40Class
        Inherits DOMDocument40
    End Class

End Namespace
