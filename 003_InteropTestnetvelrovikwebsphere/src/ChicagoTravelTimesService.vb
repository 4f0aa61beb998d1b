' Client proxy that calls a remote SOAP RPC service for a list of thoroughfares and their travel
' times, returning each reply as one string. Every operation comes as a blocking method plus a
' Begin/End pair, and an End method must receive the IAsyncResult from its matching Begin. All
' calls go through the inherited Invoke, BeginInvoke and EndInvoke, which serialize the argument
' array in order and return the reply as an object array whose first slot holds the result. The
' constructor sets the endpoint Url that every call uses.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization



<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="ChicagoTravelTimesBinding", [Namespace]:="http://www.chicagotraveltimes.com/definitions/ChicagoTravelTimesRemoteInterface")>  _
Public Class ChicagoTravelTimesService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Url can be reassigned after construction to reach another endpoint before any call is made.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.Url = "http://ws-appdev.velrovik.example:8080/ChicagoTravelTimesService/servlet/rpcrouter"
    End Sub
    
    ''' <summary>
    ''' The empty first argument sends an empty SOAPAction, and the return value is read from an
    ''' element named result.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://tempuri.org/ChicagoTravelTimes", ResponseNamespace:="http://tempuri.org/ChicagoTravelTimes")>  _
    Public Function GetThoroughfares() As <System.Xml.Serialization.SoapElementAttribute("result")> String
        ' New Object(-1) {} is a zero-length array, so the request carries no parameters.
        Dim results() As Object = Me.Invoke("GetThoroughfares", New Object(-1) {})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginGetThoroughfares(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetThoroughfares", New Object(-1) {}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Any fault from the remote call is raised here by EndInvoke, not by the Begin method.
    ''' </summary>
    Public Function EndGetThoroughfares(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://tempuri.org/ChicagoTravelTimes", ResponseNamespace:="http://tempuri.org/ChicagoTravelTimes")>  _
    Public Function GetTravelTimesByCriteria(ByVal thoroughfares As String) As <System.Xml.Serialization.SoapElementAttribute("result")> String
        ' The one string is sent as the only RPC parameter, and its format is not checked on this
        ' side.
        Dim results() As Object = Me.Invoke("GetTravelTimesByCriteria", New Object() {thoroughfares})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginGetTravelTimesByCriteria(ByVal thoroughfares As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetTravelTimesByCriteria", New Object() {thoroughfares}, callback, asyncState)
    End Function
    
    Public Function EndGetTravelTimesByCriteria(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://tempuri.org/ChicagoTravelTimes", ResponseNamespace:="http://tempuri.org/ChicagoTravelTimes")>  _
    Public Function GetTravelTimes() As <System.Xml.Serialization.SoapElementAttribute("result")> String
        Dim results() As Object = Me.Invoke("GetTravelTimes", New Object(-1) {})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginGetTravelTimes(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetTravelTimes", New Object(-1) {}, callback, asyncState)
    End Function
    
    Public Function EndGetTravelTimes(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
End Class
