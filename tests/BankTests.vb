' Checks the OmegaWS bank proxies against card rows read directly from IXVERA_Cust, and checks
' both the reply text and the rows that Scalar finds in OMB_Network. CardOf supplies the card
' fields and NewBank builds a proxy that carries the authentication header. Verify passes both to
' VerifyOrHold under order reference 8000, which starts every reply. Hold IDs are parsed from the
' reply text after "TRID " and handed to ChargeOrCredit. Within the charge test the calls must
' stay in their order, because a hold that has been charged once is expected to be gone for the
' next call.
Imports System.Data.SqlClient

''' <summary>
''' The bank's decisions (015 OmegaWS) on the cards of the OMB_Network seed, and the charge that
''' releases a hold.
''' </summary>
Module BankTests

    ' Issuer, number, name, ZIP and expiry text of a customer's first card, as the forms read them.
    Friend Function CardOf(ByVal lngCustID As Integer) As String()
        ' CardID = 1 picks the customer's first card. If a customer has no such row, rdr.Read
        ' returns False and the GetString calls that follow throw.
        Using cnn As New SqlConnection("Data Source=(local);Initial Catalog=IXVERA_Cust;UID=sa;PWD=")
            cnn.Open()
            Dim rdr As SqlDataReader = New SqlCommand("SELECT CardType, CardNumber, CardName, ZIPCode, ExpDate FROM CustCards INNER JOIN Customers " & _
                "ON CustCards.CustID = Customers.CustID WHERE CardID = 1 AND CustCards.CustID = " & lngCustID, cnn).ExecuteReader()
            rdr.Read()
            ' ExpDate goes through Item(4).ToString, so a date column comes back as date text in
            ' the current culture, which the MM-YY case parses again with CDate.
            Return New String() {rdr.GetString(0), rdr.GetString(1), rdr.GetString(2), rdr.GetString(3), rdr.Item(4).ToString()}
        End Using
    End Function

    ''' <summary>
    ''' A fresh proxy is built for every call, and its header carries server "(local)" and merchant
    ''' 151203, the same merchant that the ChargeOrCredit calls pass as an argument.
    ''' </summary>
    Private Function NewBank() As OmegaWS.OmegaBank
        NewBank = New OmegaWS.OmegaBank
        NewBank.hdrAuthent = New OmegaWS.Authenticate
        NewBank.hdrAuthent.ServerName = "(local)" : NewBank.hdrAuthent.MerchantID = 151203
    End Function

    ''' <summary>
    ''' The card array must keep CardOf's order (issuer, number, name, ZIP, expiry), because each
    ''' element goes to the matching argument of VerifyOrHold.
    ''' </summary>
    Private Function Verify(ByVal astrCard() As String, ByVal curAmount As Decimal, Optional ByVal blnHold As Boolean = False) As String
        Return NewBank().VerifyOrHold(8000, astrCard(0), astrCard(1), astrCard(2), astrCard(3), astrCard(4), curAmount, blnHold, True)
    End Function

    Public Sub TestBankDeclinesEachMismatchWithItsOwnCode()
        Dim astrCard() As String = CardOf(1000001)
        IsTrue(Verify(astrCard, 50D).EndsWith("(12)"), "good card")
        ' The expiry date as the service documents it, MM-YY.
        Dim astrMonthYear() As String = CType(astrCard.Clone(), String())
        ' The expiry is rewritten as month and year only, for example a stored 31 March 2027
        ' becomes "03-27", and the bank must still accept it with code 12.
        astrMonthYear(4) = Format(CDate(astrCard(4)), "MM-yy")
        IsTrue(Verify(astrMonthYear, 50D).EndsWith("(12)"), "good card, MM-YY expiry")
        ' Each case holds an index into the card array, a wrong value for that field and the exact
        ' reply expected: issuer 18, name 17, ZIP 16, expiry 15.
        For Each objCase As String() In New String()() { _
            New String() {"0", "VISA", "8000 Declined: Issuer mismatch (18)"}, _
            New String() {"2", "Someone Else", "8000 Declined: Cardholder name mismatch (17)"}, _
            New String() {"3", "99999", "8000 Declined: Cardholder ZIP Code mismatch (16)"}, _
            New String() {"4", CDate("2030-01-01").ToString(), "8000 Declined: Expiration date mismatch (15)"}}
            ' Each case gets its own copy of the good card, so only one field is wrong at a time.
            Dim astrWrong() As String = CType(astrCard.Clone(), String())
            astrWrong(CInt(objCase(0))) = objCase(1)
            AreEqual(objCase(2), Verify(astrWrong, 50D))
        Next
        ' 1000011's card has expired; 1000003 has little credit left.
        IsTrue(Verify(CardOf(1000011), 50D).EndsWith("(13)"), "expired card")
        AreEqual("8000 Declined: Insufficient credit available (14)", Verify(CardOf(1000003), 50D))
        ' From here the original array itself is changed. An unknown number gives an error reply
        ' that names the issuer and ends in (0) rather than a decline.
        astrCard(1) = "1234"
        AreEqual("8000 Error: " & astrCard(0) & " Card number 1234 not found (0).", Verify(astrCard, 50D))
    End Sub

    Public Sub TestChargeReleasesTheHoldAndDebitsTheCard()
        Dim astrCard() As String = CardOf(1000004)
        Dim strHold As String = Verify(astrCard, 300D, True)
        ' The hold ID is read from the reply. InStr gives the 1-based position of "TRID ", +5
        ' skips those five characters, and Val reads the number that starts there, so "… applied
        ' by TRID 4521 (12)" gives 4521.
        Dim lngHoldID As Integer = CInt(Val(Mid(strHold, InStr(strHold, "TRID ") + 5)))
        ' This charges 280 against the 300 hold. The tenth argument is False here and True in the
        ' credit call further down, and the replies show that it chooses between a debit and a
        ' credit.
        Dim strDebit As String = NewBank().ChargeOrCredit("(local)", "u", "p", 151203, 8000, astrCard(1), lngHoldID, 280D, True, False, True)
        IsTrue(strDebit.StartsWith("8000 Debit -$280.00 applied by TRID "), strDebit)
        ' The type-35 row tied to the hold records the whole 300 held, not the 280 charged, while
        ' the type-32 row records the charge as -280.
        AreEqual(300D, Scalar("OMB_Network", "SELECT Amount FROM Transactions WHERE TransactionTypeID = 35 AND RelatedTransactionID = " & lngHoldID))
        AreEqual(-280D, Scalar("OMB_Network", "SELECT Amount FROM Transactions WHERE TransactionTypeID = 32 AND RelatedTransactionID = " & lngHoldID))
        ' The debit is not a hold, so nothing can be charged against it.
        Dim lngDebitID As Integer = CInt(Val(Mid(strDebit, InStr(strDebit, "TRID ") + 5)))
        AreEqual("8000 Error: Status of reference transaction is not Apply Hold (99)", _
            NewBank().ChargeOrCredit("(local)", "u", "p", 151203, 8000, astrCard(1), lngDebitID, 10D, True, False, True))
        ' A released hold and another card's hold are not charged; a credit is credited.
        AreEqual("Error: Related transaction " & lngHoldID & " not found.", _
            NewBank().ChargeOrCredit("(local)", "u", "p", 151203, 8000, astrCard(1), lngHoldID, 10D, True, False, True))
        ' A new 100 hold is placed on the same card. Charging it under customer 1000001's card
        ' number gives "not found", so the lookup goes by card number as well as by hold ID.
        strHold = Verify(astrCard, 100D, True)
        lngHoldID = CInt(Val(Mid(strHold, InStr(strHold, "TRID ") + 5)))
        AreEqual("Error: Related transaction " & lngHoldID & " not found.", _
            NewBank().ChargeOrCredit("(local)", "u", "p", 151203, 8000, CardOf(1000001)(1), lngHoldID, 10D, True, False, True))
        ' Against the same hold, with the tenth argument True, the 60 is credited and is stored as
        ' a positive 60.
        strDebit = NewBank().ChargeOrCredit("(local)", "u", "p", 151203, 8000, astrCard(1), lngHoldID, 60D, True, True, True)
        IsTrue(strDebit.StartsWith("8000 Credit $60.00 applied by TRID "), strDebit)
        AreEqual(60D, Scalar("OMB_Network", "SELECT Amount FROM Transactions WHERE TransactionTypeID = 32 AND RelatedTransactionID = " & lngHoldID))
    End Sub

    ''' <summary>
    ''' CardTransactionService takes its server and merchant through the Credentials property
    ''' instead of hdrAuthent, and it uses reference 8100 so that its rows can be found separately
    ''' from the 8000 ones.
    ''' </summary>
    Public Sub TestCardServiceHoldsWithItsCredentialsHeader()
        Dim astrCard() As String = CardOf(1000005)
        Dim objService As New OmegaWS.CardTransactionService
        objService.Credentials = New OmegaWS.AuthHeader
        objService.Credentials.ServerName = "(local)" : objService.Credentials.MerchantID = 151203
        Dim strHold As String = objService.VerifyCredit(8100, astrCard(0), astrCard(1), astrCard(2), astrCard(3), astrCard(4), 40D, True, True)
        IsTrue(strHold.StartsWith("8100 Hold on $40.00 applied by TRID "), strHold)
        Dim strDebit As String = objService.VerifyDebit("(local)", "u", "p", 151203, 8100, astrCard(1), CInt(Val(Mid(strHold, InStr(strHold, "TRID ") + 5))), 40D, True, False, True)
        IsTrue(strDebit.StartsWith("8100 Debit -$40.00 applied by TRID "), strDebit)
        ' The type-35 row is looked up by Reference 8100 and must match the full 40 that was
        ' debited.
        AreEqual(40D, Scalar("OMB_Network", "SELECT Amount FROM Transactions WHERE TransactionTypeID = 35 AND Reference = 8100"))
    End Sub

End Module
