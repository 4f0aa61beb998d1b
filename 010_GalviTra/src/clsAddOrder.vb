' Inserts orders and line items into the customer database and reports each outcome as a number,
' not an exception. AddNewOrder and AddLineItem open a connection from the server and login
' arguments, pass it to AddNewOrderConn or AddLineItemConn, and close it. The ...Conn methods take
' an already open connection and an optional transaction, so one caller can add an order and its
' items as a single unit. Callers must check the sign of a result before using it as an order ID
' or a sales total.
Option Strict On
Imports System.Data.SqlClient

Friend Class clsAddOrder

    ''' <summary>
    ''' Creates Order record with default status IXVERA Cust (11)
    ''' </summary>
    ''' <returns>OrderID, -1 if error initializing SQL, -2 if insert error, -3 if retrieve error</returns>
    ''' <remarks>Returns OrderID (>0) or Negative error value</remarks>
    Public Function AddNewOrder(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, _
                                ByVal intCustID As Integer, ByVal datOrderDate As Date, ByVal datRequiredDate As Date, _
                                ByVal blnPartialShip As Boolean, ByVal bytCardID As Byte, ByVal bytShipToID As Byte, _
                                ByVal bytShipTypeID As Byte, ByVal blnSalesTax As Boolean) As Integer

        Dim cnnOrder As New SqlConnection
        Dim trnOrder As SqlTransaction = Nothing

        ' From here on, errors do not throw; each step must test Err.Number itself. A failed Open
        ' returns -1 before any insert is attempted.
        On Error Resume Next

        'Open database and begin transaction
        With cnnOrder
            .ConnectionString = "Data Source=" & strServer & ";Initial Catalog=IXVERA_Cust;UID=" & _
                                strUser & ";PWD=" & strPwd
            .Open()
            If Err.Number <> 0 Then Return -1
        End With

        ' No transaction is passed, so the insert commits on its own. The helper's code is
        ' returned unchanged, which means -1 can also come from an insert that affected no rows.
        AddNewOrder = AddNewOrderConn(cnnOrder, trnOrder, intCustID, datOrderDate, datRequiredDate, _
                    blnPartialShip, bytCardID, bytShipToID, bytShipTypeID, blnSalesTax)

        cnnOrder.Close()

    End Function

    ''' <summary>
    ''' Create Line Item record with default status IXVERA Cust (11)
    ''' </summary>
    ''' <returns>Sales Total if successful (non-negative), -3 if insert error</returns>
    Public Function AddLineItemConn(ByRef cnnItem As SqlClient.SqlConnection, _
                                    ByVal trnItem As SqlClient.SqlTransaction, _
                                    ByVal lngOrderID As Integer, _
                                    ByVal bytItemID As Byte, _
                                    ByVal bytQuan As Byte, _
                                    ByVal strSKU As String, _
                                    ByVal bytOutsourced As Byte, _
                                    ByVal curUnitPrice As Decimal, _
                                    ByVal sngDiscount As Single, _
                                    ByVal curAllowance As Decimal, _
                                    ByVal bytAllowType As Byte) As Decimal

        ' cnnItem must already be open. The command is bound to trnItem below only when one is
        ' supplied.
        Dim cmdItem As SqlCommand = cnnItem.CreateCommand

        On Error Resume Next

        Dim intRows As Integer
        Dim strSQL As String

        '*** insert new line item
        strSQL = "INSERT LineItems VALUES(" & lngOrderID & ", " & bytItemID & ", " & bytQuan & _
            ", @SKU, " & bytOutsourced & ", " & _
            "@UnitPrice, @Discount, @Allowance, " & _
            bytAllowType & ", 11, NULL, 0)"

        With cmdItem
            .CommandText = strSQL
            .CommandType = CommandType.Text
            ' A Nothing SKU is stored as an empty string rather than NULL.
            .Parameters.AddWithValue("@SKU", If(strSKU, ""))
            .Parameters.AddWithValue("@UnitPrice", curUnitPrice)
            .Parameters.AddWithValue("@Discount", sngDiscount)
            .Parameters.AddWithValue("@Allowance", curAllowance)
            If Not trnItem Is Nothing Then .Transaction = trnItem
            intRows = .ExecuteNonQuery
        End With
        If Err.Number <> 0 Then Return -3
        If intRows > 0 Then
            ' Discount and allowance are not applied to the returned total, so 3 units at 9.50
            ' return 28.50. An insert that affects no rows returns 0.
            Return curUnitPrice * bytQuan
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Standalone form of AddLineItemConn: it opens its own connection, inserts one item outside
    ''' any transaction, and closes the connection. It returns -1 if Open fails, and -2 if
    ''' Err.Number is still nonzero after the helper returns, replacing the helper's value.
    ''' </summary>
    Public Function AddLineItem(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, _
                                ByVal lngOrderID As Integer, ByVal bytItemID As Byte, ByVal bytQuan As Byte, _
                                ByVal strSKU As String, ByVal bytOutsourced As Byte, _
                                ByVal curUnitPrice As Decimal, ByVal sngDiscount As Single, _
                                ByVal curAllowance As Decimal, ByVal bytAllowType As Byte) As Decimal

        Dim cnnItem As New SqlClient.SqlConnection
        Dim trnItem As SqlTransaction = Nothing

        On Error Resume Next

        'Open database
        With cnnItem
            .ConnectionString = "Data Source=" & strServer & ";Initial Catalog=IXVERA_Cust;UID=" & _
                                strUser & ";PWD=" & strPwd
            .Open()
            If Err.Number <> 0 Then Return -1
        End With

        'Add Line Item
        AddLineItem = AddLineItemConn(cnnItem, trnItem, lngOrderID, bytItemID, bytQuan, strSKU, bytOutsourced, _
                                curUnitPrice, sngDiscount, curAllowance, bytAllowType)

        If Err.Number <> 0 Then AddLineItem = -2

        cnnItem.Close()

    End Function

    ''' <summary>
    ''' Inserts one Orders row on an open connection, inside trnOrder when that is not Nothing, then
    ''' reads back the new identity. Returns the ID, -2 if the insert raises an error, -1 if it
    ''' affects no rows, or -3 if the ID cannot be read.
    ''' </summary>
    Public Function AddNewOrderConn(ByRef cnnOrder As SqlConnection, _
                                    ByRef trnOrder As SqlTransaction, _
                                    ByVal intCustID As Integer, _
                                    ByVal datOrderDate As Date, _
                                    ByVal datRequiredDate As Date, _
                                    ByVal blnPartialShip As Boolean, _
                                    ByVal bytCardID As Byte, _
                                    ByVal bytShipToID As Byte, _
                                    ByVal bytShipTypeID As Byte, _
                                    ByVal blnSalesTax As Boolean) As Integer

        Dim cmdOrder As SqlCommand = cnnOrder.CreateCommand

        On Error Resume Next

        Dim intRows As Integer
        Dim strSQL As String
        Dim strPartial As String
        Dim strTax As String

        '*** insert order record
        If blnPartialShip = True Then strPartial = "1" Else strPartial = "0"
        If blnSalesTax = True Then strTax = "1" Else strTax = "0"

        ' Dates go in as parameters, whatever this machine's date format.
        strSQL = "INSERT Orders(CustID, OrderDate, RequiredShipDate, PartialShipOK, CardID, ShipToID, ShipTypeID, " & _
                "SalesTaxApplies, StatusID) VALUES(" & intCustID & ", @OrderDate , "

        ' Any required date in year 1899, such as #12/30/1899#, stores NULL. A default Date (year
        ' 1) is written as a real date.
        If Year(datRequiredDate) = 1899 Then
            strSQL = strSQL & "NULL"
        Else
            strSQL = strSQL & "@RequiredDate"
        End If

        strSQL = strSQL & ", " & strPartial & ", " & bytCardID & ", " & bytShipToID & ", " & bytShipTypeID & ", " & strTax & ", 11)"

        With cmdOrder
            .CommandText = strSQL
            .CommandType = CommandType.Text
            .Parameters.AddWithValue("@OrderDate", datOrderDate)
            .Parameters.AddWithValue("@RequiredDate", datRequiredDate)
            If Not trnOrder Is Nothing Then .Transaction = trnOrder
            intRows = .ExecuteNonQuery
        End With
        If Err.Number <> 0 Then Return -2

        'Get OrderID if record was successfully added
        If intRows > 0 Then

            ' @@identity returns the last identity value created on this connection, so it runs
            ' straight after the insert on the same command, which still carries the transaction.
            strSQL = "SELECT @@identity"

            With cmdOrder
                .CommandText = strSQL
                .CommandType = CommandType.Text
                ' CInt fails on a NULL or non-numeric result, and the check below turns that
                ' failure into -3.
                AddNewOrderConn = CInt(.ExecuteScalar)
            End With

            If Err.Number <> 0 Then Return -3

        Else

            Return -1

        End If


    End Function

End Class
