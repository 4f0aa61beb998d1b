' SOAP client proxy for the bank's card operations, defaulting to a service on the local web
' server: one call verifies a card or places a hold, the other charges or credits. Each method
' copies its arguments in declaration order into an object array for the SoapHttpClientProtocol
' base. The base sends the array as a document/literal wrapped request and returns the service's
' single string reply as-is. Both operations also come as Begin/End pairs, and an End method needs
' the IAsyncResult from its own Begin. The OmegaWSRem proxy has the same operations against a
' remote address.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace OmegaWSADO
	
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="OmegaBankSoap", [Namespace]:="http://omegabank.com/webservices/")> _
    Public Class OmegaBank
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
		
		'''<remarks/>
        Public Sub New()
            MyBase.New()
            ' Only a default; setting Url on an instance before calling sends the same requests to
            ' another host.
            Me.Url = "http://localhost/OmegaADO/OmegaBank.asmx"
        End Sub
		
		'''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/VerifyOrHold", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function VerifyOrHold(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean) As String
            ' All thirteen values are sent as child elements named after the parameters, in this
            ' order; lngMerchantID and lngRefNum go out as 32-bit integers and curTransactAmt as
            ' an xsd:decimal, so values outside those types cannot be passed.
            Dim results() As Object = Me.Invoke("VerifyOrHold", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS})
            ' The first result element is the service's whole reply; its content is not parsed
            ' here, so callers must interpret the returned string themselves.
            Return CType(results(0), String)
        End Function
		
		'''<remarks/>
        Public Function BeginVerifyOrHold(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same thirteen-value request started without blocking; the array must stay identical
            ' in order to the one in VerifyOrHold, or the base class will map values to the wrong
            ' parameters.
            Return Me.BeginInvoke("VerifyOrHold", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS}, callback, asyncState)
        End Function
		
		'''<remarks/>
        Public Function EndVerifyOrHold(ByVal asyncResult As System.IAsyncResult) As String
            ' Waits for the asynchronous VerifyOrHold to finish and rethrows any fault it produced
            ' before returning the reply string.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
		
		'''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/ChargeOrCredit", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean) As String
            ' Eleven values in signature order; blnReleaseHold and blnCredit are independent flags
            ' sent as they are, and the proxy does not check which combinations the service
            ' accepts.
            Dim results() As Object = Me.Invoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS})
            Return CType(results(0), String)
        End Function
		
		'''<remarks/>
        Public Function BeginChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begins the charge or credit request and returns at once; nothing about the outcome
            ' is known until EndChargeOrCredit runs.
            Return Me.BeginInvoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS}, callback, asyncState)
        End Function
		
		'''<remarks/>
        Public Function EndChargeOrCredit(ByVal asyncResult As System.IAsyncResult) As String
            ' Any error from the request started by BeginChargeOrCredit, including a SOAP fault,
            ' is raised here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
    End Class
	
End Namespace
