' Three SOAP client proxies for the same service contract, each in its own namespace and each with
' its own default endpoint. Each synchronous method packs its arguments into an object array and
' passes it, with the operation name, to Invoke. Invoke builds the request from the method's
' SoapDocumentMethod attribute and returns the response values, of which element 0 is the string
' result. Each Begin/End pair does the same without blocking, and the End call must receive the
' IAsyncResult from its own Begin call. In the first namespace, credentials can travel in the
' AuthenticateValue SOAP header, and VerifyOrHold there takes no credential parameters; the other
' two proxies pass credentials as ordinary arguments.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace OmegaHdr
    ''' <summary>
    ''' Binds the proxy to the named service binding. DebuggerStepThrough makes the debugger step
    ''' over its members, and DesignerCategory("code") makes the class open as code rather than in a
    ''' designer.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="OmegaBankSoap", [Namespace]:="http://omegabank.com/webservices/"), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class OmegaBank
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Header object sent with every call whose SoapHeader attribute names this field. The
        ''' attributes refer to it by its string name, so renaming the field means changing them
        ''' too. Nothing in this class assigns it, so a caller must set it before a call for the
        ''' header to carry values.
        ''' </summary>
        Public AuthenticateValue As Authenticate

        Public Sub New()
            MyBase.New()
            ' Default endpoint for this proxy. Each call uses the current Url, so a caller can
            ' target another server by setting Url after construction.
            Me.Url = "http://localhost/OmegaHdr/OmegaBank.asmx"
        End Sub

        ''' <summary>
        ''' The SOAP action and namespaces must match the service's contract. Wrapped with Literal
        ''' use sends the parameters as child elements of one request element named after the
        ''' operation, and the header attribute adds AuthenticateValue to the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/VerifyOrHold", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped), _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticateValue")> _
        Public Function VerifyOrHold(ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean) As String
            ' The string must equal this method's name, because Invoke finds the method's SOAP
            ' metadata by that name. The array order must match the parameter list, which sets the
            ' element order in the request.
            Dim results() As Object = Me.Invoke("VerifyOrHold", New Object() {lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS})
            ' With only ByVal parameters, the array holds just the return value, which is cast to
            ' String here.
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Starts the same request without blocking and returns at once. The callback runs when the
        ''' response arrives, and asyncState comes back through the IAsyncResult. The method has no
        ''' attributes of its own because it reuses, by the name in the string, the metadata of
        ''' VerifyOrHold, including its header.
        ''' </summary>
        Public Function BeginVerifyOrHold(ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("VerifyOrHold", New Object() {lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Waits until the request started by BeginVerifyOrHold completes, then returns element 0
        ''' as the synchronous call does. Server faults surface as exceptions here rather than in
        ''' the Begin call.
        ''' </summary>
        Public Function EndVerifyOrHold(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Unlike VerifyOrHold, the header is marked not required, and the credentials are also
        ''' passed as ordinary parameters. They are therefore always sent as arguments, and the
        ''' header is optional.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/ChargeOrCredit", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped), _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticateValue", Required:=False)> _
        Public Function ChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean) As String
            ' The same name-and-order rule applies as in VerifyOrHold: eleven values, matching the
            ' eleven parameters in order.
            Dim results() As Object = Me.Invoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Non-blocking start of ChargeOrCredit, which reuses that method's attributes, including
        ''' the optional header, through the name in the string.
        ''' </summary>
        Public Function BeginChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Completes a BeginChargeOrCredit call on this proxy and returns element 0 as the string
        ''' result.
        ''' </summary>
        Public Function EndChargeOrCredit(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
    End Class

End Namespace

Namespace OmegaWSRem

    ''' <summary>
    ''' Uses the same binding name and namespace as the first proxy, so the same SOAP actions are
    ''' sent. This class declares no header field and no SoapHeader attributes, so its calls carry
    ''' no header.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="OmegaBankSoap", [Namespace]:="http://omegabank.com/webservices/"), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Diagnostics.DebuggerStepThroughAttribute()> _
     Public Class OmegaBank
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            ' The default endpoint is a remote server, unlike the local defaults of the other two
            ' proxies. Set Url to target another host.
            Me.Url = "http://www.bankservices.example/omegaado/omegabank.asmx"
        End Sub

        ''' <summary>
        ''' Credentials come first here, giving thirteen parameters against nine in the first
        ''' proxy's VerifyOrHold. The request element names come from these parameter names, so
        ''' renaming a parameter changes the XML the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/VerifyOrHold", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
         Public Function VerifyOrHold(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean) As String
            ' Thirteen values, in parameter order. The string must stay equal to the method name
            ' for Invoke to find its metadata.
            Dim results() As Object = Me.Invoke("VerifyOrHold", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Non-blocking start of the same thirteen-argument request, with the callback and
        ''' asyncState handled as in the first proxy.
        ''' </summary>
        Public Function BeginVerifyOrHold(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("VerifyOrHold", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Pass only the IAsyncResult that BeginVerifyOrHold on this same proxy returned.
        ''' </summary>
        Public Function EndVerifyOrHold(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Same parameters as ChargeOrCredit in the first proxy, but with no header attribute, so
        ''' credentials travel only as arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/ChargeOrCredit", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
         Public Function ChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean) As String
            ' Eleven values in parameter order, sent under the operation name that Invoke matches
            ' to this method.
            Dim results() As Object = Me.Invoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Starts ChargeOrCredit without blocking, reusing that method's metadata by name.
        ''' </summary>
        Public Function BeginChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Completes a BeginChargeOrCredit call and returns its string result.
        ''' </summary>
        Public Function EndChargeOrCredit(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
    End Class

End Namespace

Namespace OmegaWSADO

    ''' <summary>
    ''' Third proxy with the same contract and no header. It differs from the second proxy only in
    ''' the default endpoint set in its constructor.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="OmegaBankSoap", [Namespace]:="http://omegabank.com/webservices/"), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Diagnostics.DebuggerStepThroughAttribute()> _
     Public Class OmegaBank
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            ' Local default endpoint. Set Url after construction to redirect calls.
            Me.Url = "http://localhost/OmegaADO/OmegaBank.asmx"
        End Sub

        ''' <summary>
        ''' Same thirteen-parameter form as in the second proxy, with credentials passed as
        ''' arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/VerifyOrHold", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
         Public Function VerifyOrHold(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean) As String
            ' Array order must match the parameter list, and the string must match the method
            ' name.
            Dim results() As Object = Me.Invoke("VerifyOrHold", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Non-blocking start, and the IAsyncResult it returns is the one EndVerifyOrHold expects.
        ''' </summary>
        Public Function BeginVerifyOrHold(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("VerifyOrHold", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Waits for the response and returns element 0 as the string result.
        ''' </summary>
        Public Function EndVerifyOrHold(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Same eleven-parameter operation as in the other proxies, without a header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://omegabank.com/webservices/ChargeOrCredit", RequestNamespace:="http://omegabank.com/webservices/", ResponseNamespace:="http://omegabank.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
         Public Function ChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean) As String
            ' Eleven values in parameter order, looked up by the operation name.
            Dim results() As Object = Me.Invoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Non-blocking start of ChargeOrCredit, with the callback and state returned through the
        ''' IAsyncResult.
        ''' </summary>
        Public Function BeginChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ChargeOrCredit", New Object() {strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Completes the matching BeginChargeOrCredit call and returns element 0 as a String.
        ''' </summary>
        Public Function EndChargeOrCredit(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
    End Class

End Namespace
