' Exposes two SOAP web methods that check card data against a SQL Server database and record
' holds, releases, debits and credits as rows in a Transactions table. VerifyOrHold takes its
' connection credentials and merchant ID from a SOAP header. It checks the card against its
' Authorize row and its unstatemented transactions, and can insert a negative hold row whose
' identity it returns as the TRID. ChargeOrCredit takes the same credentials as arguments, finds
' that hold by TRID, and inserts a release row and a debit or credit row inside one SQL
' transaction. Both methods run under On Error Resume Next, build a status string ending in a
' numeric code, and jump to a shared endSUB label that closes the reader and the connection.
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Xml.Serialization

Imports System.Data.SqlClient

<WebService(Namespace:="http://omegabank.com/webservices/", Description:="The OmegaBank Network is a (fictional) full-service credit and debit card transaction-processing facility for merchants accepting American Express, Discover, MasterCharge, and VISA cards. The OmegaBank Web service's VerifyOrHold method enables merchants to verify credit availability and place holds against available credit. The ChargeOrCredit method debits or credits the specified cardholder's account, and releases the credit hold based on its transaction ID.")> _
Public Class OmegaBank
    Inherits System.Web.Services.WebService
    
    ''' <summary>
    ''' Filled by the ASMX runtime from the incoming header named in each method's SoapHeader
    ''' attribute, and a new service instance serves each request. VerifyOrHold reads its
    ''' ServerName, UserName, Password and MerchantID. ChargeOrCredit never reads it.
    ''' </summary>
    Public hdrAuthent As Authenticate

#Region " Web Services Designer Generated Code "

    ''' <summary>
    ''' Designer-required constructor; it only sets up the components container.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.
        InitializeComponent()

        'Add your own initialization code after the InitializeComponent() call
        
    End Sub
    
    'Required by the Web Services Designer 
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Services Designer
    'It can be modified using the Web Services Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    'Required by the Web Services Designer
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        'CODEGEN: This procedure is required by the Web Services Designer
        'Do not modify it using the code editor.
        If disposing Then
            ' components is created only in InitializeComponent, so the Nothing check covers an
            ' instance whose setup did not finish.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    ''' <summary>
    ''' Required defaults to True here, so the SOAP runtime rejects a call without this header
    ''' before VerifyOrHold runs.
    ''' </summary>
    <SoapHeader("hdrAuthent")> _
    <WebMethod(Description:="<html><p>The VerifyOrHold method requires the following parameter values. OmegaBank provides you with the values for parameters with an asterisk (*) when you complete your service agreement.</p>[1] strServer: The name of the network server* (xsd:string) <br />[2] strUser: Your assigned login ID* (xsd:string) <br />[3] strPwd: Your assigned login password*  (xsd:string) <br />[4] lngMerchantID: Your merchant ID for the specified issuer (xsd:integer) <br />[5] lngRefNum: Your transaction reference, such as an order number (xsd:integer) <br />[6] strIssuer: AMEX, DISC, MAST, or VISA (xsd:string) <br />[7] strCardNumber: All 16 digits of the card number with no hyphens or spaces (xsd:string) <br />[8] strCardName: The cardholder's name as it appears on the card (xsd:string) <br />[9] strZipCode: The cardholders ZIP or ZIP+4 code (xsd:string) <br />[10] strExpDate: The card expiration date in MM-YY format (xsd:string) <br />[11] curTransactAmt: The amount to verify or hold, in ####.## format (xsd:decimal) <br />[12] blnApplyHold: False to verify, True to hold (xsd:boolean) <br />[13] blnUseWS: Always True (xsd:boolean) <br />[Verify Response] If credit availibility is greater than the transaction amount, the service returns the following string: <br />'407162 Verify Code: 705OMB53342 (12)'. The initial number is your lngRefNum value. <br />[Declined Response] If credit availibility is less than the transaction amount, the service returns the following string: <br />'407166 Declined: Insufficient credit available (14)'. Your merchant agreement describes other transaction declined responses. <br />[Hold Response] If credit availability is greater than the transaction amount, the service returns the following string: <br />'407168 Hold on $726.23 applied by TRID 5287716 (12)'. You use the transaction ID (TRID) when debiting the card for the hold amount or less. <br />Otherwise, the string returns a declined response.</html>")> _
    Public Function VerifyOrHold(ByVal lngRefNum As Integer, _
                                ByVal strIssuer As String, _
                                ByVal strCardNumber As String, _
                                ByVal strCardName As String, _
                                ByVal strZipCode As String, _
                                ByVal strExpDate As String, _
                                ByVal curTransactAmt As Decimal, _
                                ByVal blnApplyHold As Boolean, _
                               ByVal blnUseWS As Boolean) As String
                                                     
    Dim strSQL, strStatusMessage As String                           'SQL Strings
    Dim strConnection As String                               'SQL Connection String
    Dim strServerName, strUserName, strPassword, strNow As String       'SQL Connection Parameters
    Dim intMerchantID, intRowCount, intTransactID As Integer
    Dim dtExpDate As Date
    Dim curAvailable As Decimal
    Dim objDBCommand As SqlCommand
    ' Created before any work so the State check at endSUB always has an object to read, even when
    ' Open fails.
    Dim objDBConnect As New SqlConnection
    Dim objSQLData As SqlDataReader = Nothing
    
    ' From here on a failing statement is skipped rather than thrown. Err keeps the last error,
    ' and it is tested after Open, before the hold insert and at endSUB to turn it into a status
    ' message.
    On Error Resume Next
    strServerName = hdrAuthent.ServerName
    strUserName = hdrAuthent.UserName
    strPassword = hdrAuthent.Password
    intMerchantID = hdrAuthent.MerchantID

    'Build Connection string from SOAP headers
    strConnection = BuildConnectionString(strServerName, strUserName, strPassword)
    
    'Open connection
    objDBConnect.ConnectionString = strConnection
    objDBConnect.Open()
    
    ' A failed Open leaves the connection closed, so this message survives endSUB, which only
    ' overrides messages while the connection is open.
    If Err.Number <> 0 Then             'Handle SQL Connection Errors
      strStatusMessage = "ERROR: " & Err.Description & " (" & Err.Number & ")"
    Else
      'First verify account exists
      strSQL = "SELECT COUNT(MerchantID) FROM Merchants WHERE MerchantID = " & intMerchantID

      'Then get data from SQL Server
      'Instantiate SQL Command object
      objDBCommand = objDBConnect.CreateCommand
      With objDBCommand
        .CommandType = CommandType.Text        'Pass a SQL string
        .CommandText = strSQL
        'Get results
        If CInt(.ExecuteScalar) = 0 Then
          strStatusMessage = "Error: Merchant account " & intMerchantID & " not found."
          GoTo endSUB
        End If
        
        ' Columns are read below by ordinal, from 0 Canceled to 5 Available, so this select list
        ' and the Get calls must change together.
        strSQL = "SELECT Canceled, Issuer, CardName, ZipCode, ExpDate, Available FROM Authorize WHERE CardNumber = @CardNumber"
        .CommandText = strSQL
        ' The parameter stays on objDBCommand, so the later SUM and INSERT statements reuse
        ' @CardNumber without adding it again.
        .Parameters.AddWithValue("@CardNumber", strCardNumber)
        objSQLData = .ExecuteReader()   'Get the authorization record
      
      End With

      'Process the authorization record
      With objSQLData
        ' If no Authorize row exists for the card number, the call ends with code 0.
        If Not .Read() Then
          strStatusMessage = lngRefNum & " Error: " & strIssuer & " Card number " & strCardNumber & " not found (0)."
          GoTo endSUB
        End If
        ' MM-YY input becomes the first day of that month in the 2000s, so '05-27' gives
        ' DateSerial(2027, 5, 1); any other text goes through CDate. The stored ExpDate must equal
        ' this value exactly to pass the mismatch check below.
        dtExpDate = If(strExpDate Like "##-##", DateSerial(2000 + CInt(Right(strExpDate, 2)), CInt(Left(strExpDate, 2)), 1), CDate(strExpDate))
        ' Read before the decline checks because it is the base to which unstatemented transaction
        ' amounts are added below.
        curAvailable = .GetDecimal(5)
        ' Checks run in a fixed order and the first failure wins: canceled 19, issuer 18, name 17,
        ' ZIP 16, expiry mismatch 15, expired 13.
        If .GetBoolean(0) = True Then
          strStatusMessage = lngRefNum & " Declined: " & strIssuer & " " & strCardNumber & " is canceled (19)"
          GoTo endSUB
        End If
        If .GetString(1) <> strIssuer Then
          strStatusMessage = lngRefNum & " Declined: Issuer mismatch (18)"
          GoTo endSUB
        End If
        If .GetString(2) <> strCardName Then
          strStatusMessage = lngRefNum & " Declined: Cardholder name mismatch (17)"
          GoTo endSUB
        End If
        If .GetString(3) <> strZipCode Then
          strStatusMessage = lngRefNum & " Declined: Cardholder ZIP Code mismatch (16)"
          GoTo endSUB
        End If
        If .GetDateTime(4) <> dtExpDate Then
          strStatusMessage = lngRefNum & " Declined: Expiration date mismatch (15)"
          GoTo endSUB
        End If
        ' MM-YY input maps to day 1 of the month, so DateDiff is 0 or less from the first day of
        ' the expiry month onward, and the card is declined from then on.
        If DateDiff(DateInterval.Day, Today, dtExpDate) < 1 Then
          strStatusMessage = lngRefNum & " Declined: Card expired " & CStr(.GetDateTime(4)) & " (13)"
          GoTo endSUB
        End If
        
        ' The reader must be closed before objDBCommand runs again, because the built connection
        ' string does not enable multiple active result sets.
        .Close()
      End With

      ' Holds are stored as negative amounts and releases as positive ones, so adding this sum to
      ' Available nets out open holds. For example, Available 1000 with an open hold of -300
      ' leaves 700.
      strSQL = "SELECT SUM(Amount) FROM Transactions WHERE CardNumber = @CardNumber" & _
               " AND AppliedToStatement IS NULL"
      
      With objDBCommand
        .CommandText = strSQL
        'First determine available credit
        If Not IsDBNull(.ExecuteScalar) Then
          ' SUM returns NULL when the card has no unstatemented rows, and then Available is used
          ' unchanged.
          curAvailable = curAvailable + CDec(.ExecuteScalar)
        End If
        
        ' An amount equal to the available credit passes. With 700 available, a 726.23 request is
        ' declined with code 14.
        If curAvailable < curTransactAmt Then
          strStatusMessage = lngRefNum & " Declined: Insufficient credit available (14)"
          GoTo endSUB
        End If
        ' The verify code is two Rnd-based numbers, 0 to 999 and 0 to 99999, placed around 'OMB'.
        ' It is the final answer for verify-only calls and is overwritten when a hold is applied.
        strStatusMessage = lngRefNum & " Verify Code: " & Int(1000 * Rnd) & "OMB" & Int(100000 * Rnd) & " (12)"
        'If verification only, then return the status message
        If blnApplyHold = False Or Err.Number <> 0 Then
          GoTo endSUB
        End If

        ' Stored negative so that the hold lowers the SUM used above on later calls. The Format
        ' call below negates it back for display.
        curTransactAmt = -curTransactAmt
        'Prepare SQL to insert the hold transaction
        strNow = Now
        ' Type 31 marks a hold, and ChargeOrCredit accepts only a referenced transaction of this
        ' type.
        strSQL = "INSERT Transactions(MerchantID, Reference, CardNumber, TransactionDate, TransactionTypeID, " & _
                 "Amount) VALUES(" & intMerchantID & ", " & lngRefNum & ", @CardNumber" & _
                 ", '" & strNow & "', 31, " & curTransactAmt & ")"
        
        .CommandText = strSQL
        ' Any result other than exactly one inserted row reports code 99 instead of a TRID.
        intRowCount = .ExecuteNonQuery
        
        If intRowCount <> 1 Then
          strStatusMessage = lngRefNum & " Error: Unable to apply hold (99)"
          GoTo endSUB
        End If
        
        ' @@IDENTITY gives the last identity value created on this connection, here the hold row.
        ' That value is returned as the TRID, which ChargeOrCredit takes as lngRelTransactID.
        strSQL = "SELECT @@IDENTITY"            'Returns last record entered from the connection (use SCOPE_IDENTITY() to tag SCOPE)
        With objDBCommand
          .CommandText = strSQL
          intTransactID = CInt(.ExecuteScalar)

          ' Negating again restores the requested amount, so a stored -726.23 is shown as
          ' "$726.23".
          strStatusMessage = lngRefNum & " Hold on " & Format(-curTransactAmt, "$#,##0.00") & " applied by TRID " & intTransactID & " (12)"
        End With

      End With
    End If
    
' Every exit path arrives here, including the early GoTo jumps from inside the With blocks.
endSUB:
    ' An error raised while the connection was open overrides any message set so far, reporting
    ' code 99 with the error text.
    If Err.Number <> 0 And objDBConnect.State = ConnectionState.Open Then strStatusMessage = lngRefNum & " Error: " & Err.Description & " (99)"
    objSQLData.Close()
    objDBConnect.Close()
    VerifyOrHold = strStatusMessage
    
  End Function
  
  ''' <summary>
  ''' The header is optional here and is not read; the credentials and merchant ID come from the
  ''' method arguments instead.
  ''' </summary>
  <SoapHeader("hdrAuthent", Required:=False)> _
  <WebMethod(Description:="<html><p>The ChargeOrCredit method requires the following parameter values. OmegaBank provides you with the values for parameters with an asterisk (*) when you complete your service agreement.</p>[1] strServer: The name of the network server* (xsd:string) <br />[2] strUser: Your assigned login ID* (xsd:string) <br />[3] strPwd: Your assigned login password*  (xsd:string) <br />[4] lngMerchantID: Your merchant ID for the specified issuer (xsd:integer) <br />[5] lngRefNum: Your transaction reference, such as an order number (xsd:integer) <br />[6] strCardNumber: All 16 digits of the card number with no hyphens or spaces (xsd:string) <br />[7] lngRelTransactID: The TRID value returned by the hold transaction (xsd:integer) <br />[8] curTransactAmt: The amount to verify or hold, in ####.## format (xsd:decimal) <br />[9] blnReleaseHold: True to release the entire amount held; False otherwise (xsd:boolean) <br />[10] blnCredit: True to issue a credit for the transaction amount; False to debit card (xsd:boolean) <br />[11] blnUseWS: Always True (xsd:boolean) <br />[Debit Response] If the charge transaction succeeds, you receive the following string: <br />'407168 Debit -$686.88 applied by TRID 5287718 (61)'. <br />[Credit Response] If the credit transaction succeeds, you receive the following string: <br />'407168 Credit $686.88 applied by TRID 5287722 (71)'. <br />Otherwise, the string returns a declined response, as described in your merchant agreement.</html>")> _
  Public Function ChargeOrCredit(ByVal strServer As String, _
                           ByVal strUser As String, _
                           ByVal strPwd As String, _
                           ByVal lngMerchantID As Integer, _
                           ByVal lngRefNum As Integer, _
                           ByVal strCardNumber As String, _
                           ByVal lngRelTransactID As Integer, _
                           ByVal curTransactAmt As Decimal, _
                           ByVal blnReleaseHold As Boolean, _
                           ByVal blnCredit As Boolean, _
                           ByVal blnUseWS As Boolean) As String

    Dim strConnection, strSQL, strServerName As String
    Dim strUserName, strPassWord, strStatusMessage, strNow, strTransactionType As String
    Dim curTRAmt As Decimal
    Dim intRowCount, intTrans, intTransactID As Integer
    Dim objDBCommand As SqlCommand
    Dim objSQLConnect As New SqlConnection
    Dim objSQLData As SqlDataReader = Nothing
    Dim objTrans As SqlTransaction = Nothing

    ' Same error model as VerifyOrHold: failures are skipped, and Err is checked after Open, after
    ' reading the hold, at the second insert and at endSUB.
    On Error Resume Next

    'Build Connection string from the parameters
    strConnection = BuildConnectionString(strServer, strUser, strPwd)
    
    'Open connection
    objSQLConnect.ConnectionString = strConnection
    objSQLConnect.Open()
    
    If Err.Number <> 0 Then             'Handle SQL Connection Errors
      strStatusMessage = "ERROR: " & Err.Description & " (" & Err.Number & ")"
    Else
      'First verify account exists
      strSQL = "SELECT COUNT(MerchantID) FROM Merchants WHERE MerchantID = " & lngMerchantID

      'Then get data from SQL Server
      'Instantiate SQL Command object
      objDBCommand = objSQLConnect.CreateCommand
      With objDBCommand
        .CommandType = CommandType.Text        'Pass a SQL string
        .CommandText = strSQL
        'Get results
        If CInt(.ExecuteScalar) = 0 Then
          strStatusMessage = "Error: Merchant account " & lngMerchantID & " not found."
          GoTo endSUB
        End If
        ' Finds the referenced row only if it belongs to this card and merchant and no type-35
        ' full-release row points at it yet. A fully released hold therefore cannot be used again,
        ' while a partial release (type 34) leaves it usable.
        strSQL = "SELECT TransactionTypeID, Amount FROM Transactions WHERE TransactionID = " & lngRelTransactID & _
                 " AND CardNumber = @CardNumber AND MerchantID = @MerchantID AND NOT EXISTS (SELECT * FROM Transactions r WHERE r.RelatedTransactionID = Transactions.TransactionID AND r.TransactionTypeID = 35)"
        .CommandText = strSQL
        .Parameters.AddWithValue("@CardNumber", strCardNumber)
        .Parameters.AddWithValue("@MerchantID", lngMerchantID)
        objSQLData = .ExecuteReader()
        
      End With

      'Process the transaction record
      With objSQLData
        If .Read() Then
          ' TransactionTypeID is read as a Byte, so the column is expected to be a tinyint; only
          ' hold rows (31) go on to the inserts.
          If .GetByte(0) = 31 Then
            'Release Hold transaction found; now build the insert values for the two transactions
            strNow = Now
            ' A full release inserts the exact opposite of the stored hold, so a hold of -726.23
            ' yields +726.23 and cancels it in VerifyOrHold's SUM.
            If blnReleaseHold = True Then
              strTransactionType = "35"
              'Release transaction amount has to be same as original hold amount
              curTRAmt = -.GetDecimal(1)
            Else
              ' A partial release stores the given amount as a positive value, so 686.88 against a
              ' -726.23 hold leaves -39.35 still held.
              strTransactionType = "34"
              'Do a partial release of the hold
              curTRAmt = curTransactAmt
            End If
          Else
            strStatusMessage = lngRefNum & " Error: Status of reference transaction is not Apply Hold (99)"
            GoTo endSUB
          End If
        Else
          strStatusMessage = "Error: Related transaction " & lngRelTransactID & " not found."
          GoTo endSUB
        End If
        .Close()
      End With
      ' Any error while reading the hold aborts before the SQL transaction starts, so nothing is
      ' written.
      If Err.Number <> 0 Then GoTo endSUB

      'All data validated, we can now insert the records

      With objDBCommand
        ' Both inserts run in one SQL transaction so that a release row and its debit or credit
        ' row are stored together or not at all. The command is enlisted in that transaction
        ' because a SqlCommand on a connection with a pending transaction must carry it.
        objTrans = objSQLConnect.BeginTransaction()

      'First Insert the release hold transaction
      strSQL = "INSERT Transactions(MerchantID, Reference, CardNumber, TransactionDate, TransactionTypeID, " & _
               "Amount, RelatedTransactionID) VALUES(" & lngMerchantID & ", " & lngRefNum & ", @CardNumber" & _
               ", '" & strNow & "', " & strTransactionType & ", " & curTRAmt & ", " & lngRelTransactID & ")"

      'Make sure we use the same connection
      .Transaction = objTrans
      
      .CommandText = strSQL
      intTrans = .ExecuteNonQuery
      ' If the release row is not inserted, the transaction is rolled back and the charge insert
      ' is never reached.
      If intTrans <> 1 Then
        objTrans.Rollback()
        strStatusMessage = "Error: Unable to commit transaction " & lngRelTransactID & " not found."
      Else
        'Completed first insert, now set for the credit/debit transaction
        If Not blnCredit Then curTransactAmt = -curTransactAmt
        ' Debits are stored negative and credits positive, so a 686.88 debit becomes -686.88. Both
        ' use type 32 and point back to the hold through RelatedTransactionID.
        strSQL = "INSERT Transactions(MerchantID, Reference, CardNumber, TransactionDate, TransactionTypeID, " & _
                 "Amount, RelatedTransactionID) VALUES(" & lngMerchantID & ", " & lngRefNum & ", @CardNumber" & _
                 ", '" & strNow & "', 32" & ", " & curTransactAmt & ", " & lngRelTransactID & ")"
        .CommandText = strSQL
        intTrans = .ExecuteNonQuery
        ' Commit needs a one-row insert and no pending error, so an error skipped anywhere in this
        ' block also rolls back the release row.
        If intTrans = 1 And Err.Number = 0 Then
          objTrans.Commit()
        Else
          strStatusMessage = lngRefNum & " Error: Charge transaction didn't commit (99)"
          objTrans.Rollback()
          GoTo endSUB
        End If

        'Get Transaction ID
        strSQL = "SELECT @@IDENTITY"        'Returns last record entered from the connection (use SCOPE_IDENTITY() to tag SCOPE)
        ' The transaction is finished after Commit, so the command is detached from it before it
        ' runs again.
        objDBCommand.Transaction = Nothing
        .CommandText = strSQL
        ' @@IDENTITY returns the charge row's ID, because that row was the last insert on this
        ' connection.
        intTransactID = CInt(.ExecuteScalar)
        If intTransactID > 0 Then
          ' A debit is shown with a minus sign, such as -$686.88, because curTransactAmt was
          ' negated before the insert.
          strStatusMessage = lngRefNum & If(blnCredit, " Credit ", " Debit ") & Format(curTransactAmt, "$#,##0.00") & _
          " applied by TRID " & intTransactID & " (32)"
        Else
          strStatusMessage = lngRefNum & " Error: Unable to obtain Transaction ID (99)"
        End If
      End If

      End With
    End If

endSUB:
    ' As in VerifyOrHold, an error raised while the connection was open replaces the message with
    ' code 99 and the error text.
    If Err.Number <> 0 And objSQLConnect.State = ConnectionState.Open Then strStatusMessage = lngRefNum & " Error: " & Err.Description & " (99)"
    objSQLData.Close()
    objSQLConnect.Close()
    ChargeOrCredit = strStatusMessage

  End Function

  ''' <summary>
  ''' Used by both web methods; the catalog is fixed to OMB_Network, and only the server, login and
  ''' password vary.
  ''' </summary>
  Private Shared Function BuildConnectionString(ByVal strServer As String, _
                                                ByVal strUser As String, _
                                                ByVal strPwd As String) As String
    Dim objBuilder As New SqlConnectionStringBuilder()
    ' Appending an empty string turns Nothing into an empty value, so a missing header field or
    ' argument reaches the builder as an empty string rather than Nothing.
    objBuilder.DataSource = strServer & ""
    objBuilder.InitialCatalog = "OMB_Network"
    objBuilder.UserID = strUser & ""
    objBuilder.Password = strPwd & ""
    Return objBuilder.ConnectionString
  End Function

End Class
