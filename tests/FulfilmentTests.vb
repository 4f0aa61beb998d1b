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
        Dim astrItems(1, 3) As String
        astrItems(0, 0) = "CAMC-0002" : astrItems(0, 1) = "3"
        Dim intCommitted As Integer = CInt(Scalar("IXVERA_Prod", "SELECT CommittedNow FROM Products WHERE SKU = 'CAMC-0002'"))
        AreEqual(1S, New CalvaZa.clsFulfillOrder().CheckOrCommit("(local)", "ProdUser", "pwd", astrItems, True, False, False, False))
        AreEqual(intCommitted + 3, CInt(Scalar("IXVERA_Prod", "SELECT CommittedNow FROM Products WHERE SKU = 'CAMC-0002'")))
    End Sub

    Public Sub TestShipOrderChargesTheHoldAndOrdersFromTheDistributor()
        Dim objAddOrder As Object = CalvaZaObject("clsAddOrder")
        Dim lngOrderID As Integer = objAddOrder.AddNewOrder("(local)", "CustUser", "pwd", 1000000, Now, Date.FromOADate(1), False, 1, 1, 11, False)
        objAddOrder.AddLineItem("(local)", "CustUser", "pwd", lngOrderID, 1, 1, "CASD-0003", 0, 160.99D, 0, 0, 0)
        objAddOrder.AddLineItem("(local)", "CustUser", "pwd", lngOrderID, 2, 2, "DVDP-0005", 1, 234.99D, 0, 0, 0)
        ' Check Stock marks the outsourced item for its distributor, as CheckOrHoldStock does.
        Scalar("IXVERA_Cust", "UPDATE LineItems SET OrderFrom = 'BETA', StatusID = 22 WHERE ItemID = 2 AND OrderID = " & lngOrderID)
        Dim astrCard() As String = CardOf(1000000)
        Dim strHold As String = VerifyOrHold(lngOrderID, astrCard, 700D, True)
        Dim lngHoldID As Integer = CInt(Val(Mid(strHold, InStr(strHold, "TRID ") + 5)))
        CalvaZaObject("clsUpdateOrder").UpdateOrderStatus("(local)", "CustUser", "pwd", lngOrderID, 31, lngOrderID & " Committed", lngHoldID)
        Dim intStock As Integer = CInt(Scalar("BetaDist", "SELECT Quantity FROM Products WHERE SKU = 'DVDP-0005'"))

        Dim strResult As String = New CalvaZa.clsFulfillOrder().ShipItems("(local)", "CustUser", "pwd", "(local)", "ProdUser", "pwd", _
            "(local)", "NetUser", "pwd", "", lngOrderID, astrCard(1), False, False, False, False)
        IsTrue(strResult.StartsWith("2 invoices  issued for $"), strResult)
        AreEqual(59, CInt(Scalar("IXVERA_Cust", "SELECT StatusID FROM Orders WHERE OrderID = " & lngOrderID)))
        AreEqual(2, CInt(Scalar("IXVERA_Cust", "SELECT COUNT(*) FROM Invoices WHERE OrderID = " & lngOrderID)))
        AreEqual(1, CInt(Scalar("OMB_Network", "SELECT COUNT(*) FROM Transactions WHERE TransactionTypeID = 32 AND RelatedTransactionID = " & lngHoldID)))
        AreEqual("BETA", Scalar("IXVERA_Prod", "SELECT DistID FROM PurchaseOrders WHERE ReferenceID = " & lngOrderID))
        AreEqual(intStock - 2, CInt(Scalar("BetaDist", "SELECT Quantity FROM Products WHERE SKU = 'DVDP-0005'")))
    End Sub

End Module
