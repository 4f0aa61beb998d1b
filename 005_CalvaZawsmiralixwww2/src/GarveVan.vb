' A client proxy that sends SOAP RPC calls to a remote stock and order web service. It offers two
' operations, CheckStock and PlaceOrder, and each one can be called in a blocking way or as a
' matching Begin/End pair. Every call sends the server, database, user and password values as
' message parameters, along with the SKU or order XML and a Boolean flag. The inherited protocol
' class does the HTTP transport and serialization, and the reply's Result element is returned as a
' String.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' The binding name and namespace set here must match the service description, or the generated
''' SOAP messages will not line up with the server's binding.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="clsGarveVanSoapBinding", [Namespace]:="http://garvevan.com/wsdl/")>  _
Public Class GarveVan
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' This sets the default endpoint. Callers can assign Url after construction to point the
        ' proxy at another server.
        Me.Url = "http://localhost/gamma/GarveVan.WSDL"
    End Sub
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://garvevan.com/action/clsGarveVan.CheckStock", RequestNamespace:="http://garvevan.com/message/", ResponseNamespace:="http://garvevan.com/message/")>  _
    Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("Result")> String
        ' The name passed to Invoke must match this method's name so the framework finds its SOAP
        ' attributes. The array order must follow the parameter list exactly.
        Dim results() As Object = Me.Invoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML})
        ' results(0) holds the single return value, read from the reply's Result element.
        Return CType(results(0),String)
    End Function
    
    Public Function BeginCheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' This sends the same message as CheckStock without blocking. The returned handle must
        ' later be passed to EndCheckStock.
        Return Me.BeginInvoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML}, callback, asyncState)
    End Function
    
    Public Function EndCheckStock(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke blocks until the reply arrives. It raises any SOAP fault or transport error
        ' that the asynchronous call met.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://garvevan.com/action/clsGarveVan.PlaceOrder", RequestNamespace:="http://garvevan.com/message/", ResponseNamespace:="http://garvevan.com/message/")>  _
    Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("Result")> String
        ' This works like CheckStock, but strXML carries the order payload in place of a SKU.
        Dim results() As Object = Me.Invoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginPlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' This starts PlaceOrder asynchronously. Only EndPlaceOrder should be given the returned
        ' handle.
        Return Me.BeginInvoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML}, callback, asyncState)
    End Function
    
    Public Function EndPlaceOrder(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
End Class
