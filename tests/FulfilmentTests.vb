''' <summary>
''' The steps of the order test forms (Verify Card, Check Stock, Issue Holds, Ship Order), driven
''' through the classes that the forms call, against the seed data of db/.
''' </summary>
Module FulfilmentTests

    Private Function VerifyOrHold(ByVal lngOrderID As Integer, ByVal astrCard() As String, ByVal curAmount As Decimal, ByVal blnHold As Boolean) As String
        Return New OmegaBank.clsOmegaBank().VerifyOrHold("(local)", "NetUser", "pwd", 151203, lngOrderID, astrCard(0), _
            astrCard(1), astrCard(2), astrCard(3), astrCard(4), curAmount, blnHold, False)
    End Function

    Public Sub TestVerifyCardGivesAVerifyCodeOrTheBanksDecline()
        Dim strResult As String = VerifyOrHold(7001, CardOf(1000000), 100D, False)
        IsTrue(strResult.StartsWith("7001 Verify Code: ") And strResult.EndsWith("(12)"), strResult)
        ' Customer 1000007's cards are canceled.
        Dim astrCanceled() As String = CardOf(1000007)
        AreEqual("7001 Declined: " & astrCanceled(0) & " " & astrCanceled(1) & " is canceled (19)", VerifyOrHold(7001, astrCanceled, 100D, False))
    End Sub

    Public Sub TestCheckStockFindsHouseStockAndStopsAtAnUnknownSKU()
        Dim astrItems(3, 3) As String
        astrItems(0, 0) = "AMPL-0001" : astrItems(0, 1) = "1"
        astrItems(1, 0) = "AMPL-0013" : astrItems(1, 1) = "1"    ' a house item out of stock
        astrItems(2, 0) = "NONE-0000" : astrItems(2, 1) = "1"    ' not in Products: the check stops
        AreEqual(-3S, New CalvaZa.clsFulfillOrder().CheckOrCommit("(local)", "ProdUser", "pwd", astrItems, False, False, False, False))
        AreEqual("Yes", astrItems(0, 2))
        AreEqual("No", astrItems(1, 2))
    End Sub

    Public Sub TestIssueHoldsHoldsTheAmountAndCommitsHouseStock()
        Dim strResult As String = VerifyOrHold(7002, CardOf(1000000), 250D, True)
        IsTrue(strResult.StartsWith("7002 Hold on $250.00 applied by TRID ") And strResult.EndsWith("(12)"), strResult)
        AreEqual(-250D, Scalar("OMB_Network", "SELECT Amount FROM Transactions WHERE TransactionTypeID = 31 AND Reference = 7002"))
        Dim astrItems(2, 3) As String
        astrItems(0, 0) = "CAMC-0002" : astrItems(0, 1) = "3"
        astrItems(1, 0) = "AMPL-0013" : astrItems(1, 1) = "1"    ' a house item out of stock is not committed
        Dim intCommitted As Integer = CInt(Scalar("IXVERA_Prod", "SELECT CommittedNow FROM Products WHERE SKU = 'CAMC-0002'"))
        Dim intOutOfStock As Integer = CInt(Scalar("IXVERA_Prod", "SELECT CommittedNow FROM Products WHERE SKU = 'AMPL-0013'"))
        AreEqual(2S, New CalvaZa.clsFulfillOrder().CheckOrCommit("(local)", "ProdUser", "pwd", astrItems, True, False, False, False))
        AreEqual(intCommitted + 3, CInt(Scalar("IXVERA_Prod", "SELECT CommittedNow FROM Products WHERE SKU = 'CAMC-0002'")))
        AreEqual(intOutOfStock, CInt(Scalar("IXVERA_Prod", "SELECT CommittedNow FROM Products WHERE SKU = 'AMPL-0013'")))
    End Sub

    ''' <summary>An order of customer 1000000, held for curHold and committed as Issue Holds leaves it.
    ''' Each line is "SKU Quantity Price DistID"; a house item has no DistID, and "-" marks an outsourced item no distributor has.</summary>
    Private Function HeldOrder(ByVal curHold As Decimal, ByRef lngHoldID As Integer, ByVal ParamArray astrLines() As String) As Integer
        Dim objAddOrder As Object = CalvaZaObject("clsAddOrder")
        Dim lngOrderID As Integer = objAddOrder.AddNewOrder("(local)", "CustUser", "pwd", 1000000, Now, Date.FromOADate(1), False, 1, 1, 11, False)
        For i As Integer = 0 To astrLines.Length - 1
            Dim astrLine() As String = (astrLines(i) & " ").Split(" "c)
            objAddOrder.AddLineItem("(local)", "CustUser", "pwd", lngOrderID, i + 1, CByte(astrLine(1)), astrLine(0), If(astrLine(3) = "", 0, 1), CDec(astrLine(2)), 0, 0, 0)
            ' Check Stock marks an outsourced item for its distributor, as CheckOrHoldStock does.
            If astrLine(3) <> "" And astrLine(3) <> "-" Then Scalar("IXVERA_Cust", "UPDATE LineItems SET OrderFrom = '" & astrLine(3) & "', StatusID = 22 WHERE ItemID = " & (i + 1) & " AND OrderID = " & lngOrderID)
        Next
        Dim strHold As String = VerifyOrHold(lngOrderID, CardOf(1000000), curHold, True)
        lngHoldID = CInt(Val(Mid(strHold, InStr(strHold, "TRID ") + 5)))
        CalvaZaObject("clsUpdateOrder").UpdateOrderStatus("(local)", "CustUser", "pwd", lngOrderID, 31, lngOrderID & " Committed", lngHoldID)
        Return lngOrderID
    End Function

    Private Function ShipItems(ByVal lngOrderID As Integer) As String
        Return New CalvaZa.clsFulfillOrder().ShipItems("(local)", "CustUser", "pwd", "(local)", "ProdUser", "pwd", _
            "(local)", "NetUser", "pwd", "", lngOrderID, CardOf(1000000)(1), False, False, False, False)
    End Function

    Public Sub TestShipOrderChargesTheHoldAndOrdersFromTheDistributor()
        ' The ship-to name holds characters that XML must escape.
        Scalar("IXVERA_Cust", "UPDATE ShipAddresses SET Name = 'Ann & <Bob> Adams' WHERE CustID = 1000000 AND ShipToID = 1")
        Dim intStock As Integer = CInt(Scalar("BetaDist", "SELECT Quantity FROM Products WHERE SKU = 'DVDP-0005'"))
        Dim lngHoldID As Integer
        Dim lngOrderID As Integer = HeldOrder(900D, lngHoldID, "CASD-0003 1 160.99", "DVDP-0005 2 234.99 BETA", "AMPL-0025 1 99.99 ALPH", "AMPL-0001 1 20.5")
        Dim strResult As String = ShipItems(lngOrderID)
        IsTrue(strResult.StartsWith("3 invoices  issued for $"), strResult)
        AreEqual(59, CInt(Scalar("IXVERA_Cust", "SELECT StatusID FROM Orders WHERE OrderID = " & lngOrderID)))
        AreEqual(3, CInt(Scalar("IXVERA_Cust", "SELECT COUNT(*) FROM Invoices WHERE OrderID = " & lngOrderID)))
        AreEqual(1, CInt(Scalar("OMB_Network", "SELECT COUNT(*) FROM Transactions WHERE TransactionTypeID = 32 AND RelatedTransactionID = " & lngHoldID)))
        AreEqual(intStock - 2, CInt(Scalar("BetaDist", "SELECT Quantity FROM Products WHERE SKU = 'DVDP-0005'")))
        ' Each invoice bills its own group's items, and each distributor's order lists only its own.
        AreEqual(0.5D * CInt(Scalar("IXVERA_Prod", "SELECT SUM(ShipWeight) FROM Products WHERE SKU IN ('CASD-0003', 'AMPL-0001')")), _
            CDec(Scalar("IXVERA_Cust", "SELECT ShippingCharge FROM Invoices WHERE InvoiceID = (SELECT MIN(InvoiceID) FROM Invoices WHERE OrderID = " & lngOrderID & ")")))
        Dim strInvoice As String = CStr(Scalar("IXVERA_Prod", "SELECT CustInvoice FROM PurchaseOrders WHERE DistID = 'BETA' AND ReferenceID = " & lngOrderID))
        IsTrue(strInvoice.Contains("DVDP-0005") And Not strInvoice.Contains("AMPL-0025") And strInvoice.Contains("Ann &amp; &lt;Bob&gt; Adams"), strInvoice)
        ' A distributor that refuses the order makes Ship Order fail.
        Scalar("BetaDist", "DELETE FROM Products WHERE SKU = 'SPKA-0020'")
        strResult = ShipItems(HeldOrder(300D, lngHoldID, "SPKA-0020 1 150 BETA"))
        IsTrue(strResult.StartsWith("Error: ") And strResult.Contains("has no record of SKU 'SPKA-0020'"), strResult)
        ' An outsourced item that no distributor has is backordered, and the rest ships.
        lngOrderID = HeldOrder(300D, lngHoldID, "CASD-0003 1 160.99", "SPKS-0035 1 99.99 -")
        strResult = ShipItems(lngOrderID)
        IsTrue(strResult.StartsWith("Invoice  issued for $") And strResult.EndsWith("card charged (partial shipment)"), strResult)
        AreEqual(0, CInt(Scalar("IXVERA_Prod", "SELECT COUNT(*) FROM PurchaseOrders WHERE ReferenceID = " & lngOrderID)))
        AreEqual(CShort(-1), CalvaZaObject("clsUpdateOrder").UpdateOrderStatus("localhost,1", "CustUser", "pwd", lngOrderID, 59, lngOrderID & " Shipped", 0))
    End Sub

End Module
