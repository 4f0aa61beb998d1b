' Client proxy that forwards CheckStock and PlaceOrder to a SOAP web service, each as a blocking
' call and as a Begin/End asynchronous pair. Every method packs its arguments in declared order
' into an object array and passes it with the operation name to the inherited Invoke or
' BeginInvoke. The inherited methods serialize the request, post it to Url and decode the reply,
' and the proxy returns the one string found in slot zero.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace AlphaWSADO
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AlphaDistSoap", [Namespace]:="http://alphadist.com/webservices/")>  _
    Public Class AlphaDist
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New()
            MyBase.New
            ' Default endpoint on the local web server; assigning Url after construction redirects
            ' every later call, because each request reads the current value.
            Me.Url = "http://localhost/AlphaADO/AlphaDist.asmx"
        End Sub
        
        ''' <summary>
        ''' Wrapped literal style sends one element named after the method, in this namespace, with
        ''' the six arguments as child elements in parameter order.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThroughAttribute(),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alphadist.com/webservices/CheckStock", RequestNamespace:="http://alphadist.com/webservices/", ResponseNamespace:="http://alphadist.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As String
            ' Invoke finds this method by the name string, so it must equal the method's own name,
            ' and values map to parameters by position; the call blocks until the reply arrives
            ' and a SOAP fault surfaces as a SoapException.
            Dim results() As Object = Me.Invoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML})
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginCheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same request without blocking; callback runs on completion and asyncState comes back
            ' through the returned IAsyncResult.
            Return Me.BeginInvoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndCheckStock(ByVal asyncResult As System.IAsyncResult) As String
            ' asyncResult must come from BeginCheckStock on this instance; EndInvoke waits if the
            ' call is still running and rethrows any failure.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute(),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alphadist.com/webservices/PlaceOrder", RequestNamespace:="http://alphadist.com/webservices/", ResponseNamespace:="http://alphadist.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As String
            ' strXML is passed as a plain string; nothing here builds or checks the XML.
            Dim results() As Object = Me.Invoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML})
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginPlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndPlaceOrder(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
End Namespace
