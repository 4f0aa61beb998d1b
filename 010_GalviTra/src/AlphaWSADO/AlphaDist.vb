' SOAP client proxy for the distributor's stock-check and order operations, defaulting to a
' service on the local web server. The method signatures, SOAP action names and namespaces match
' the AlphaWSRem proxy, so the two are used the same way. Every call packs its six arguments in
' signature order into an object array for the SoapHttpClientProtocol base. The base serializes
' that array as a document/literal wrapped request and returns the service's one string reply
' unchanged.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace AlphaWSADO
	
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="AlphaDistSoap", [Namespace]:="http://alphadist.com/webservices/")> _
    Public Class AlphaDist
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
		
		'''<remarks/>
        Public Sub New()
            MyBase.New()
            ' This address needs the service to be installed on the same machine; callers may
            ' point an instance elsewhere by setting Url before calling.
            Me.Url = "http://localhost/AlphaADO/AlphaDist.asmx"
        End Sub
		
		'''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alphadist.com/webservices/CheckStock", RequestNamespace:="http://alphadist.com/webservices/", ResponseNamespace:="http://alphadist.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As String
            ' The arguments become child elements named after the parameters inside a CheckStock
            ' wrapper element, so parameter names and order must stay in step with the service's
            ' description.
            Dim results() As Object = Me.Invoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML})
            ' The reply holds a single return value, so the first element is the whole result;
            ' CType converts it to String without examining its content.
            Return CType(results(0), String)
        End Function
		
		'''<remarks/>
        Public Function BeginCheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same request without blocking; callback, if given, runs when the reply
            ' arrives, and asyncState is handed back through the IAsyncResult.
            Return Me.BeginInvoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML}, callback, asyncState)
        End Function
		
		'''<remarks/>
        Public Function EndCheckStock(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Any transport error or SOAP fault from the asynchronous call is rethrown here, not
            ' in BeginCheckStock.
            Return CType(results(0), String)
        End Function
		
		'''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alphadist.com/webservices/PlaceOrder", RequestNamespace:="http://alphadist.com/webservices/", ResponseNamespace:="http://alphadist.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As String
            ' strXML is sent as ordinary string content, so any markup in it is escaped in the
            ' request body rather than embedded as XML elements.
            Dim results() As Object = Me.Invoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML})
            Return CType(results(0), String)
        End Function
		
		'''<remarks/>
        Public Function BeginPlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' As with the blocking call, the array order must match the PlaceOrder signature,
            ' since the base class maps elements by position.
            Return Me.BeginInvoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML}, callback, asyncState)
        End Function
		
		'''<remarks/>
        Public Function EndPlaceOrder(ByVal asyncResult As System.IAsyncResult) As String
            ' Blocks until the request started by BeginPlaceOrder completes, then returns its
            ' string reply or rethrows its error.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
    End Class
	
End Namespace
