' Stand-in for the COM library MSXML2 (Microsoft XML 6.0): the HTTP request and the DOM types the
' palette uses, handing on to the framework's HTTP client and to System.Xml.

Namespace MSXML2
    Public Class XMLHTTP60
        Private Method As String
        Private URL As String
        Public responseText As String

        ''' <summary>
        ''' The varAsync argument is ignored and send always blocks until the whole body is read,
        ''' whereas MSXML treats an omitted varAsync as true and returns from send at once.
        ''' </summary>
        Public Sub open(ByVal bstrMethod As String, ByVal bstrUrl As String, Optional ByVal varAsync As Object = Nothing)
            Method = bstrMethod
            URL = bstrUrl
        End Sub

        Public Sub send()
            Dim Request As Net.HttpWebRequest = Net.WebRequest.Create(URL)
            Request.Method = Method
            ' As with MSXML, an HTTP error status is no exception: its page becomes responseText.
            Dim Response As Net.WebResponse
            Try
                Response = Request.GetResponse()
            Catch ex As Net.WebException When ex.Response IsNot Nothing
                Response = ex.Response
            End Try
            ' The body is always decoded as UTF-8 here, whatever charset the response declares,
            ' whereas MSXML follows the declared charset.
            Using Reader As New IO.StreamReader(Response.GetResponseStream(), Text.Encoding.UTF8)
                responseText = Reader.ReadToEnd()
            End Using
        End Sub
    End Class

    Public Class IXMLDOMNode
        Protected Node As XmlNode

        Friend Sub New(ByVal N As XmlNode)
            Node = N
        End Sub

        Friend Shared Function Wrap(ByVal N As XmlNode) As IXMLDOMNode
            If N Is Nothing Then Return Nothing
            Return New IXMLDOMNode(N)
        End Function

        Public ReadOnly Property text As String
            Get
                Return Node.InnerText
            End Get
        End Property

        Public ReadOnly Property nodeName As String
            Get
                Return Node.Name
            End Get
        End Property

        Public ReadOnly Property nodeValue As Object
            Get
                Return Node.Value
            End Get
        End Property

        Public ReadOnly Property hasChildNodes As Boolean
            Get
                Return Node.HasChildNodes
            End Get
        End Property

        Public ReadOnly Property childNodes As IXMLDOMNodeList
            Get
                Return New IXMLDOMNodeList(Node.ChildNodes)
            End Get
        End Property

        Public ReadOnly Property attributes As IXMLDOMNamedNodeMap
            Get
                Return New IXMLDOMNamedNodeMap(Node.Attributes)
            End Get
        End Property

        Public Function selectSingleNode(ByVal queryString As String) As IXMLDOMNode
            Return Wrap(Node.SelectSingleNode(queryString))
        End Function

        Public Function selectNodes(ByVal queryString As String) As IXMLDOMNodeList
            Return New IXMLDOMNodeList(Node.SelectNodes(queryString))
        End Function
    End Class

    Public Class IXMLDOMNodeList
        Implements Collections.IEnumerable
        Private ReadOnly Nodes As XmlNodeList

        Friend Sub New(ByVal L As XmlNodeList)
            Nodes = L
        End Sub

        Public ReadOnly Property length As Integer
            Get
                Return Nodes.Count
            End Get
        End Property

        Public Iterator Function GetEnumerator() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            For Each N As XmlNode In Nodes
                Yield IXMLDOMNode.Wrap(N)
            Next
        End Function
    End Class

    Public Class IXMLDOMNamedNodeMap
        Private ReadOnly Map As XmlAttributeCollection

        Friend Sub New(ByVal M As XmlAttributeCollection)
            Map = M
        End Sub

        Public Function getNamedItem(ByVal name As String) As IXMLDOMNode
            If Map Is Nothing Then Return Nothing
            Return IXMLDOMNode.Wrap(Map.GetNamedItem(name))
        End Function
    End Class

    Public Class DOMDocument60
        Inherits IXMLDOMNode

        Public [async] As Boolean

        Public Sub New()
            MyBase.New(New XmlDocument())
        End Sub

        Public Function loadXML(ByVal bstrXML As String) As Boolean
            Try
                DirectCast(Node, XmlDocument).LoadXml(bstrXML)
                Return True
            Catch ex As XmlException
                Return False
            End Try
        End Function
    End Class
End Namespace
