' SOAP header type carrying server, login, password and merchant ID fields.
Imports System.Web.Services.Protocols

Public Class AuthHeader
    Inherits SoapHeader

    Public ServerName As String
    Public UserName As String
    Public Password As String
    Public MerchantID As Integer

End Class
