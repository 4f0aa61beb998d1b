' Client proxy for the BetaDist SOAP service, exposing CheckStock and PlaceOrder as blocking calls
' and as Begin/End asynchronous pairs. Each method forwards its parameters, in signature order,
' with the operation name to the inherited Invoke, BeginInvoke or EndInvoke. Those methods build a
' document/literal wrapped request, post it to Url and return the decoded values, and the proxy
' returns the string found at index zero.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace BetaWSADO
    
    ''' <summary>
    ''' The namespace here and in each method's attribute qualifies the request and response
    ''' elements; all occurrences must match.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BetaDistSoap", [Namespace]:="http://betadist.com/webservices/")>  _
    Public Class BetaDist
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New()
            MyBase.New
            ' Default endpoint on the local web server; set Url afterwards to target another host.
            Me.Url = "http://localhost/BetaADO/BetaDist.asmx"
        End Sub
        
        ''' <summary>
        ''' The first argument is sent as the SOAPAction header, and the wrapped style nests the six
        ''' parameters inside one element named CheckStock.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThroughAttribute(),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://betadist.com/webservices/CheckStock", RequestNamespace:="http://betadist.com/webservices/", ResponseNamespace:="http://betadist.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As String
            ' The name string must equal this method's name because Invoke looks the method up by
            ' it; a transport error or SOAP fault is thrown instead of returned.
            Dim results() As Object = Me.Invoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML})
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginCheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the call and returns at once; callback is invoked when the reply is ready and
            ' asyncState is carried on the IAsyncResult.
            Return Me.BeginInvoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndCheckStock(ByVal asyncResult As System.IAsyncResult) As String
            ' Given the IAsyncResult from BeginCheckStock, EndInvoke blocks if needed and yields
            ' the same result array Invoke would have.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute(),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://betadist.com/webservices/PlaceOrder", RequestNamespace:="http://betadist.com/webservices/", ResponseNamespace:="http://betadist.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As String
            ' Same shape as CheckStock with the order passed as the string strXML; no parsing or
            ' validation happens on this side.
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
