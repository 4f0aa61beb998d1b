' Client proxy for a SOAP RPC operation named getTraffic, which sends one highway-number string
' and returns one reply string. The synchronous method and the Begin/End pair use the same
' operation name and the same one-element argument array. EndgetTraffic needs the IAsyncResult
' returned by BegingetTraffic.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.Web.Services.WebServiceBindingAttribute(Name:="CATrafficBinding", Namespace:="http://www.xmethods.net/sd/CATrafficService.wsdl"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class CATrafficService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' The endpoint is fixed here, but callers can change Url before any call.
        Me.Url = "http://services.xmethods.net:80/soap/servlet/rpcrouter"
    End Sub
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="urn:xmethods-CATraffic", ResponseNamespace:="urn:xmethods-CATraffic")>  _
    Public Function getTraffic(ByVal hwynums As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        ' The one-element array becomes the single RPC parameter, and results(0) carries the
        ' "return" element.
        Dim results() As Object = Me.Invoke("getTraffic", New Object() {hwynums})
        Return CType(results(0),String)
    End Function
    
    Public Function BegingetTraffic(ByVal hwynums As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getTraffic", New Object() {hwynums}, callback, asyncState)
    End Function
    
    Public Function EndgetTraffic(ByVal asyncResult As System.IAsyncResult) As String
        ' The asyncResult must come from BegingetTraffic on this instance.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
End Class
