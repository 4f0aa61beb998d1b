' SOAP client proxy for the distributor's stock-check and order operations, aimed by default at a
' remote host. Each method copies its arguments into an object array in signature order and passes
' it to the SoapHttpClientProtocol base. The base sends the array as a document/literal wrapped
' request to Url and hands back the single string the service returns. Each operation exists as a
' blocking call and as a Begin/End pair, and each End method must be given the IAsyncResult from
' its own Begin.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace AlphaWSRem
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AlphaDistSoap", [Namespace]:="http://alphadist.com/webservices/")>  _
    Public Class AlphaDist
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Url is only the starting value and can be reassigned on an instance before any call;
            ' the AlphaWSADO proxy has the same operations with a local address.
            Me.Url = "http://www.distservice.example/alphaado/alphadist.asmx"
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alphadist.com/webservices/CheckStock", RequestNamespace:="http://alphadist.com/webservices/", ResponseNamespace:="http://alphadist.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As String
            ' Invoke looks up this method's SOAP attributes by the name passed, so the string must
            ' equal the method name and the array must follow the signature order; a SOAP fault
            ' returned by the service is raised here as a SoapException.
            Dim results() As Object = Me.Invoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginCheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns as soon as the request is started; the reply, or any error, is only seen
            ' when EndCheckStock is called with this IAsyncResult.
            Return Me.BeginInvoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndCheckStock(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://alphadist.com/webservices/PlaceOrder", RequestNamespace:="http://alphadist.com/webservices/", ResponseNamespace:="http://alphadist.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As String
            ' The order goes out as text inside the strXML string parameter, with blnXML as a
            ' separate flag; the proxy does not read or check either value.
            Dim results() As Object = Me.Invoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginPlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndPlaceOrder(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke waits for the call to finish if it has not yet, and rethrows any error
            ' from it, so a failed order surfaces here rather than in BeginPlaceOrder.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
End Namespace
