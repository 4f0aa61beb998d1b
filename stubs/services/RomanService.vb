' Roman numeral service stand-in (not the outside service that 004's IRomanservice proxy was made
' for): the same SOAP RPC messages in namespace urn:Roman-IRoman, converting numbers from 1 to
' 3999 to Roman numerals and back. Served at /stubs/Roman.asmx.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<WebService(Namespace:="urn:Roman-IRoman"), SoapRpcService(RoutingStyle:=SoapServiceRoutingStyle.RequestElement)> _
Public Class RomanService
    Inherits WebService

    Private Shared ReadOnly aintValues() As Integer = {1000, 900, 500, 400, 100, 90, 50, 40, 10, 9, 5, 4, 1}
    Private Shared ReadOnly astrNumerals() As String = {"M", "CM", "D", "CD", "C", "XC", "L", "XL", "X", "IX", "V", "IV", "I"}

    <WebMethod(), SoapRpcMethod()> _
    Public Function IntToRoman(ByVal Int As Integer) As <SoapElement("return")> String
        If Int < 1 Or Int > 3999 Then Throw New SoapException("Number out of range 1 to 3999: " & Int, SoapException.ClientFaultCode)
        Dim strRoman As String = ""
        For i As Integer = 0 To aintValues.Length - 1
            While Int >= aintValues(i)
                strRoman &= astrNumerals(i)
                Int -= aintValues(i)
            End While
        Next
        Return strRoman
    End Function

    <WebMethod(), SoapRpcMethod()> _
    Public Function RomanToInt(ByVal Rom As String) As <SoapElement("return")> Integer
        Dim strRest As String = UCase(Trim(Rom))
        Dim intValue As Integer
        For i As Integer = 0 To aintValues.Length - 1
            While strRest.StartsWith(astrNumerals(i))
                intValue += aintValues(i)
                strRest = strRest.Substring(astrNumerals(i).Length)
            End While
        Next
        ' Only the canonical spelling of a number is accepted (so "IIII" or "VX" is not).
        If intValue = 0 OrElse strRest <> "" OrElse IntToRoman(intValue) <> UCase(Trim(Rom)) Then
            Throw New SoapException("Invalid Roman numeral: " & Rom, SoapException.ClientFaultCode)
        End If
        Return intValue
    End Function

End Class
