''' <summary>
''' The web-service client libraries, each calling its service on the started program.
''' </summary>
Module ServiceLibraryTests

    Public Sub TestRomanServiceConvertsBothWaysAndRejectsABadNumeral()
        Dim objRoman As New InteropTest.DelphiRomanArabic.IRomanservice
        ' Each proxy's Url is pointed at the local stub before any call, so the generated client
        ' talks to the started program rather than its default endpoint.
        objRoman.Url = "http://127.0.0.1/stubs/Roman.asmx"
        AreEqual("MCMLXXXVII", objRoman.IntToRoman(1987))
        AreEqual(1987, objRoman.RomanToInt("MCMLXXXVII"))
        Try
            ' A non-canonical numeral must raise a SOAP fault. If no fault comes, IsTrue(False,
            ' ...) fails the test, and its AssertFailed is not caught here because only
            ' SoapException is.
            objRoman.RomanToInt("IIII")
            IsTrue(False, "IIII was accepted")
        Catch ex As System.Web.Services.Protocols.SoapException
            IsTrue(ex.Message.Contains("Invalid Roman numeral: IIII"), ex.Message)
        End Try
    End Sub

    Public Sub TestTrafficProxiesReportEachHighway()
        Dim objTraffic As New InteropTest.net.xmethods.www.CATrafficService
        objTraffic.Url = "http://127.0.0.1/stubs/CATraffic.asmx"
        ' Several highways go in one comma-separated argument, and each answer line ends with a
        ' line feed, the last one included.
        AreEqual("Highway 80: Chains required from Kingvale to Truckee." & vbLf & "Highway 999: No information is available for this highway." & vbLf, objTraffic.getTraffic("80, 999"))
        Dim objTraffic2 As New InteropTest.CaliforniaTraffic.CATrafficService
        ' The second client class reuses the first one's address, so both proxies call the same
        ' service.
        objTraffic2.Url = objTraffic.Url
        IsTrue(objTraffic2.getTraffic("5").StartsWith("Highway 5: One lane closed"), "009")
    End Sub

    Public Sub TestChicagoTravelTimesFromLengthAndSpeed()
        Dim objTimes As New InteropTest.net.velrovik.websphere.ChicagoTravelTimesService
        objTimes.Url = "http://127.0.0.1/stubs/ChicagoTravelTimes.asmx"
        AreEqual("Dan Ryan,Edens,Eisenhower,Kennedy,Stevenson", objTimes.GetThoroughfares())
        AreEqual("Kennedy: 32 minutes for 17.6 miles" & vbLf, objTimes.GetTravelTimesByCriteria("kennedy"))
        ' Every travel-time line ends in a line feed, so splitting leaves an empty last piece;
        ' subtracting one counts five lines, one per thoroughfare listed above.
        AreEqual(5, Split(objTimes.GetTravelTimes(), vbLf).Length - 1)
    End Sub

    Public Sub TestAirportWeatherAnswersByStationAndRejectsAnUnknownOne()
        Dim objWeather As New InteropTest.com.capescience.www.AirportWeather
        objWeather.Url = "http://127.0.0.1/stubs/AirportWeather.asmx"
        AreEqual("27 F (-3 C)", objWeather.getTemperature("KORD"))
        AreEqual("KORD 32012KT 4SM OVC M03/M07 A3021", objWeather.getOb("KORD"))
        ' The station code is passed in lowercase, so the service has to answer it regardless of
        ' case.
        Dim objSummary As InteropTest.com.capescience.www.WeatherSummary = objWeather.getSummary("ksfo")
        AreEqual("San Francisco International, CA", objSummary.location)
        AreEqual("63%", objSummary.humidity)
        Try
            objWeather.getWind("XXXX")
            IsTrue(False, "XXXX was answered")
        Catch ex As System.Web.Services.Protocols.SoapException
            IsTrue(ex.Message.Contains("No observation for station XXXX"), ex.Message)
        End Try
    End Sub

    Public Sub TestSqlXmlTopProductsOfTheCategories()
        Dim objAlpha As New SqlXml3.localhost.Alpha
        objAlpha.Url = "http://127.0.0.1/stubs/SqlXmlAlpha.asmx"
        Dim intCount As Integer
        ' The first element of the returned array is cast to a DataSet, and intCount comes back
        ' from the call holding the row count, 25 here.
        Dim objTable As System.Data.DataTable = CType(objAlpha.GetTop25("AMPL", Nothing, Nothing, Nothing, Nothing, Nothing, intCount)(0), System.Data.DataSet).Tables(0)
        AreEqual(25, intCount)
        ' The expected first SKU has the highest NetPrice in the category, with ties broken by
        ' ItemID; Scalar returns only that first row.
        AreEqual(CStr(Scalar("IXVERA_Prod", "SELECT SKU FROM Products WHERE SKU LIKE 'AMPL%' ORDER BY NetPrice DESC, ItemID")), CStr(objTable.Rows(0)("SKU")))
        ' An unknown category yields an empty table rather than an error.
        AreEqual(0, CType(objAlpha.GetTop10("NONE", Nothing, Nothing, Nothing, Nothing, Nothing, intCount)(0), System.Data.DataSet).Tables(0).Rows.Count)
    End Sub

    Public Sub TestOrdersReportServiceAnswersTheSeedsOrders()
        ' Refresh with Nothing returns an object whose Item holds the DataSet, and its first row
        ' must be the CO row summed over the first three months.
        Dim objData As System.Data.DataSet = CType(New CROrdersCT.CROrdersWS.OrdersCTService().Refresh(Nothing).Item, System.Data.DataSet)
        Dim objFirst As System.Data.DataRow = objData.Tables(0).Rows(0)
        AreEqual("CO", objFirst("State"))
        ' Both sides go through CDec, so AreEqual compares two Decimals rather than a Decimal and
        ' another numeric type.
        AreEqual(CDec(SeedSum("State = 'CO'", "2001-01-01", "2001-04-01")), CDec(objFirst("Amount")))
    End Sub

    Public Sub TestDistributorRpcProxiesCheckStock()
        ' The three distributor proxies take the same CheckStock arguments, and the last one
        ' chooses between the XML reply and the semicolon text form.
        AreEqual("Error: GarveVan doesn't recognize SKU NONE", New CalvaZa.ws.miralix.www2.GarveVan().CheckStock("(local)", "GarveVan", "u", "p", "NONE", False))
        IsTrue(New CalvaZa.AlphaWSCom.AlphaDist().CheckStock("(local)", "AlphaDist", "u", "p", "DVDP-0005", True).Contains("<QuantityInStock>"), "006")
        IsTrue(New CalvaZa.ws.miralix.www1.BetaDist().CheckStock("(local)", "BetaDist", "u", "p", "SPKF-0010", False).EndsWith(";InStock=50"), "008")
    End Sub

    Public Sub TestRemoteDocumentProxyChecksStock()
        Dim strResult As String = New CalvaZaADO.AlphaWSADO.AlphaDist().CheckStock("MIRALIX-MS7", "AlphaDist", "u", "p", "SPKF-0010", False)
        ' The reply uses the semicolon text form, starting with the distributor, the SKU and a
        ' category equal to the SKU's four-letter prefix.
        IsTrue(strResult.StartsWith("AlphaDist CheckStock for SKU=SPKF-0010;Category=SPKF;"), strResult)
    End Sub

End Module
