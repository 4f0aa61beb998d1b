' Client proxy for the OmegaBank SOAP service that forwards two operations, VerifyOrHold and
' ChargeOrCredit, each as a blocking call and as a Begin/End asynchronous pair. Every method
' copies its parameters in declared order into an object array and passes it with the operation
' name to the inherited Invoke, BeginInvoke or EndInvoke. Those methods serialize a wrapped
' literal request, post it to Url and decode the reply, and each operation returns one string from
' slot zero of the result array.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace OmegaWSADO
    
    ''' <summary>
    ''' The OmegaBank namespace here reappears in both method attributes below and must stay
    ''' identical in all three places.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="OmegaBankSoap", [Namespace]:="http://omegabank.com/webservices/")>  _
    Public Class OmegaBank
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New()
            MyBase.New
            Me.Url = "http://localhost/OmegaADO/OmegaBank.asmx"
        End Sub
        
        ''' <summary>
        ''' The SOAPAction header and wrapper element come from this attribute; the thirteen
        ''' parameters become child elements of one VerifyOrHold element in declared order.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThroughAttribute(),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/VerifyOrHold", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerifyOrHold(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean) As String
            ' Mapping is positional: the array must list all thirteen values in signature order,
            ' so reordering either side swaps same-typed fields such as strCardName and strZipCode
            ' without any error. The Integer values travel as xsd:int and curTransactAmt as
            ' xsd:decimal.
            Dim results() As Object = Me.Invoke("VerifyOrHold", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS})
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginVerifyOrHold(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts VerifyOrHold without blocking; callback runs when the reply arrives and
            ' asyncState returns on the IAsyncResult.
            Return Me.BeginInvoke("VerifyOrHold", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndVerifyOrHold(ByVal asyncResult As System.IAsyncResult) As String
            ' asyncResult must come from BeginVerifyOrHold; EndInvoke waits if needed and rethrows
            ' any SOAP fault as an exception.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute(),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/ChargeOrCredit", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean) As String
            ' Eleven values go in signature order; lngRelTransactID, blnReleaseHold and blnCredit
            ' are forwarded unchanged, and nothing here checks or combines them.
            Dim results() As Object = Me.Invoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS})
            Return CType(results(0),String)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function BeginChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Non-blocking form; the name string lets BeginInvoke reuse the ChargeOrCredit
            ' method's SOAP metadata, so it must match that name exactly.
            Return Me.BeginInvoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS}, callback, asyncState)
        End Function
        
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Function EndChargeOrCredit(ByVal asyncResult As System.IAsyncResult) As String
            ' Only an IAsyncResult from BeginChargeOrCredit fits here; the reply string sits at
            ' index zero of the decoded array.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
End Namespace
