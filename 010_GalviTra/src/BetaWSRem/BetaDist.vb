' Client proxy over SoapHttpClientProtocol for the same distributor contract as
' GalviTra.BetaWSADO, but aimed at a remote host. CheckStock and PlaceOrder are each offered as a
' blocking call and as a Begin/End asynchronous pair, and every result is one string. Each request
' carries the database server, database name, login and either a SKU or an order XML string, with
' blnXML passed through unchanged.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace BetaWSRem
    
    ''' <summary>
    ''' The binding name and namespace are the same as in GalviTra.BetaWSADO, so both proxies
    ''' produce identical SOAP messages.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="BetaDistSoap", [Namespace]:="http://betadist.com/webservices/"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class BetaDist
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' The default endpoint is a remote host. Setting Url on an instance overrides it for
            ' all calls made through that instance.
            Me.Url = "http://www.services-host.example/betaado/betadist.asmx"
        End Sub
        
        ''' <summary>
        ''' In wrapped literal style the parameter names become XML element names, so the service
        ''' must use the same names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://betadist.com/webservices/CheckStock", RequestNamespace:="http://betadist.com/webservices/", ResponseNamespace:="http://betadist.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As String
            ' Waits synchronously for the reply. Faults surface as SoapException, and results(0)
            ' is the stock answer string.
            Dim results() As Object = Me.Invoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML})
            Return CType(results(0), String)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of CheckStock. The callback may be Nothing, in which case the caller
        ''' waits by calling EndCheckStock with the IAsyncResult.
        ''' </summary>
        Public Function BeginCheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML}, callback, asyncState)
        End Function
        
        Public Function EndCheckStock(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://betadist.com/webservices/PlaceOrder", RequestNamespace:="http://betadist.com/webservices/", ResponseNamespace:="http://betadist.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As String
            Dim results() As Object = Me.Invoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML})
            Return CType(results(0), String)
        End Function
        
        Public Function BeginPlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes an asynchronous PlaceOrder, rethrowing any fault raised by the call.
        ''' </summary>
        Public Function EndPlaceOrder(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
    End Class
    
End Namespace
