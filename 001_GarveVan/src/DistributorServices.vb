Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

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

''' <summary>
''' clsGarveVan served in the SOAP RPC style of the distributors' first services (AlphaDist.WSDL,
''' BetaDist.WSDL, GarveVan.WSDL): messages in each distributor's message namespace, routed by
''' their element, the answer in "Result".
''' </summary>
Public MustInherit Class RpcDistributorService
    Inherits WebService

    <WebMethod(), SoapRpcMethod()> _
    Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As <SoapElement("Result")> String
        Return New clsGarveVan().CheckStock(strServer, strDatabase, strUser, strPassword, strSKU, blnXML)
    End Function

    <WebMethod(), SoapRpcMethod()> _
    Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As <SoapElement("Result")> String
        Return New clsGarveVan().PlaceOrder(strServer, strDatabase, strUser, strPassword, strXML, blnXML)
    End Function

End Class

<WebService(Namespace:="http://alphadist.com/message/"), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)> _
Public Class AlphaDistRpcService
    Inherits RpcDistributorService
End Class

<WebService(Namespace:="http://betadist.com/message/"), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)> _
Public Class BetaDistRpcService
    Inherits RpcDistributorService
End Class

<WebService(Namespace:="http://garvevan.com/message/"), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)> _
Public Class GarveVanRpcService
    Inherits RpcDistributorService
End Class
