' Two SOAP web methods check and move card funds against SQL Server tables in the OMB_Network
' catalog, and each returns a single status string. VerifyCredit checks a card's details and
' available balance, and can record a negative hold row in Transactions. VerifyDebit takes the ID
' of such a hold and writes, in one database transaction, a release row and a charge or credit
' row. Both methods run under On Error Resume Next and use Err.Number to decide which steps still
' run. Each status string starts with the caller's reference number and ends with a numeric code
' in parentheses.
Option Strict On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient

Public Class CardTransactionService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Filled from the request's SOAP header by the SoapHeader attribute on VerifyCredit, which
    ''' takes its server, login, password and merchant ID from here.
    ''' </summary>
    Public Credentials As AuthHeader

#Region " Web Services Designer Generated Code "

    Private components As System.ComponentModel.IContainer

#End Region

#Region " Funds Availability "

    <WebMethod(), SoapHeader("Credentials")> _
    Public Function VerifyCredit(ByVal lngRefNum As Integer, ByVal strIssuer As String, ByVal strCardNumber As String, ByVal strCardName As String, ByVal strZipCode As String, ByVal strExpDate As String, ByVal curTransactAmt As Decimal, ByVal blnApplyHold As Boolean, ByVal blnUseWS As Boolean) As String

        ' Verifies the card's available credit and applies a hold for the amount if requested

        Dim cnnAuthorize As New SqlConnection
        Dim cmd As SqlCommand
        Dim dtExpDate As Date
        Dim curAvailBalance As Decimal
        Dim rdr As SqlDataReader = Nothing
        ' strStatusMessage starts as Nothing, so Len(strStatusMessage) = 0 means no check has
        ' failed yet.
        Dim strSQL, strStatusMessage As String
        Dim intTotalRows, intAuthTransID As Integer

        ' Failing statements are skipped and Err keeps the error, so later code tests Err.Number
        ' instead of catching exceptions.
        On Error Resume Next

        ' The merchant's network login comes in the SOAP header
        Dim strMerchServer As String = Me.Credentials.ServerName
        Dim strMerchUser As String = Me.Credentials.UserName
        Dim strMerchPwd As String = Me.Credentials.Password
        Dim lngMerchantID As Integer = Me.Credentials.MerchantID

        ' Open merchant database
        Dim csbMerchant As New SqlConnectionStringBuilder
        ' If(..., String.Empty) turns a missing header value into an empty string, so the builder
        ' is never given Nothing.
        csbMerchant.DataSource = If(strMerchServer, String.Empty)
        csbMerchant.InitialCatalog = "OMB_Network"
        csbMerchant.UserID = If(strMerchUser, String.Empty)
        csbMerchant.Password = If(strMerchPwd, String.Empty)
        cnnAuthorize.ConnectionString = csbMerchant.ConnectionString
        cnnAuthorize.Open()

        ' If Open failed, every query is skipped and only the connection error is returned.
        If Err.Number <> 0 Then
            ' Failed to connect to merchant database
            strStatusMessage = "ERROR: " & Err.Description & " (" & CStr(Err.Number) & ")"
        Else

            ' Verify merchant
            strSQL = "SELECT COUNT(MerchantID) FROM Merchants WHERE MerchantID = " & CStr(lngMerchantID)
            ' One command object serves every query below, so the @CardNumber parameter added
            ' later stays attached for the SUM and the INSERT that also use it.
            cmd = cnnAuthorize.CreateCommand
            With cmd
                .CommandType = CommandType.Text
                .CommandText = strSQL
                If CInt(.ExecuteScalar) = 0 Then
                    strStatusMessage = "Error: Merchant account " & lngMerchantID & " not found."
                Else

                    ' Read account
                    strSQL = "SELECT Canceled, Issuer, CardName, ZipCode, ExpDate, Available FROM Authorize WHERE CardNumber = @CardNumber"
                    With cmd
                        .Parameters.AddWithValue("@CardNumber", strCardNumber)
                        .CommandText = strSQL
                        ' The reader holds the connection, so it must be closed (the .Close after
                        ' the checks) before cmd runs any other statement.
                        rdr = .ExecuteReader
                    End With

                    With rdr
                        If .Read Then
                            ' Assign variables from the data row
                            dtExpDate = If(strExpDate Like "##-##", DateSerial(2000 + CInt(Right(strExpDate, 2)), CInt(Left(strExpDate, 2)), 1), CDate(strExpDate))

                            ' The base balance is read before the checks, and unapplied
                            ' transaction amounts are added to it later.
                            curAvailBalance = .GetDecimal(5)

                            ' Validate cardholder information

                            ' Account cancelation
                            Dim blnCanceled As Boolean = .GetBoolean(0)
                            ' The checks run in a fixed order (canceled, issuer, name, ZIP, stored
                            ' date, expiry), and only the first failing one sets the message.
                            If blnCanceled = True Then
                                strStatusMessage = lngRefNum & " Declined: " & strIssuer & " " & strCardNumber & " is canceled (19)"

                            ElseIf .GetString(1) <> strIssuer Then
                                ' Issuer
                                strStatusMessage = lngRefNum & " Declined: Issuer mismatch (18)"

                            ElseIf .GetString(2) <> strCardName Then
                                ' Cardholder name
                                strStatusMessage = lngRefNum & " Declined: Cardholder name mismatch (17)"

                            ElseIf .GetString(3) <> strZipCode Then
                                ' Cardholder ZIP Code
                                strStatusMessage = lngRefNum & " Declined: Cardholder ZIP Code mismatch (16)"

                            ' This is an exact match, so for "MM-YY" input the stored ExpDate must
                            ' be the first of that month.
                            ElseIf .GetDateTime(4) <> dtExpDate Then
                                ' Cardholder expiration date
                                strStatusMessage = lngRefNum & " Declined: Expiration date mismatch (15)"

                            ElseIf DateDiff(DateInterval.Day, Today, dtExpDate) < 1 Then
                                ' Card expired
                                strStatusMessage = lngRefNum & " Declined: Card expired " & _
                                CStr(.GetDateTime(4)) & " (13)"
                            End If

                        Else

                            ' Card not found
                            strStatusMessage = lngRefNum & " Error: " & strIssuer & " Card number " & strCardNumber & " not found (0)."

                        End If

                        .Close()
                    End With

                    ' The balance is checked only when the card was found and passed every check.
                    If Len(strStatusMessage) = 0 Then
                        ' No validation error

                        ' Aggregate holds
                        With cmd
                            ' Rows not yet applied to a statement include holds, which are stored
                            ' as negative amounts. For example, Available 500 plus SUM -120 gives
                            ' 380.
                            .CommandText = "SELECT SUM(Amount) FROM Transactions WHERE CardNumber = @CardNumber AND AppliedToStatement IS NULL"
                            ' If no rows match, SUM returns NULL and the balance stays as read.
                            If Not IsDBNull(.ExecuteScalar) Then
                                curAvailBalance = curAvailBalance + CDec(.ExecuteScalar)
                            End If
                        End With

                        ' Validate the amount
                        If curAvailBalance < curTransactAmt Then
                            ' With the example balance of 380, a request for 400 is declined here,
                            ' and one for 300 passes.
                            strStatusMessage = lngRefNum & " Declined: Insufficient credit available (14)"
                        Else

                            ' Everything is good: generate a verify code
                            strStatusMessage = lngRefNum & " Verify Code: " & CStr(Int(1000 * Rnd())) & "OMB" & CStr(Int(100000 * Rnd())) & " (12)"

                            ' Apply hold
                            If blnApplyHold And Err.Number = 0 Then
                                ' The hold is stored as a negative amount (75 becomes -75), so the
                                ' SUM query takes it off the available balance in later calls.
                                curTransactAmt = -curTransactAmt
                                ' CStr(Now) uses the server's date format, and the text goes into
                                ' the SQL as a quoted literal.
                                Dim strTransactDate As String = CStr(Now)

                                ' Insert entry into Transactions table
                                strSQL = "INSERT Transactions(MerchantID, Reference, CardNumber, TransactionDate, TransactionTypeID, Amount) VALUES(" & _
                                CStr(lngMerchantID) & ", " & CStr(lngRefNum) & ", " & _
                                "@CardNumber, '" & strTransactDate & "', 31, " & _
                                CStr(curTransactAmt) & ")"
                                With cmd
                                    .CommandText = strSQL
                                    ' ExecuteNonQuery returns the number of inserted rows, and the
                                    ' row ID is fetched only when it is 1.
                                    intTotalRows = .ExecuteNonQuery
                                End With

                                ' Get transaction ID
                                If intTotalRows = 1 Then
                                    ' Get the transaction ID
                                    strSQL = "SELECT @@IDENTITY"
                                    With cmd
                                        .CommandText = strSQL
                                        ' @@IDENTITY gives the last identity value made on this
                                        ' connection, which is the hold row just inserted.
                                        intAuthTransID = CInt(.ExecuteScalar)
                                        ' This replaces the verify-code message, so a caller that
                                        ' asks for a hold gets the TRID and the amount (shown
                                        ' positive, e.g. "$75.00") instead of the verify code.
                                        strStatusMessage = lngRefNum & " Hold on " & Format(-curTransactAmt, "$#,##0.00") & " applied by TRID " & CStr(intAuthTransID) & " (12)"
                                    End With
                                Else
                                    ' Failed to retrieve ID of entry into Transactions table
                                    strStatusMessage = lngRefNum & " Error: Unable to apply hold (99)"
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        End If

        ' Close the reader and the connection
        If Err.Number <> 0 And cnnAuthorize.State = ConnectionState.Open Then strStatusMessage = lngRefNum & " Error: " & Err.Description & " (99)"
        rdr.Close()
        cnnAuthorize.Close()

        ' Callers must parse the text to learn the outcome; the trailing number in parentheses
        ' tells success from decline or error.
        Return strStatusMessage

    End Function

    ' ********************************************************************************************************************************************
    ' ********************************************************************************************************************************************
    '                               END OF CREDIT CARD AUTHORIZATIONS
    ' ********************************************************************************************************************************************
    ' ********************************************************************************************************************************************

    <WebMethod()> _
    Public Function VerifyDebit(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngMerchantID As Integer, ByVal lngRefNum As Integer, ByVal strCardNumber As String, ByVal lngRelTransactID As Integer, ByVal curTransactAmt As Decimal, ByVal blnReleaseHold As Boolean, ByVal blnCredit As Boolean, ByVal blnUseWS As Boolean) As String

        ' Debits or credits the card against a hold and releases the hold

        Dim cnnAuthorize As New SqlConnection
        ' Unlike VerifyCredit, this method takes the server, login and merchant ID as parameters
        ' instead of from the SOAP header.
        Dim cmd As SqlCommand
        Dim curAmount As Decimal
        Dim rdr As SqlDataReader = Nothing
        Dim strSQL, strStatusMessage, strTransDate As String
        Dim intTotalRows As Integer
        Dim strTransactionType As String
        ' Set only when both inserts are attempted; the rollback and commit paths below use it.
        Dim trans As SqlTransaction = Nothing

        On Error Resume Next

        ' Open merchant database
        Dim csbMerchant As New SqlConnectionStringBuilder
        csbMerchant.DataSource = If(strServer, String.Empty)
        csbMerchant.InitialCatalog = "OMB_Network"
        csbMerchant.UserID = If(strUser, String.Empty)
        csbMerchant.Password = If(strPwd, String.Empty)
        cnnAuthorize.ConnectionString = csbMerchant.ConnectionString
        cnnAuthorize.Open()

        ' As in VerifyCredit, a failed Open skips all database work.
        If Err.Number <> 0 Then
            ' Failed to connect to merchant database
            strStatusMessage = "ERROR: " & Err.Description & " (" & CStr(Err.Number) & ")"
        Else

            ' Verify merchant
            strSQL = "SELECT COUNT(MerchantID) FROM Merchants WHERE MerchantID = " & CStr(lngMerchantID)
            cmd = cnnAuthorize.CreateCommand
            With cmd
                .CommandType = CommandType.Text
                .CommandText = strSQL
                If CInt(.ExecuteScalar) = 0 Then
                    strStatusMessage = "Error: Merchant account " & lngMerchantID & " not found."
                Else

                    ' Get hold amount
                    strSQL = "SELECT TransactionTypeID, Amount FROM Transactions WHERE TransactionID = " & CStr(lngRelTransactID) & _
                    " AND CardNumber = @CardNumber AND MerchantID = @MerchantID AND NOT EXISTS (SELECT * FROM Transactions r WHERE r.RelatedTransactionID = Transactions.TransactionID AND r.TransactionTypeID = 35)"
                    ' The NOT EXISTS clause drops a hold that already has a related type 35 row,
                    ' so a hold that was fully released cannot be used again. The hold must also
                    ' belong to the same card and merchant.
                    With cmd
                        .CommandText = strSQL
                        .Parameters.AddWithValue("@CardNumber", strCardNumber)
                        .Parameters.AddWithValue("@MerchantID", lngMerchantID)
                        rdr = .ExecuteReader
                    End With
                    With rdr
                        If .Read Then
                            ' TransactionTypeID is read with GetByte, and only type 31, the hold
                            ' type that VerifyCredit writes, is accepted.
                            If .GetByte(0) = 31 Then
                                strTransDate = CStr(Now)
                                If blnReleaseHold Then
                                    ' Release the whole hold
                                    strTransactionType = "35"
                                    ' The stored hold is negative, so negating it gives a positive
                                    ' release. For example, a hold of -75 is released with +75.
                                    curAmount = -.GetDecimal(1)
                                Else
                                    ' Release part of the hold
                                    strTransactionType = "34"
                                    ' For a partial release, the caller's amount is written as
                                    ' given with type 34, and the hold itself is left untouched.
                                    curAmount = curTransactAmt
                                End If

                            Else
                                ' The reference transaction is not a hold
                                strStatusMessage = lngRefNum & " Error: Status of reference transaction is not Apply Hold (99)"
                            End If

                        Else
                            ' Could not find hold transaction status
                            strStatusMessage = "Error: Related transaction " & CStr(lngRelTransactID) & " not found."
                        End If

                    End With

                    ' The reader is closed here only on this path; otherwise it stays open until
                    ' the final clean-up.
                    If Len(strStatusMessage) = 0 And Err.Number = 0 Then
                        rdr.Close()

                        ' Enable the transaction
                        With cmd
                            ' The release row and the charge row are written in one SQL
                            ' transaction, so either both are stored or neither is.
                            trans = cnnAuthorize.BeginTransaction

                            strSQL = "INSERT Transactions(MerchantID, Reference, CardNumber, TransactionDate, TransactionTypeID, Amount, RelatedTransactionID) VALUES(" & _
                            CStr(lngMerchantID) & ", " & CStr(lngRefNum) & ", " & _
                            "@CardNumber, '" & strTransDate & "', " & strTransactionType & ", " & _
                            CStr(curAmount) & ", " & CStr(lngRelTransactID) & ")"
                            ' The command must be enlisted in the open transaction before it can
                            ' run on this connection.
                            .Transaction = trans
                            .CommandText = strSQL
                            intTotalRows = .ExecuteNonQuery

                            ' Determine whether its commit or rollback
                            If intTotalRows <> 1 Then
                                ' Failed to insert charge into Transactions table
                                trans.Rollback()
                                ' A failed release insert rolls back and stops, and no charge row
                                ' is written.
                                strStatusMessage = "Error: Unable to commit transaction " & CStr(lngRelTransactID) & " not found."
                            Else

                                ' Update amount to decrease unless it is a credit
                                If Not blnCredit Then curTransactAmt = -curTransactAmt

                                ' The charge row uses type 32. A debit of 60 is stored as -60, and
                                ' a credit of 60 is stored as +60. With the full release of +75, a
                                ' hold of -75 then nets to -60 on the card.
                                strSQL = "INSERT Transactions(MerchantID, Reference, CardNumber, TransactionDate, TransactionTypeID, Amount, RelatedTransactionID) VALUES(" & _
                                CStr(lngMerchantID) & ", " & CStr(lngRefNum) & ", " & _
                                "@CardNumber, '" & strTransDate & "', 32, " & _
                                CStr(curTransactAmt) & ", " & CStr(lngRelTransactID) & ")"
                                .CommandText = strSQL
                                intTotalRows = .ExecuteNonQuery

                                ' The Err.Number test also catches a failed insert whose error was
                                ' skipped under On Error Resume Next.
                                If intTotalRows = 1 And Err.Number = 0 Then
                                    ' Ok
                                    trans.Commit()

                                    ' Get the transaction ID
                                    strSQL = "SELECT @@IDENTITY"
                                    Dim intDebitTransID As Integer
                                    ' The transaction has ended after Commit, so the command is
                                    ' detached from it before the next query.
                                    .Transaction = Nothing
                                    .CommandText = strSQL
                                    ' @@IDENTITY here returns the ID of the charge row, which was
                                    ' the last insert on this connection.
                                    intDebitTransID = CInt(.ExecuteScalar)

                                    ' A zero ID is reported as an error, even though the charge is
                                    ' already committed.
                                    If intDebitTransID > 0 Then
                                        ' Reference transaction 
                                        strStatusMessage = lngRefNum & If(blnCredit, " Credit ", " Debit ") & Format(curTransactAmt, "$#,##0.00") & " applied by TRID " & CStr(intDebitTransID) & " (32)"
                                    Else
                                        strStatusMessage = lngRefNum & " Error: Unable to obtain Transaction ID (99)"
                                    End If
                                Else
                                    ' Failed to insert charge into Transactions table
                                    strStatusMessage = lngRefNum & " Error: Charge transaction didn't commit (99)"
                                    ' Rolling back also removes the release row inserted earlier
                                    ' in the same transaction.
                                    trans.Rollback()
                                End If
                            End If

                        End With
                    End If
                End If
            End With
        End If

        ' While the connection is still open, any error that was skipped replaces whatever message
        ' was built.
        If Err.Number <> 0 And cnnAuthorize.State = ConnectionState.Open Then strStatusMessage = lngRefNum & " Error: " & Err.Description & " (99)"
        rdr.Close()
        cnnAuthorize.Close()

        ' As in VerifyCredit, the result is one string with the reference number first and a
        ' numeric code at the end.
        Return strStatusMessage

    End Function

#End Region

End Class
