Imports System.Web.Services

Namespace Global.OmegaBank

    ''' <summary>
    ''' The bank's local component, also served as the /OmegaADO web service: VerifyOrHold takes the
    ''' network server, login and merchant as its first four arguments and hands them on to
    ''' OmegaWS.OmegaBank in the Authenticate header that it reads them from.
    ''' </summary>
    <WebService(Namespace:="http://omegabank.com/webservices/")> _
    Public Class clsOmegaBank
        Inherits WebService

        <WebMethod()> _
        Public Function VerifyOrHold(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean) As String
            Dim objBank As New OmegaWS.OmegaBank
            objBank.hdrAuthent = New OmegaWS.Authenticate
            With objBank.hdrAuthent
                .ServerName = strServer
                .UserName = strUser
                .Password = strPwd
                .MerchantID = lngMerchantID
            End With
            Return objBank.VerifyOrHold(lngRefNum, strIssuer, strCardNumber, strCardName, strZipCode, strExpDate, curTransactAmt, blnApplyHold, blnUseWS)
        End Function

        <WebMethod()> _
        Public Function ChargeOrCredit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean) As String
            Return New OmegaWS.OmegaBank().ChargeOrCredit(strServer, strUser, strPwd, lngMerchantID, lngRefNum, strCardNumber, lngRelTransactID, curTransactAmt, blnReleaseHold, blnCredit, blnUseWS)
        End Function

    End Class

End Namespace
