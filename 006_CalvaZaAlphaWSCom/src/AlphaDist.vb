' Client proxy for a remote SOAP web service with two RPC operations, a stock check and an order
' placement, each returning its reply as a string. Every operation has a blocking call and a
' Begin/End pair. All of them hand the same six values, in order, to the base protocol class,
' which serializes them using the RPC attributes on the blocking methods.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="clsAlphaDistSoapBinding", [Namespace]:="http://alphadist.com/wsdl/"),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AlphaDist
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' This is the default endpoint. The base class posts to whatever Url holds at call time,
        ' so setting it after construction redirects all later calls.
        Me.Url = "http://localhost/alpha/AlphaDist.WSDL"
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://alphadist.com/action/clsAlphaDist.CheckStock", RequestNamespace:="http://alphadist.com/message/", ResponseNamespace:="http://alphadist.com/message/")>  _
    Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("Result")> String
        ' The name must match the attributed method, and the array must follow its parameter
        ' order, because values bind by position. results(0) holds the reply element named Result.
        Dim results() As Object = Me.Invoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginCheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' This returns at once. The IAsyncResult passed to the callback must then go to
        ' EndCheckStock to obtain the reply.
        Return Me.BeginInvoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndCheckStock(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke waits for the reply and rethrows any SOAP fault or transport error from the
        ' call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://alphadist.com/action/clsAlphaDist.PlaceOrder", RequestNamespace:="http://alphadist.com/message/", ResponseNamespace:="http://alphadist.com/message/")>  _
    Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("Result")> String
        ' strXML carries the order as text and binds by position like the CheckStock values.
        Dim results() As Object = Me.Invoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginPlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' This starts the same request without waiting. Pair it with EndPlaceOrder.
        Return Me.BeginInvoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndPlaceOrder(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' As with CheckStock, the single reply element comes back as the first result.
        Return CType(results(0),String)
    End Function
End Class
