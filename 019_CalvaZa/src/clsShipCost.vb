Friend Class clsShipCost

    ''' <summary>
    ''' Returns the price text on success, or otherwise a string starting with "Error:" and ending
    ''' with a negative code in parentheses. Callers tell the two apart by that prefix.
    ''' </summary>
    Public Function GetUpsCost(ByVal strShipTypeCode As String, ByVal strZipCode As String, ByVal intWeight As Short) As String

        Dim astrResult() As String
        Dim bytResult As Byte, strUrl As String
        Dim objHTTP As New MSXML2.ServerXMLHTTP40Class

        On Error GoTo InvalidRequestErr

        strUrl = "http://www.ups.com/using/services/rave/qcostcgi.cgi?accept_UPS_license_agreement=yes" & _
                      "&10_action=3&13_product=" & strShipTypeCode & "&14_origCountry=US&15_origPostal=75041" & _
                      "&19_destPostal=" & strZipCode & "&22_destCountry=US&23_weight=" & intWeight & "&49_residential=1"

        'Use the synchronous interface
        With objHTTP
            ' Timeouts are in milliseconds for resolve, connect, send and receive. A stalled
            ' request raises an error that jumps to InvalidRequestErr and returns -3.
            .setTimeouts(5000, 5000, 5000, 10000)
            .open("GET", strUrl)
            .send()
            ' HTTP 4xx and 5xx responses return -8 before the body is parsed.
            If .status >= 400 And .status <= 599 Then
                Return "Error: " & .statusText & " (-8)"
            End If

            'Parse the response
            astrResult = Split(.responseText, "%")
            ' The result code is the last character of the first %-separated field. A non-digit
            ' makes CByte fail, which lands in the -3 handler.
            bytResult = CByte(Right(astrResult(0), 1))
        End With

        Select Case bytResult
            Case 3                  'Success, no Error Code - no error
                ' A response with fewer than 11 fields raises an error here, which also ends in
                ' -3.
                GetUpsCost = astrResult(10)   'Returns monetary value only
            Case 4                  'Success, returns Error Code - perfectly acceptable result
                GetUpsCost = astrResult(10)   'Returns monetary value only
            Case 5                  'Invalid access license - should never happen!  Unrecoverable error.
                GetUpsCost = "Error: " & astrResult(5) & " (-5)"
            Case 6                  'Invalid document - problem with request or usage.  Unrecoverable error.
                GetUpsCost = "Error: " & astrResult(6) & " (-6)"
            Case Else               'Unknown condition - packet error, Server error, bad return value, etc.
                GetUpsCost = "Error: Invalid response: " & bytResult & " (-7)"
        End Select

        Exit Function

InvalidRequestErr:
        GetUpsCost = "Error: " & Err.Description & " (-3)"

    End Function

End Class
