' Wraps a single SOAP RPC operation, getTraffic, which sends the highway-number string as its only
' argument and returns the first element of the response as text. getTraffic waits for the reply,
' while BegingetTraffic starts the request and hands its IAsyncResult to EndgetTraffic to collect
' the same string.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.Web.Services.WebServiceBindingAttribute(Name:="CATrafficBinding", [Namespace]:="http://www.xmethods.net/sd/CATrafficService.wsdl"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class CATrafficService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' The endpoint is fixed here, but callers can reassign Url after construction to reach
        ' another server.
        Me.Url = "http://services.xmethods.net:80/soap/servlet/rpcrouter"
    End Sub
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:xmethods-CATraffic", ResponseNamespace:="urn:xmethods-CATraffic")>  _
    Public Function getTraffic(ByVal hwynums As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        ' Invoke reads this method's SoapRpcMethod attribute for the request and response
        ' namespaces.
        Dim results() As Object = Me.Invoke("getTraffic", New Object() {hwynums})
        Return CType(results(0),String)
    End Function
    
    Public Function BegingetTraffic(ByVal hwynums As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getTraffic", New Object() {hwynums}, callback, asyncState)
    End Function
    
    Public Function EndgetTraffic(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke blocks until the reply arrives if the request has not yet completed.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
End Class
