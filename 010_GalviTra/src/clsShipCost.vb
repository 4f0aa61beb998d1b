' Quotes a UPS shipping charge by sending a GET request with the service code, destination ZIP and
' weight, then reading the percent-delimited reply. The origin and both countries are fixed, and
' residential delivery is always requested. Every outcome is returned as a string: the cost on
' success, or text starting with "Error:" followed by a negative code in parentheses.
Option Strict On
Imports MSXML2


Class clsShipCost

    Function GetUpsCost(ByVal strShipTypeCode As String, ByVal strZipCode As String, ByVal intWeight As Short) As String

        Dim objHttp As ServerXMLHTTP40 = New ServerXMLHTTP40Class

        On Error GoTo ErrorHandler

        Dim strUrl As String
        Dim strContent() As String
        Dim byteResult As Byte

        strUrl = "http://www.ups.com/using/services/rave/qcostcgi.cgi?accept_UPS_license_agreement=yes" & _
            "&10_action=3" & _
            "&13_product=" & strShipTypeCode & _
            "&14_origCountry=US" & _
            "&15_origPostal=75041" & _
            "&19_destPostal=" & strZipCode & _
            "&22_destCountry=US" & _
            "&23_weight=" & intWeight & _
            "&49_residential=1"

        With objHttp

            ' The four timeouts are in milliseconds, for resolve, connect, send and receive. A
            ' stall raises an error that jumps to ErrorHandler.
            .setTimeouts(5000, 5000, 5000, 10000)

            .open("GET", strUrl)

            .send()

            If .status >= 400 And .status <= 599 Then
                GetUpsCost = "Error: " & .statusText & " (-8)"
            Else
                ' The last character of the first field is the result digit. Codes 3 and 4 take
                ' the cost from field 10. Codes 5 and 6 read the message at the index equal to the
                ' code, so code 5 reads strContent(5).
                strContent = Split(.responseText, "%")
                byteResult = CByte(Right(strContent(0), 1))
                Select Case byteResult
                    Case 3
                        GetUpsCost = strContent(10)
                    Case 4
                        GetUpsCost = strContent(10)
                    Case 5
                        GetUpsCost = "Error: " & strContent(byteResult) & " (-5)"
                    Case 6
                        GetUpsCost = "Error: " & strContent(byteResult) & " (-6)"
                    Case Else
                        GetUpsCost = "Error: Invalid response: " & byteResult & " (-7)"
                End Select
            End If

        End With

        Exit Function


ErrorHandler:
        ' Any runtime error ends here with code -3, including a reply too short for
        ' strContent(10).
        GetUpsCost = "Error: " & Err.Description & " (-3)"

    End Function


End Class
