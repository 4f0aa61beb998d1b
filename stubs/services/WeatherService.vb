' Airport weather service stand-in (not the outside service that 021's AirportWeather proxy was
' made for): the same SOAP RPC messages, answering from the latest observation that it holds for
' a few airports, by their ICAO codes; getSummary answers with 021's own WeatherSummary type.
' Served at /stubs/AirportWeather.asmx.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports InteropTest.com.capescience.www

''' <summary>
''' Every web method finds its row through Station, which compares the trimmed code with each row's
''' first column, ignoring case, and raises a client SoapException for an unknown code. The method
''' then turns that row's text columns into its answer: knots become MPH, Celsius becomes
''' Fahrenheit, inches of mercury become hPa, and humidity comes from temperature and dew point.
''' getSummary fills its WeatherSummary by calling seven of the other getters, so one request looks
''' the station up seven times and an unknown code faults at getLocation.
''' </summary>
<WebService(Namespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station"), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)> _
Public Class AirportWeatherService
    Inherits WebService

    ' Code, place, then an observation: wind direction (degrees) and speed (knots), sky, visibility
    ' (miles), temperature and dew point (Celsius), pressure (inches of mercury).
    Private Shared ReadOnly astrStations(,) As String = { _
        {"KSFO", "San Francisco International, CA", "280", "18", "FEW", "10", "16", "9", "30.02"}, _
        {"KORD", "Chicago O'Hare International, IL", "320", "12", "OVC", "4", "-3", "-7", "30.21"}, _
        {"KDFW", "Dallas-Fort Worth International, TX", "170", "9", "SCT", "10", "21", "12", "29.94"}, _
        {"KDEN", "Denver International, CO", "210", "6", "CLR", "10", "4", "-9", "30.08"}}

    Private Shared Function Station(ByVal strCode As String) As Integer
        For i As Integer = 0 To astrStations.GetUpperBound(0)
            If String.Equals(astrStations(i, 0), Trim(If(strCode, "")), StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Throw New SoapException("No observation for station " & strCode, SoapException.ClientFaultCode)
    End Function

    <WebMethod(), SoapRpcMethod()> _
    Public Function getLocation(ByVal arg0 As String) As <SoapElement("return")> String
        Return astrStations(Station(arg0), 1)
    End Function

    <WebMethod(), SoapRpcMethod()> _
    Public Function getWind(ByVal arg0 As String) As <SoapElement("return")> String
        Dim i As Integer = Station(arg0)
        Return "From " & astrStations(i, 2) & " degrees at " & astrStations(i, 3) & " knots (" & Math.Round(Val(astrStations(i, 3)) * 1.15078) & " MPH)"
    End Function

    <WebMethod(), SoapRpcMethod()> _
    Public Function getSkyConditions(ByVal arg0 As String) As <SoapElement("return")> String
        Select Case astrStations(Station(arg0), 4)
            Case "CLR" : Return "Clear"
            Case "FEW" : Return "A few clouds"
            Case "SCT" : Return "Scattered clouds"
            Case Else : Return "Overcast"
        End Select
    End Function

    <WebMethod(), SoapRpcMethod()> _
    Public Function getVisibility(ByVal arg0 As String) As <SoapElement("return")> String
        Return astrStations(Station(arg0), 5) & " mile(s)"
    End Function

    <WebMethod(), SoapRpcMethod()> _
    Public Function getTemperature(ByVal arg0 As String) As <SoapElement("return")> String
        Dim intCelsius As Integer = CInt(astrStations(Station(arg0), 6))
        Return Math.Round(intCelsius * 9 / 5 + 32) & " F (" & intCelsius & " C)"
    End Function

    <WebMethod(), SoapRpcMethod()> _
    Public Function getPressure(ByVal arg0 As String) As <SoapElement("return")> String
        Dim dblInches As Double = Val(astrStations(Station(arg0), 8))
        Return dblInches.ToString("0.00", Globalization.CultureInfo.InvariantCulture) & " in. Hg (" & Math.Round(dblInches * 33.8639) & " hPa)"
    End Function

    ''' <summary>Relative humidity from temperature and dew point (Magnus formula).</summary>
    <WebMethod(), SoapRpcMethod()> _
    Public Function getHumidity(ByVal arg0 As String) As <SoapElement("return")> String
        Dim i As Integer = Station(arg0)
        Dim dblT As Double = Val(astrStations(i, 6)), dblD As Double = Val(astrStations(i, 7))
        Return Math.Round(100 * Math.Exp(17.625 * dblD / (243.04 + dblD)) / Math.Exp(17.625 * dblT / (243.04 + dblT))) & "%"
    End Function

    ''' <summary>The observation as a METAR-style line.</summary>
    <WebMethod(), SoapRpcMethod()> _
    Public Function getOb(ByVal arg0 As String) As <SoapElement("return")> String
        Dim i As Integer = Station(arg0)
        Return astrStations(i, 0) & " " & astrStations(i, 2).PadLeft(3, "0"c) & astrStations(i, 3).PadLeft(2, "0"c) & "KT " & astrStations(i, 5) & "SM " & _
            astrStations(i, 4) & " " & Metar(astrStations(i, 6)) & "/" & Metar(astrStations(i, 7)) & " A" & Replace(astrStations(i, 8), ".", "")
    End Function

    Private Shared Function Metar(ByVal strCelsius As String) As String
        Return If(CInt(strCelsius) < 0, "M", "") & Math.Abs(CInt(strCelsius)).ToString("00")
    End Function

    <WebMethod(), SoapRpcMethod()> _
    Public Function getSummary(ByVal arg0 As String) As <SoapElement("return")> WeatherSummary
        Dim objSummary As New WeatherSummary
        With objSummary
            .location = getLocation(arg0) : .wind = getWind(arg0) : .sky = getSkyConditions(arg0) : .temp = getTemperature(arg0)
            .humidity = getHumidity(arg0) : .pressure = getPressure(arg0) : .visibility = getVisibility(arg0)
        End With
        Return objSummary
    End Function

End Class
