' SOAP client proxy for the bank's card operations, aimed by default at a remote host. It offers
' verifying a card or placing a hold, and charging or crediting an amount. Each method puts its
' arguments into an object array in signature order and has the SoapHttpClientProtocol base
' serialize them as a document/literal wrapped request. The base then deserializes the one string
' the service sends back. Every operation also has a Begin/End pair for asynchronous use, with the
' End method taking the IAsyncResult from its matching Begin. The signatures match the OmegaWSADO
' proxy, which targets a local address.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization



Namespace OmegaWSRem
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="OmegaBankSoap", [Namespace]:="http://omegabank.com/webservices/")>  _
    Public Class OmegaBank
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The remote address is a default only; assigning Url on an instance before a call
            ' redirects every request it makes.
            Me.Url = "http://www.distservice.example/omegaado/omegabank.asmx"
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/VerifyOrHold", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerifyOrHold(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean) As String
            ' Invoke finds the SOAP action and namespaces from this method's attribute by the name
            ' given, so the name string must match; the thirteen values become parameter-named
            ' elements, with the Integer arguments limited to 32 bits and the amount sent as a
            ' decimal.
            Dim results() As Object = Me.Invoke("VerifyOrHold", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS})
            ' The reply carries one value, taken whole from the first element and returned without
            ' parsing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginVerifyOrHold(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the thirteen-value request without waiting; callback, if supplied, fires on
            ' completion and asyncState comes back through the returned IAsyncResult.
            Return Me.BeginInvoke("VerifyOrHold", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndVerifyOrHold(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Blocks until the asynchronous verify or hold completes, and rethrows any transport
            ' error or SOAP fault from it.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/ChargeOrCredit", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean) As String
            ' The eleven arguments go out in this order, with the two Boolean flags sent
            ' independently; the proxy applies no rules linking blnReleaseHold, blnCredit or
            ' lngRelTransactID.
            Dim results() As Object = Me.Invoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS})
            ' Returns the service's string reply unchanged; interpreting success or failure from
            ' it is left to the caller.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The object array must list the values exactly as ChargeOrCredit does, because the
            ' base class maps them to parameters by position.
            Return Me.BeginInvoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndChargeOrCredit(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Any error from the request begun in BeginChargeOrCredit surfaces here rather than at
            ' the Begin call.
            Return CType(results(0),String)
        End Function
    End Class
End Namespace
