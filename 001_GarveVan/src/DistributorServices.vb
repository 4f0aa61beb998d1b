Imports System.Web.Services

''' <summary>
''' clsGarveVan served as the distributors' inventory and order web services (AlphaDist.asmx,
''' BetaDist.asmx, GarveVan.asmx). Each service differs only in its XML namespace; the database
''' that it reads comes with each call.
''' </summary>
Public MustInherit Class DistributorService
    Inherits WebService

    <WebMethod()> _
    Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As String
        Return New clsGarveVan().CheckStock(strServer, strDatabase, strUser, strPassword, strSKU, blnXML)
    End Function

    <WebMethod()> _
    Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As String
        Return New clsGarveVan().PlaceOrder(strServer, strDatabase, strUser, strPassword, strXML, blnXML)
    End Function

End Class

<WebService(Namespace:="http://alphadist.com/webservices/")> _
Public Class AlphaDistService
    Inherits DistributorService
End Class

<WebService(Namespace:="http://betadist.com/webservices/")> _
Public Class BetaDistService
    Inherits DistributorService
End Class

<WebService(Namespace:="http://garvevan.com/webservices/")> _
Public Class GarveVanService
    Inherits DistributorService
End Class
