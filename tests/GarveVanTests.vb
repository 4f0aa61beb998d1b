''' <summary>
''' Runs the distributor's PlaceOrder against its database and checks both the reply text and the
''' Products stock the call leaves behind. PurchaseOrder builds the order XML that PlaceOrder
''' parses. Stock reads a SKU's quantity back, so each stock assertion compares against a figure
''' read before any order runs. The orders in one test build on each other, because stock taken by
''' one call carries into the next, so their order matters.
''' </summary>
Module GarveVanTests

    ''' <summary>A purchase order as the distributors read it: each line is "SKU Quantity".</summary>
    Private Function PurchaseOrder(ByVal strPartialShipOK As String, ByVal ParamArray astrLines() As String) As String
        ' PartialShipOK is spliced in as given text, so callers pass "True" or "False" to choose
        ' whether PlaceOrder may ship part of an order.
        Dim strXML As String = "<PurchaseOrder><Header><PurchID>1</PurchID><OrderDate>12/24/2026 10:00</OrderDate><PartialShipOK>" & strPartialShipOK & "</PartialShipOK></Header><LineItems>"
        For Each strLine As String In astrLines
            ' Each line is split on its one space: the first part becomes SKU and the second
            ' becomes Quantity, unchecked, which lets a test feed in a quantity that is not a
            ' number.
            Dim astrParts() As String = strLine.Split(" "c)
            strXML &= "<Item><ItemID>1</ItemID><Quantity>" & astrParts(1) & "</Quantity><SKU>" & astrParts(0) & "</SKU><BrandID/><Model/><Description/><Cost/><Discount/><StatusID/></Item>"
        Next
        Return strXML & "</LineItems></PurchaseOrder>"
    End Function

    Private Function Stock(ByVal strSKU As String) As Integer
        Return CInt(Scalar("GarveVan", "SELECT Quantity FROM Products WHERE SKU = '" & strSKU & "'"))
    End Function

    Public Sub TestPlaceOrderRejectsAnOrderThatDoesNotParse()
        Dim strResult As String = New GarveVan.clsGarveVan().PlaceOrder("(local)", "GarveVan", "sa", "", "<PurchaseOrder>", True)
        IsTrue(strResult.StartsWith("Error: Parse error '"), strResult)
    End Sub

    Public Sub TestPlaceOrderShipsOrBackordersAndTakesStockOnlyForWhatShips()
        Dim objGarveVan As New GarveVan.clsGarveVan()
        Dim intStock As Integer = Stock("AMPL-0025")
        ' SPKS-0035 is known but out of stock: without partial shipping the order is canceled and keeps its stock.
        Dim strResult As String = objGarveVan.PlaceOrder("(local)", "GarveVan", "sa", "", PurchaseOrder("False", "AMPL-0025 2", "SPKS-0035 1"), False)
        ' The canceled order is followed by a stock check, which shows that nothing shipped for
        ' the line that could have filled.
        IsTrue(strResult.EndsWith(";Status=Canceled"), strResult)
        AreEqual(intStock, Stock("AMPL-0025"))
        strResult = objGarveVan.PlaceOrder("(local)", "GarveVan", "sa", "", PurchaseOrder("True", "AMPL-0025 2", "SPKS-0035 1"), False)
        IsTrue(strResult.EndsWith(";Status=PartialShipment"), strResult)
        ' With True as the last argument the reply comes back as XML with an OrderStatus element,
        ' instead of the semicolon-separated text that the False calls end with.
        strResult = objGarveVan.PlaceOrder("(local)", "GarveVan", "sa", "", PurchaseOrder("True", "AMPL-0025 2", "SPKS-0035 1"), True)
        IsTrue(strResult.Contains("<OrderStatus>Partial Shipment 1 (51)</OrderStatus>"), strResult)
        ' Each of the two partial-shipment orders takes 2 units of AMPL-0025 and the canceled
        ' order takes none, so stock drops by 4.
        AreEqual(intStock - 4, Stock("AMPL-0025"))
        ' Twelve lines all ship.
        Dim astrLines(11) As String
        For i As Integer = 0 To 11
            astrLines(i) = "AMPL-0025 1"
        Next
        strResult = objGarveVan.PlaceOrder("(local)", "GarveVan", "sa", "", PurchaseOrder("False", astrLines), False)
        IsTrue(strResult.EndsWith("Item=12;SKU=AMPL-0025;Shipped=1;Status=Complete"), strResult)
        ' Twelve lines of one unit each bring the total taken to 4 + 12 = 16.
        AreEqual(intStock - 16, Stock("AMPL-0025"))
        ' A quantity that is no number fails the order, and the lines before it keep their stock.
        strResult = objGarveVan.PlaceOrder("(local)", "GarveVan", "sa", "", PurchaseOrder("True", "AMPL-0025 1", "AMPL-0025 two"), False)
        IsTrue(strResult.StartsWith("Error: "), strResult)
        AreEqual(intStock - 16, Stock("AMPL-0025"))
    End Sub

End Module
