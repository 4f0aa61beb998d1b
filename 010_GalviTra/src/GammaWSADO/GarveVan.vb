' Client proxy for a distributor's SOAP service, built on SoapHttpClientProtocol. It exposes
' CheckStock and PlaceOrder, each as a blocking call and as a Begin/End asynchronous pair. Every
' call sends the distributor's database server, database name and login along with a SKU or an
' order XML string, and receives a single string back. blnXML is forwarded unchanged, and its
' effect is decided by the service.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace GammaWSADO
    
    ''' <summary>
    ''' The binding namespace must match the one in each method attribute and the one the service
    ''' expects, or the SOAP messages will not be recognised.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="GarveVanSoap", [Namespace]:="http://garvevan.com/webservices/"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GarveVan
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' The default endpoint is a service on the local machine. Assign Url on an instance to
            ' reach a different host without changing this class.
            Me.Url = "http://localhost/GammaADO/GarveVan.asmx"
        End Sub
        
        ''' <summary>
        ''' Document/literal wrapped style: each argument becomes a child element named after its
        ''' parameter, so renaming a parameter changes the XML that is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://garvevan.com/webservices/CheckStock", RequestNamespace:="http://garvevan.com/webservices/", ResponseNamespace:="http://garvevan.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As String
            ' Invoke blocks until the reply arrives and raises a SoapException on a fault.
            ' results(0) holds the operation's single string result.
            Dim results() As Object = Me.Invoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML})
            Return CType(results(0), String)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking. EndCheckStock must then be called with the
        ''' returned IAsyncResult to obtain the string or the fault.
        ''' </summary>
        Public Function BeginCheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML}, callback, asyncState)
        End Function
        
        Public Function EndCheckStock(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://garvevan.com/webservices/PlaceOrder", RequestNamespace:="http://garvevan.com/webservices/", ResponseNamespace:="http://garvevan.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As String
            Dim results() As Object = Me.Invoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML})
            Return CType(results(0), String)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PlaceOrder. The callback, when given, runs once the reply arrives.
        ''' </summary>
        Public Function BeginPlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML}, callback, asyncState)
        End Function
        
        Public Function EndPlaceOrder(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
    End Class
    
End Namespace
