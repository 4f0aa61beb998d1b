' Writes customer orders and their line items to SQL Server. Each insert has a wrapper that opens
' its own connection, calls a worker and closes the connection. The worker takes an open
' connection and an optional transaction, so a caller can group several inserts. Every method runs
' under On Error Resume Next and reports failure through negative return codes rather than
' exceptions. The order's identity value is what each line item insert takes as its order ID.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Friend Class clsAddOrder
	
	Public Function AddNewOrder(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal intCustID As Integer, ByVal datOrderDate As Date, ByVal datRequiredDate As Date, ByVal blnPartialShip As Boolean, ByVal bytCardID As Byte, ByVal bytShipToID As Byte, ByVal bytShipTypeID As Byte, ByVal blnSalesTax As Boolean) As Integer
		Dim cnnOrder As New System.Data.SqlClient.SqlConnection
		Dim trnOrder As System.Data.SqlClient.SqlTransaction = Nothing
		
		
		On Error Resume Next
		
		With cnnOrder
			.ConnectionString = "Data Source=" & strServer & ";Initial Catalog=IXVERA_Cust;UID=" & strUser & ";PWD=" & strPwd
			.Open()
		End With
		If Err.Number <> 0 Then
			AddNewOrder = -1
			Exit Function
		End If
		
		AddNewOrder = AddNewOrderConn(cnnOrder, trnOrder, intCustID, datOrderDate, datRequiredDate, blnPartialShip, bytCardID, bytShipToID, bytShipTypeID, blnSalesTax)
		cnnOrder.Close()
		
	End Function
	
	''' <summary>
	''' Returns the new OrderID on success, -2 if the insert raises an error, -1 if it adds no row,
	''' and -3 if reading the identity fails; this -1 looks the same as the wrapper's
	''' connection-failure -1.
	''' </summary>
	Public Function AddNewOrderConn(ByRef cnnOrder As System.Data.SqlClient.SqlConnection, ByRef trnOrder As SqlTransaction, ByVal intCustID As Integer, ByVal datOrderDate As Date, ByVal datRequiredDate As Date, ByVal blnPartialShip As Boolean, ByVal bytCardID As Byte, ByVal bytShipToID As Byte, ByVal bytShipTypeID As Byte, ByVal blnSalesTax As Boolean) As Integer
		Dim strQuery As String
		Dim cmd As SqlCommand = cnnOrder.CreateCommand()
		Dim intRecAdded As Integer
		
		'statusID is set to 11 = Awaiting Payment
		
		On Error Resume Next
		
		Dim strPartialShip As String
		If blnPartialShip = True Then
			strPartialShip = "1"
		Else
			strPartialShip = "0"
		End If
		
		Dim strSalesTax As String
		If blnSalesTax = True Then
			strSalesTax = "1"
		Else
			strSalesTax = "0"
		End If
		
		strQuery = "INSERT Orders(CustID, OrderDate, RequiredShipDate, PartialShipOK, " & "CardID, ShipToID, ShipTypeID, SalesTaxApplies, StatusID) " & "VALUES(" & intCustID & ", @OrderDate , "
		
		' A required date whose year is 1899 is written as SQL NULL; @RequiredDate is still added
		' below but then goes unused in the text.
		If Year(datRequiredDate) = 1899 Then
			strQuery = strQuery & "NULL"
		Else
			strQuery = strQuery & "@RequiredDate"
		End If
		
		strQuery = strQuery & ", " & strPartialShip & ", " & bytCardID & ", " & bytShipToID & ", " & bytShipTypeID & ", " & strSalesTax & ", 11)"
		
		
		With cmd
			.CommandText = strQuery
			.CommandType = System.Data.CommandType.Text
			.Parameters.AddWithValue("@OrderDate", datOrderDate)
			.Parameters.AddWithValue("@RequiredDate", datRequiredDate)
			' A connection with a pending transaction rejects commands not enlisted in it, so a
			' supplied transaction must be attached here.
			If trnOrder Is Nothing = False Then
				.Transaction = trnOrder
			End If
			intRecAdded = .ExecuteNonQuery
		End With
		
		If Err.Number <> 0 Then
			AddNewOrderConn = -2
			Exit Function
		End If
		
		' @@identity on the same connection gives the last identity value created in that session,
		' which is the Orders row just inserted unless a trigger inserted elsewhere.
		If intRecAdded > 0 Then
			strQuery = "SELECT @@identity"
			
			With cmd
				.CommandText = strQuery
				.CommandType = System.Data.CommandType.Text
				AddNewOrderConn = .ExecuteScalar
			End With
			
			If Err.Number <> 0 Then
				AddNewOrderConn = -3
				Exit Function
			End If
		Else
			AddNewOrderConn = -1
		End If
		
	End Function
	
	''' <summary>
	''' Returns the line total, -1 if the connection cannot be opened, or -2 if an error is still
	''' pending after the worker returns.
	''' </summary>
	Public Function AddLineItem(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, ByVal lngOrderID As Integer, ByVal bytItemID As Byte, ByVal bytQuan As Byte, ByVal strSKU As String, ByVal bytOutsourced As Byte, ByVal curUnitPrice As Decimal, ByVal sngDiscount As Single, ByVal curAllowance As Decimal, ByVal bytAllowType As Byte) As Decimal
		Dim cnnItem As New System.Data.SqlClient.SqlConnection
		Dim trnItem As System.Data.SqlClient.SqlTransaction = Nothing
		
		
		On Error Resume Next
		
		With cnnItem
			.ConnectionString = "Data Source=" & strServer & ";Initial Catalog=IXVERA_Cust;UID=" & strUser & ";PWD=" & strPwd
			.Open()
		End With
		If Err.Number <> 0 Then
			AddLineItem = -1
			Exit Function
		End If
		
		AddLineItem = AddLineItemConn(cnnItem, trnItem, lngOrderID, bytItemID, bytQuan, strSKU, bytOutsourced, curUnitPrice, sngDiscount, curAllowance, bytAllowType)
		If Err.Number <> 0 Then
			AddLineItem = -2
		End If
		
		cnnItem.Close()
		
	End Function
	
	''' <summary>
	''' Returns unit price times quantity when a row was added, 0 when none was, and -3 on an insert
	''' error; discount and allowance are stored but not applied to the returned figure.
	''' </summary>
	Public Function AddLineItemConn(ByRef cnnItem As System.Data.SqlClient.SqlConnection, ByVal trnItem As System.Data.SqlClient.SqlTransaction, ByVal lngOrderID As Integer, ByVal bytItemID As Byte, ByVal bytQuan As Byte, ByVal strSKU As String, ByVal bytOutsourced As Byte, ByVal curUnitPrice As Decimal, ByVal sngDiscount As Single, ByVal curAllowance As Decimal, ByVal bytAllowType As Byte) As Decimal
		Dim strInsert As String
		Dim cmd As SqlCommand = cnnItem.CreateCommand()
		Dim intRecAdded As Integer
		
		On Error Resume Next
		
		' No column list is given, so the values must follow the LineItems column order exactly;
		' the trailing constants supply 11, NULL and 0.
		strInsert = "INSERT LineItems VALUES(" & lngOrderID & ", " & bytItemID & ", " & bytQuan & _
		", @SKU, " & bytOutsourced & ", @UnitPrice, @Discount, " & _
		"@Allowance, " & bytAllowType & ", 11, NULL, 0)"
		
		With cmd
			.CommandText = strInsert
			.CommandType = System.Data.CommandType.Text
			' A Nothing SKU becomes an empty string, because a parameter whose value is Nothing is
			' treated as not supplied.
			.Parameters.AddWithValue("@SKU", If(strSKU, String.Empty))
			.Parameters.AddWithValue("@UnitPrice", curUnitPrice)
			.Parameters.AddWithValue("@Discount", sngDiscount)
			.Parameters.AddWithValue("@Allowance", curAllowance)
			If trnItem Is Nothing = False Then
				'if a connection and transaction were passed over for use
				.Transaction = trnItem
			End If
			intRecAdded = .ExecuteNonQuery
		End With
		
		If Err.Number <> 0 Then
			AddLineItemConn = -3
			Exit Function
		End If
		
		If intRecAdded > 0 Then
			' For example, a unit price of 12.50 and a quantity of 3 return 37.50.
			AddLineItemConn = curUnitPrice * bytQuan
		Else
			AddLineItemConn = 0
		End If
		
	End Function
End Class
