' Stand-in for the SOAP Toolkit's client (MSSOAP.SoapClient), with the members that 016 cfr calls:
' mssoapinit reads the port's address, the operations' SOAP actions and their parameter names from a
' document/literal WSDL; each operation then posts its arguments to that address, in that order, and
' answers with the text of the result element (a SOAP fault is raised as an error).
Imports System.Net
Imports System.Xml

Namespace MSSOAP

    Public Class SoapClient
        Private m_WSDL As XmlDocument
        Private m_Names As XmlNamespaceManager
        Private m_Location As String
        Private m_Binding As String

        ' ServerHTTPRequest: the requests are always made with the server-side HTTP stack.
        Public WriteOnly Property ClientProperty(ByVal PropertyName As String) As Object
            Set(ByVal Value As Object)
            End Set
        End Property

        Public Sub mssoapinit(ByVal WSDLFile As String, ByVal ServiceName As String, ByVal Port As String)
            m_WSDL = New XmlDocument
            m_WSDL.Load(WSDLFile)
            m_Names = New XmlNamespaceManager(m_WSDL.NameTable)
            m_Names.AddNamespace("wsdl", "http://schemas.xmlsoap.org/wsdl/")
            m_Names.AddNamespace("soap", "http://schemas.xmlsoap.org/wsdl/soap/")
            m_Names.AddNamespace("s", "http://www.w3.org/2001/XMLSchema")
            ' ServiceName and Port must both name a service and port in the WSDL here; the SOAP
            ' Toolkit takes the first service or port when either is left empty, but this stub
            ' then finds no node and fails on the next line.
            Dim nodPort As XmlElement = m_WSDL.SelectSingleNode("//wsdl:service[@name='" & ServiceName & "']/wsdl:port[@name='" & Port & "']", m_Names)
            m_Location = nodPort.SelectSingleNode("soap:address/@location", m_Names).Value
            m_Binding = Split(nodPort.GetAttribute("binding"), ":").Last()
        End Sub

        Public Function GetSearchResults(ByVal ParamArray Arguments() As Object) As Object
            Return Invoke("GetSearchResults", Arguments)
        End Function

        Public Function GetSectById(ByVal ParamArray Arguments() As Object) As Object
            Return Invoke("GetSectById", Arguments)
        End Function

        Public Function GetTocById(ByVal ParamArray Arguments() As Object) As Object
            Return Invoke("GetTocById", Arguments)
        End Function

        Private Function Invoke(ByVal Operation As String, ByVal Arguments() As Object) As String
            Dim strNamespace As String = m_WSDL.DocumentElement.GetAttribute("targetNamespace")
            Dim strAction As String = m_WSDL.SelectSingleNode("//wsdl:binding[@name='" & m_Binding & "']/wsdl:operation[@name='" & Operation & _
                "']/soap:operation/@soapAction", m_Names).Value
            Dim nodParameters As XmlNodeList = m_WSDL.SelectNodes("//s:schema/s:element[@name='" & Operation & "']//s:element", m_Names)
            Dim docRequest As New XmlDocument
            docRequest.LoadXml("<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body/></soap:Envelope>")
            Dim nodCall As XmlNode = docRequest.DocumentElement.FirstChild.AppendChild(docRequest.CreateElement(Operation, strNamespace))
            For i As Integer = 0 To Arguments.Length - 1
                nodCall.AppendChild(docRequest.CreateElement(nodParameters(i).Attributes("name").Value, strNamespace)).InnerText = CStr(Arguments(i))
            Next
            Dim docResponse As New XmlDocument
            Using objClient As New WebClient
                objClient.Headers("Content-Type") = "text/xml; charset=utf-8"
                objClient.Headers("SOAPAction") = """" & strAction & """"
                objClient.Encoding = System.Text.Encoding.UTF8
                Try
                    docResponse.LoadXml(objClient.UploadString(m_Location, docRequest.OuterXml))
                Catch ex As WebException When ex.Response IsNot Nothing
                    docResponse.Load(ex.Response.GetResponseStream())
                    Err.Raise(vbObjectError + 1, Operation, docResponse.SelectSingleNode("//faultstring").InnerText)
                End Try
            End Using
            Return docResponse.DocumentElement.FirstChild.FirstChild.InnerText
        End Function
    End Class

End Namespace
