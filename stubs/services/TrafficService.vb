' Road traffic service stand-ins (not the outside services that 002's and 009's CATrafficService
' and 003's ChicagoTravelTimesService proxies were made for): the same SOAP RPC messages, answered
' from the small table of roads below. Served at /stubs/CATraffic.asmx and /stubs/ChicagoTravelTimes.asmx.
Imports System.Collections.Generic
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<WebService(Namespace:="urn:xmethods-CATraffic"), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)> _
Public Class CATrafficService
    Inherits WebService

    Private Shared ReadOnly dicHighways As New Dictionary(Of String, String) From { _
        {"1", "Closed at Big Sur from Ragged Point to Gorda for slide removal."}, _
        {"5", "One lane closed northbound at the Grapevine for paving, 10 PM to 5 AM."}, _
        {"80", "Chains required from Kingvale to Truckee."}, _
        {"101", "No traffic restrictions are reported for this highway."}, _
        {"405", "Two lanes closed southbound at the Getty Center Drive for bridge work."}}

    ''' <summary>Conditions of each highway in the space- or comma-separated list.</summary>
    <WebMethod(), SoapRpcMethod()> _
    Public Function getTraffic(ByVal hwynums As String) As <SoapElement("return")> String
        Dim strResult As String = ""
        For Each strHighway As String In Split(Replace(Trim(If(hwynums, "")), ",", " "), " ")
            If strHighway = "" Then Continue For
            If Not IsNumeric(strHighway) Then Throw New SoapException("Invalid highway number: " & strHighway, SoapException.ClientFaultCode)
            strResult &= "Highway " & CInt(strHighway) & ": " & If(dicHighways.ContainsKey(CStr(CInt(strHighway))), dicHighways(CStr(CInt(strHighway))), "No information is available for this highway.") & vbLf
        Next
        Return strResult
    End Function

End Class

<WebService(Namespace:="http://tempuri.org/ChicagoTravelTimes"), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)> _
Public Class ChicagoTravelTimesService
    Inherits WebService

    ' Thoroughfare, segment length in miles and average speed in miles per hour.
    Private Shared ReadOnly astrRoads(,) As String = {{"Dan Ryan", "11.3", "38"}, {"Edens", "14.8", "45"}, _
        {"Eisenhower", "13.9", "29"}, {"Kennedy", "17.6", "33"}, {"Stevenson", "12.4", "41"}}

    <WebMethod(), SoapRpcMethod()> _
    Public Function GetThoroughfares() As <SoapElement("result")> String
        Dim strResult As String = ""
        For i As Integer = 0 To astrRoads.GetUpperBound(0)
            strResult &= If(i > 0, ",", "") & astrRoads(i, 0)
        Next
        Return strResult
    End Function

    ''' <summary>Travel time of each thoroughfare named in the comma-separated list.</summary>
    <WebMethod(), SoapRpcMethod()> _
    Public Function GetTravelTimesByCriteria(ByVal thoroughfares As String) As <SoapElement("result")> String
        Dim strResult As String = ""
        For Each strName As String In Split(If(thoroughfares, ""), ",")
            Dim i As Integer
            For i = 0 To astrRoads.GetUpperBound(0)
                If String.Equals(astrRoads(i, 0), Trim(strName), StringComparison.OrdinalIgnoreCase) Then Exit For
            Next
            If i > astrRoads.GetUpperBound(0) Then Throw New SoapException("Unknown thoroughfare: " & Trim(strName), SoapException.ClientFaultCode)
            strResult &= astrRoads(i, 0) & ": " & Math.Round(60 * Val(astrRoads(i, 1)) / Val(astrRoads(i, 2))) & " minutes for " & astrRoads(i, 1) & " miles" & vbLf
        Next
        Return strResult
    End Function

    <WebMethod(), SoapRpcMethod()> _
    Public Function GetTravelTimes() As <SoapElement("result")> String
        Return GetTravelTimesByCriteria(GetThoroughfares())
    End Function

End Class
