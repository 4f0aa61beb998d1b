' Client proxy over SoapHttpClientProtocol for a second distributor's SOAP service. It offers
' stock checks and order placement, each as a blocking call plus a Begin/End asynchronous pair
' that returns one string. The database server, database name and login for the distributor travel
' in every request. A class with the same name in GalviTra.BetaWSRem sends identical messages and
' differs only in its default endpoint, so references must be namespace-qualified.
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
    ''' The SOAP actions and namespace below must agree with this binding namespace and with the
    ''' service, or requests will not be matched.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="BetaDistSoap", [Namespace]:="http://betadist.com/webservices/"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class BetaDist
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Points at a service on the local machine by default. Setting Url on the instance
            ' redirects every call.
            Me.Url = "http://localhost/BetaADO/BetaDist.asmx"
        End Sub
        
        ''' <summary>
        ''' Wrapped literal style serializes each argument as an element named after its parameter,
        ''' so parameter names form part of the message.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://betadist.com/webservices/CheckStock", RequestNamespace:="http://betadist.com/webservices/", ResponseNamespace:="http://betadist.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As String
            ' Blocks until the service answers. A SOAP fault arrives as a SoapException, and
            ' otherwise the first result is the returned string.
            Dim results() As Object = Me.Invoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML})
            Return CType(results(0), String)
        End Function
        
        ''' <summary>
        ''' Returns at once. Pass the IAsyncResult to EndCheckStock to collect the reply or any
        ''' fault raised by the call.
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
        ''' Completes a BeginPlaceOrder call and blocks if the reply has not yet arrived.
        ''' </summary>
        Public Function EndPlaceOrder(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
    End Class
    
End Namespace
