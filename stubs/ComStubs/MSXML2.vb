' Stand-in for the MSXML 4.0 COM library (MSXML2): the DOM members and the ServerXMLHTTP
' members that the program calls, handed on to System.Xml and System.Net.
Imports System.Net
Imports System.Xml

Namespace MSXML2

    Public Class IXMLDOMParseError
        Public errorCode As Integer
        Public reason As String = ""
    End Class

    Public Class IXMLDOMNode
        Friend ReadOnly Node As XmlNode

        Friend Sub New(ByVal objNode As XmlNode)
            Node = objNode
        End Sub

        Public Property text() As String
            Get
                Return Node.InnerText
            End Get
            Set(ByVal Value As String)
                Node.InnerText = Value
            End Set
        End Property

        Public ReadOnly Property childNodes() As IXMLDOMNodeList
            Get
                Return New IXMLDOMNodeList(Node.ChildNodes)
            End Get
        End Property

        Public ReadOnly Property firstChild() As IXMLDOMNode
            Get
                Return Wrap(Node.FirstChild)
            End Get
        End Property

        Public Function appendChild(ByVal newChild As IXMLDOMNode) As IXMLDOMNode
            Return Wrap(Node.AppendChild(newChild.Node))
        End Function

        Public Function insertBefore(ByVal newChild As IXMLDOMNode, ByVal refChild As IXMLDOMNode) As IXMLDOMNode
            Return Wrap(Node.InsertBefore(newChild.Node, If(refChild Is Nothing, Nothing, refChild.Node)))
        End Function

        Friend Shared Function Wrap(ByVal objNode As XmlNode) As IXMLDOMNode
            If objNode Is Nothing Then Return Nothing
            Return New IXMLDOMNode(objNode)
        End Function
    End Class

    Public Class IXMLDOMNodeList
        Private ReadOnly m_Nodes As XmlNodeList

        Friend Sub New(ByVal objNodes As XmlNodeList)
            m_Nodes = objNodes
        End Sub

        Public ReadOnly Property length() As Integer
            Get
                Return m_Nodes.Count
            End Get
        End Property

        Public Function item(ByVal index As Integer) As IXMLDOMNode
            Return IXMLDOMNode.Wrap(m_Nodes.Item(index))
        End Function
    End Class

    Public Class DOMDocument40
        Private m_Doc As New XmlDocument
        Public resolveExternals As Boolean
        Public parseError As New IXMLDOMParseError

        Public Function loadXML(ByVal bstrXML As String) As Boolean
            Dim objDoc As New XmlDocument
            If Not resolveExternals Then objDoc.XmlResolver = Nothing
            parseError = New IXMLDOMParseError
            Try
                objDoc.LoadXml(bstrXML)
                ' m_Doc is replaced only after a successful parse, so after a failed loadXML the
                ' earlier document still answers through xml and getElementsByTagName, whereas
                ' MSXML leaves the document empty after a failed load.
                m_Doc = objDoc
                Return True
            Catch ex As XmlException
                ' Every parse failure gets this one code, unlike MSXML, which reports a code for
                ' the kind of error.
                parseError.errorCode = -1072896760
                parseError.reason = ex.Message
                Return False
            End Try
        End Function

        Public Function getElementsByTagName(ByVal tagName As String) As IXMLDOMNodeList
            Return New IXMLDOMNodeList(m_Doc.GetElementsByTagName(tagName))
        End Function

        Public Function createElement(ByVal tagName As String) As IXMLDOMNode
            Return New IXMLDOMNode(m_Doc.CreateElement(tagName))
        End Function

        Public ReadOnly Property xml() As String
            Get
                Return m_Doc.OuterXml
            End Get
        End Property
    End Class

    Public Interface ServerXMLHTTP40
        Sub setTimeouts(ByVal resolveTimeout As Integer, ByVal connectTimeout As Integer, ByVal sendTimeout As Integer, ByVal receiveTimeout As Integer)
        Sub open(ByVal bstrMethod As String, ByVal bstrUrl As String)
        Sub send()
        ReadOnly Property status() As Integer
        ReadOnly Property statusText() As String
        ReadOnly Property responseText() As String
    End Interface

    Public Class ServerXMLHTTP40Class
        Implements ServerXMLHTTP40

        Private m_Request As HttpWebRequest
        Private m_Timeout As Integer = 100000
        Private m_Status As Integer
        Private m_StatusText As String = ""
        Private m_Response As String = ""

        Public Sub setTimeouts(ByVal resolveTimeout As Integer, ByVal connectTimeout As Integer, ByVal sendTimeout As Integer, ByVal receiveTimeout As Integer) Implements ServerXMLHTTP40.setTimeouts
            ' The resolve and send timeouts are ignored, and the connect and receive ones are
            ' summed into one request timeout, where ServerXMLHTTP applies each of the four to its
            ' own phase.
            m_Timeout = connectTimeout + receiveTimeout
        End Sub

        Public Sub open(ByVal bstrMethod As String, ByVal bstrUrl As String) Implements ServerXMLHTTP40.open
            m_Request = CType(WebRequest.Create(bstrUrl), HttpWebRequest)
            m_Request.Method = bstrMethod
        End Sub

        Public Sub send() Implements ServerXMLHTTP40.send
            Dim objResponse As HttpWebResponse
            m_Request.Timeout = m_Timeout
            Try
                objResponse = CType(m_Request.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                objResponse = CType(ex.Response, HttpWebResponse)
            End Try
            Using objResponse
                m_Status = CInt(objResponse.StatusCode)
                m_StatusText = objResponse.StatusDescription
                m_Response = New IO.StreamReader(objResponse.GetResponseStream()).ReadToEnd()
            End Using
        End Sub

        Public ReadOnly Property status() As Integer Implements ServerXMLHTTP40.status
            Get
                Return m_Status
            End Get
        End Property

        Public ReadOnly Property statusText() As String Implements ServerXMLHTTP40.statusText
            Get
                Return m_StatusText
            End Get
        End Property

        Public ReadOnly Property responseText() As String Implements ServerXMLHTTP40.responseText
            Get
                Return m_Response
            End Get
        End Property
    End Class

End Namespace
