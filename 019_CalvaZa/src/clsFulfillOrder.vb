Imports System.Web
Imports ADODB
Imports MSXML2

Public Class clsFulfillOrder
   Inherits System.Web.UI.Page

   ''' <summary>
   ''' Returns the number of line items checked, or -1 when the connection or a query fails, -3 when
   ''' a SKU has no Products row, and -4 when a commit update does not touch exactly one row. Column
   ''' 2 of each row receives "Yes", "No" or a distributor code, and column 3 the ship weight of
   ''' house items, so the array needs at least four columns.
   ''' </summary>
   Function CheckOrCommit(ByVal strServer As String, ByVal strUser As String, _
      ByVal strPwd As String, ByRef astrLineItems(,) As String, _
      ByVal blnCommit As Boolean, ByVal blnUseWS As Boolean, _
      ByVal blnUseMiraLix As Boolean, ByVal blnUseADODB As Boolean) As Short
      ' Checks inventory on this site (or at distributor) and optionally commits the items.
      ' Arguments:
      '    strServer - name of sever (Web server or production server, depending on blnUseWS)
      '    strUser, strPwd - credentials for logging into database
      '    astrLineItems - array of line items; format is (x, 0) = SKU,
      '          (x, 1) = quantity
      '    blnCommit - if True, commit the items on hand
      '    blnUseWS - if True, use XML Web services
      '    blnUseMiraLix - if True, use the MiraLix Consumer Electronics Web servers;
      '          otherwise, use the .NET remoting server at MiraLix-NET
      '    blnUseADODB - if True, use ADO for operations that involve selection and then an
      '          update.
      Dim lngRowsAffected, lngInStock As Integer
      Dim strSQL, strItemSQL, strCnn As String
      Dim rstItem As SqlClient.SqlDataReader
      Dim cnnIXVERA As New SqlClient.SqlConnection
      Dim cmdIXVERA As SqlClient.SqlCommand
      Dim i As Byte
      Dim trnCommit As SqlClient.SqlTransaction = Nothing

      ' Errors do not raise here. Each step tests Err.Number, and Err keeps its value until
      ' cleared, so a failure is seen by the next check.
      On Error Resume Next

      strCnn = "Data Source=" & strServer & _
         ";Initial Catalog=IXVERA_Prod;UID=" & strUser & ";PWD=" & strPwd
      cnnIXVERA.ConnectionString = strCnn
      cnnIXVERA.Open()
      If Err.Number <> 0 Then
         CheckOrCommit = -1
      End If

      strSQL = "SELECT NetPrice, ShipWeight, Outsourced, " & _
         "BeginningInventory, ReceivedInPeriod, ShippedInPeriod, " & _
         "CommittedNow FROM Products WHERE SKU = "
      With cnnIXVERA
         cmdIXVERA = .CreateCommand
         If blnCommit Then
            trnCommit = .BeginTransaction()
         End If
         For i = 0 To UBound(astrLineItems) - 1
            strItemSQL = strSQL & SqlText(astrLineItems(i, 0))
            With cmdIXVERA
               .CommandType = CommandType.Text
               .CommandText = strItemSQL
               If blnCommit Then
                  .Transaction = trnCommit
               End If
               rstItem = .ExecuteReader()
            End With
            If Err.Number <> 0 Then
               CheckOrCommit = -1
               GoTo Cleanup
            End If
            With rstItem
               If .Read() Then
                  ' Get the number in stock
                  If .GetBoolean(2) Then
                     ' Outsourced item
                     astrLineItems(i, 2) = GetDistInventory(strServer, _
                        strUser, strPwd, astrLineItems(i, 0), _
                        CType(astrLineItems(i, 1), Byte), blnUseWS, _
                        blnUseMiraLix, blnUseADODB)
                  Else
                     ' House item
                     lngInStock = .GetInt16(3) + .GetInt16(4) - _
                        .GetInt16(5) - .GetInt16(6)
                     ' The requested quantity is converted to Byte, so it must be a whole number
                     ' from 0 to 255.
                     If lngInStock >= CType(astrLineItems(i, 1), Byte) Then
                        astrLineItems(i, 2) = "Yes"
                     Else
                        astrLineItems(i, 2) = "No"
                     End If
                     astrLineItems(i, 3) = rstItem(1).ToString()
                     If blnCommit And astrLineItems(i, 2) = "Yes" Then
                        ' Commit the item
                        .Close()
                        strItemSQL = "UPDATE Products SET CommittedNow = " & _
                           "CommittedNow + " & SqlText(astrLineItems(i, 1)) & _
                           "WHERE SKU = " & SqlText(astrLineItems(i, 0))
                        With cmdIXVERA
                           .CommandText = strItemSQL
                           lngRowsAffected = .ExecuteNonQuery()
                        End With
                        ' Exactly one Products row must change. Zero or several rows roll back
                        ' every commit made earlier in this call.
                        If Err.Number <> 0 Or lngRowsAffected <> 1 Then
                           trnCommit.Rollback()
                           CheckOrCommit = -4
                           GoTo Cleanup
                        End If
                     End If
                  End If
               Else
                  ' A missing SKU also rolls back the commits already made for earlier rows.
                  CheckOrCommit = -3
                  If blnCommit Then
                     trnCommit.Rollback()
                  End If
                  GoTo Cleanup
               End If
               .Close()
            End With
         Next
         If blnCommit Then
            ' Commits are kept only after every row has been checked, so a committing call
            ' reserves either all house items or none of them.
            trnCommit.Commit()
         End If
      End With
      ' After the loop i is one past the last row read, which equals the count of rows checked.
      CheckOrCommit = CType(i, Short)

Cleanup:
      cnnIXVERA.Close()
      rstItem.Close()
   End Function

   Private Function GetDistInventory(ByVal strProdServer As String, ByVal strProdUser As String, _
         ByVal strProdPwd As String, ByVal strSKU As String, ByVal bytQuan As Byte, ByVal blnUseWS As Boolean, _
         ByVal blnUseMiralix As Boolean, ByVal blnUseADODB As Boolean) As String
      ' Checks inventory at all distributors of SKU and returns the name of a
      ' distributor that has the item in stock. Otherwise, returns "No".
      ' Arguments:
      '    strProdServer - Production server address
      '    strProdUser - name of user for IXVERA_Prod connection
      '    strProdPwd - password for IXVERA_Prod connection
      '    strSKU - SKU of item
      '    bytQuan - quantity of product
      '    blnUseWS - True to use XML Web services, False for .NET remoting
      '    blnUseMiralix - True to use MiraLix Consumer Electronics Web Services,
      '          False for AlphaDist, Beta and Gamma Distributors Web Services.
      ' Return value
      '    "No" if no one has inventory
      '    strDistID othewise

      ' Array to hold inventory levels at each distributor:
      '    First column - inventory quantity
      '    Second column - code of distributor
      '    Third column - response from WebService
      Dim strSKUs(3, 2) As String
      Dim i, x As Byte
      Dim cnnProd As New SqlClient.SqlConnection
      Dim doc As New DOMDocument40
      Dim dtbBrand As New DataTable("Brand")
      Dim strError, strStock, strBrandID As String
      Dim nodeAvail As IXMLDOMNodeList
      Dim nodeQty As IXMLDOMNode
      Dim objBeta, objAlpha, objGamma As Object
      Dim AlphaProxy As New GarveVan.clsGarveVan
      Dim BetaProxy As New GarveVan.clsGarveVan
      Dim GammaProxy As New GarveVan.clsGarveVan
      Dim MiralixRemAlpha As New AlphaWSRem.AlphaDist
      Dim MiralixADOAlpha As New AlphaWSADO.AlphaDist
      Dim MiralixRemBeta As New BetaWSRem.BetaDist
      Dim MiralixADOBeta As New BetaWSADO.BetaDist
      Dim MiralixRemGamma As New GammaWSRem.GarveVan
      Dim MiralixADOGamma As New GammaWSADO.GarveVan
      Dim cmdProd As SqlClient.SqlCommand
      Dim dapDist As SqlClient.SqlDataAdapter
      Dim rcnDist As DataRowCollection
      Dim rstDist As SqlClient.SqlDataReader = Nothing
      Dim rstTemp As SqlClient.SqlDataReader = Nothing

      On Error Resume Next

      If Trace.IsEnabled Then
         strError = "* Begin Distributor Inventory Check - " & bytQuan & _
            " ea. SKU " & strSKU
         Trace.Write(strError)
      End If

      ' The proxies are held in Object variables, so CheckStock is bound late. Each proxy class
      ' must expose CheckStock with the same six arguments; a mismatch shows up only as a run-time
      ' error under On Error Resume Next.
      If blnUseWS Then
         If blnUseMiralix Then
            objAlpha = MiralixRemAlpha
            objBeta = MiralixRemBeta
            objGamma = MiralixRemGamma
         Else
            objAlpha = MiralixADOAlpha
            objBeta = MiralixADOBeta
            objGamma = MiralixADOGamma
         End If
      Else
         objAlpha = AlphaProxy
         objBeta = BetaProxy
         objGamma = GammaProxy
      End If

      strError = "Data Source=" & strProdServer & ";Initial " & _
         "Catalog=IXVERA_Prod;UID=" & strProdUser & ";PWD=" & strProdPwd
      cnnProd.ConnectionString = strError
      cnnProd.Open()
      If Err.Number = 0 Then
         ' Get the BrandID for the SKU
         strError = "SELECT BrandID, Cost FROM Products WHERE SKU = " & SqlText(strSKU)
         cmdProd = cnnProd.CreateCommand
         With cmdProd
            .CommandType = CommandType.Text
            .CommandText = strError
            rstTemp = .ExecuteReader()
         End With
         If rstTemp.Read Then
            ' We got the BrandID, so get the distributors of the brand.
            strError = "SELECT DistID FROM BrandDistributor WHERE BrandID = " & SqlText(rstTemp.GetString(0))
            strBrandID = rstTemp.GetString(0)
            ' Close the data reader
            rstTemp.Close()
            ' Fill the table of distributors
            dapDist = New SqlClient.SqlDataAdapter(strError, cnnProd)
            ' Fill runs on cnnProd, which cannot run a command while a data reader is open on it.
            ' That is why rstTemp is closed above.
            dapDist.Fill(dtbBrand)
            'Check whether the dataadapter returned a value.
            rcnDist = dtbBrand.Rows
            If rcnDist.Count > 0 Then
               'yes, we got the distributors
               For x = 0 To rcnDist.Count - 1
                  'next, we need to get the distributor's ServerName, Db name, credentials and which service to use.
                  strError = "SELECT DistID, InventoryWS, ServerName, [Database], UserName, " & _
                     "Password, InventoryWS FROM Distributors WHERE DistID = " & _
                     SqlText(rcnDist(x)(0).ToString())
                  cmdProd.CommandText = strError
                  rstDist = cmdProd.ExecuteReader()
                  With rstDist
                     ' i advances before Read, so a distributor with no Distributors row still
                     ' takes a slot, marked "NONE". strSKUs rows 1 to 3 hold at most three
                     ' distributors, and row 0 stays empty.
                     i = i + 1
                     If .Read() Then
                        strSKUs(i, 1) = .GetString(0)
                        ' Only the codes "ALPH", "BETA" and "GAMM" are queried. Any other code
                        ' leaves the response empty, which later reads as zero stock.
                        Select Case .GetString(0)
                           Case "ALPH"
                              strSKUs(i, 2) = objAlpha.CheckStock(.GetString(2), .GetString(3), .GetString(4), .GetString(5), strSKU, blnUseWS)
                           Case "BETA"
                              strSKUs(i, 2) = objBeta.CheckStock(.GetString(2), .GetString(3), .GetString(4), .GetString(5), strSKU, blnUseWS)
                           Case "GAMM"
                              strSKUs(i, 2) = objGamma.CheckStock(.GetString(2), .GetString(3), .GetString(4), .GetString(5), strSKU, blnUseWS)
                           Case Else
                        End Select
                     Else
                        strSKUs(i, 1) = "NONE"
                        strSKUs(i, 2) = "Error: No distributor for SKU " & strSKU
                     End If
                     If Err.Number <> 0 And strSKUs(i, 1) <> "NONE" Then
                        strSKUs(i, 1) = "NONE"
                        strSKUs(i, 2) = "ERROR: " & Err.Description
                        Err.Clear()
                     End If
                     'Close the DataReader
                     .Close()
                  End With
               Next
               If i > 0 Then
                  For x = 1 To i
                     If blnUseWS Then
                        ' Get the quantity in stock
                        ' Use the XML parser to parse the XML result
                        'Check the result at strSKUs(x, 2)
                        With doc
                           ' With resolveExternals off, MSXML does not fetch external DTDs or
                           ' entities named in a distributor's reply.
                           .resolveExternals = False
                           .loadXML(strSKUs(x, 2))
                           ' A reply that fails to parse, or has no QuantityInStock element,
                           ' leaves column 0 empty. Val reads that as 0, so the distributor counts
                           ' as out of stock. Only the first QuantityInStock element is used.
                           If .parseError.errorCode = 0 Then
                              ' Parse the tags.
                              nodeAvail = .getElementsByTagName("QuantityInStock")
                              If nodeAvail.length > 0 Then
                                 nodeQty = nodeAvail.item(0)
                                 strSKUs(x, 0) = nodeQty.text
                              Else

                              End If
                           Else

                           End If

                        End With
                     Else
                        ' In remoting mode the reply is plain text. When it contains "InStock",
                        ' the part after the last "=" is the quantity. Example: "InStock=12" gives
                        ' "12".
                        If InStr(strSKUs(x, 2), "InStock") > 0 Then
                           strStock = strSKUs(x, 2)
                           strStock = Mid(strStock, InStrRev(strStock, "=") + 1)
                           strSKUs(x, 0) = strStock
                        Else

                        End If
                     End If
                  Next
                  'Find the highest inventory.
                  strStock = "0"
                  If i > 1 Then
                     For x = 1 To i
                        If Val(strSKUs(x, 0)) > Val(strStock) Then
                           'This distributor has more inventory
                           strStock = strSKUs(x, 0)
                        Else
                        End If
                     Next
                     For x = 1 To i
                        ' The loop does not stop at the first match, so on a tie the last
                        ' distributor with the highest stock is returned. Example: stocks of 5, 8
                        ' and 8 select the third distributor.
                        If Val(strSKUs(x, 0)) = strStock Then
                           ' This distributor has the most inventory. Select it only
                           ' if it has any in stock.
                           If Val(strStock) > 0 Then
                              ' Inventory available, select it.
                              GetDistInventory = strSKUs(x, 1)
                           Else
                              ' Can't fill the order; no inventory.
                              GetDistInventory = "No"
                           End If
                        Else
                        End If
                     Next
                  Else
                     'Get the first and only distributor in the array Index = 1
                     If Val(strSKUs(i, 0)) > 0 Then
                        ' Inventory available, so select it.
                        GetDistInventory = strSKUs(i, 1)
                     Else
                        ' Can't fill the order because we don't have inventory.
                        GetDistInventory = "No"
                     End If
                  End If
               Else
                  GetDistInventory = "No"
               End If
            Else
               strSKUs(i, 1) = "NONE"
               strSKUs(i, 2) = "Error: No distributor for BrandID " & strBrandID
               GetDistInventory = "No"
            End If
         Else
            strSKUs(i, 1) = "NONE"
            strSKUs(i, 2) = "Error: No record for SKU " & strSKU
            GetDistInventory = "No"
         End If
      Else
         ' Couldn't connect; treat it as out-of-stock.
         GetDistInventory = "No"
      End If

      rstTemp.Close()
      rstDist.Close()
      cnnProd.Close()

      If Trace.IsEnabled Then
         strError = "* End Distributor Inventory Check"
         Trace.Write(strError)
      End If
   End Function


   ''' <summary>
   ''' Returns a summary of the invoices and the charge, the bank's reply when it contains "ERROR",
   ''' or an "Error:" text. Any failure that sets strError also marks the order with status 99 at
   ''' Cleanup.
   ''' </summary>
   Function ShipItems(ByVal strCustServer As String, ByVal strCustUser As String, _
         ByVal strCustPwd As String, ByVal strProdServer As String, _
         ByVal strProdUser As String, ByVal strProdPwd As String, _
         ByVal strNetServer As String, ByVal strNetUser As String, _
         ByVal strNetPwd As String, ByVal strNetIP As String, _
         ByVal lngOrderID As Integer, ByVal strCardNumber As String, _
         ByVal blnGetUPSCharge As Boolean, ByVal blnUseWS As Boolean, _
         ByVal blnUseMiraLix As Boolean, ByVal blnUseADODB As Boolean) As String
      ' If order no longer has line items that require shipment, prepare the
      ' invoice and credit card charge. Otherwise, generate partial invoice.
      ' Arguments:
      '    strCustServer, strCustUser, strCustPwd - server, user name and password for
      '          IXVERA_Cust database
      '    strProdServer, strProdUser, strProdPwd - server, user name and password for
      '          IXVERA_Prod database
      '    strNetServer, strNetUser, strNetPwd, strNetIP - server, user name,
      '          password and IP address for OmegaBank database (MiraLix-NET)
      '    strCardNumber - OmegaBank credit card number
      '    blnUseWs - True to use XML Web Services
      '    blnUseMiraLix - True to use MiraLix Consumer Electronics Web Services
      '          rather than the remoting server at MiraLix-NET
      Dim curTotal As Decimal
      Dim lngRowsAffected, lngInvoiceID, lngCCTransID, lngPurchID As Integer
      Dim bytI, bytPO, bytPOIndex, bytInvoice, bytGroup As Byte
      Dim strCustProvider, strProvider, strMsg, strStatusBank, strStatusCode, strSQL As String
      Dim strDistID, strAttn, strInvoiceReturn, strError As String
      Dim strTransID, strFile, strResult, strTemp As String
      Dim strPartialShip As String = "0"
      Dim aShipType(10), aTrackingID(10) As String
      Dim aPurchID(10, 3) As Integer
      Dim aShipWeight(10), aShipAmt(10), aOrderTax(10), aOrderSubtotal(10) As Decimal
      Dim rstCustOrder As Recordset = New Recordset
      Dim rstCust As Recordset = New Recordset
      Dim rstTemp As Recordset = New Recordset
      Dim rstShipTo As Recordset = New Recordset
      Dim rstProdOrder As Recordset = New Recordset
      Dim rstPO As Recordset = New Recordset
      Dim rstProd As Recordset = New Recordset
      Dim cnnCust As New Connection
      Dim cnnCust2 As Connection = New Connection
      Dim cnnProd As New Connection
      Dim cnnProd2 As Connection = New Connection
      Dim bln24Hour As Boolean
      Dim bolFullyCommitted As Boolean = True
      Dim strServer As String
      Dim BankProxyLocal As New OmegaBank.clsOmegaBank
      Dim BankProxyRem As New OmegaWSRem.OmegaBank
      Dim BankProxyADO As New OmegaWSADO.OmegaBank
      Dim UpdateOrder As clsUpdateOrder

      On Error Resume Next

      ' Open connections to the IXVERA_Cust and IXVERA_Prod databases
      With cnnCust
         strCustProvider = "Provider=SQLOLEDB;Data Source=" & _
            strCustServer & ";Initial Catalog=" & _
            "IXVERA_Cust;UID=" & strCustUser & ";PWD=" & strCustPwd
         .Open(strCustProvider)
      End With
      With cnnProd
         strProvider = "Provider=SQLOLEDB;Data Source=" & _
            strProdServer & ";Initial Catalog=" & _
            "IXVERA_Prod;UID=" & strProdUser & ";PWD=" & strProdPwd
         .Open(strProvider)
      End With
      If Err.Number <> 0 Then
         strError = "Can't open connections"
         ' Don't manage transactions on connection errors
         GoTo Cleanup
      End If

      ' Get the order information
      With cnnCust
         strSQL = "SELECT * FROM Orders WHERE OrderID = " & lngOrderID
         rstCustOrder = .Execute(strSQL)
      End With
      If rstCustOrder.EOF Then
         strError = "Order not found"
         GoTo Cleanup
      ElseIf IsDBNull(rstCustOrder.Fields("CCTransactionID").Value) Then
         strError = "No transaction ID"
         GoTo Cleanup
      Else
         lngCCTransID = rstCustOrder.Fields("CCTransactionID").Value
      End If

      ' Get the line items from LineItems, and check inventory.
      strSQL = "SELECT * FROM LineItems WHERE OrderID = " & lngOrderID
      With cnnCust
         rstProdOrder = .Execute(strSQL)
      End With
      If rstProdOrder.EOF Then
         strError = "No line items found"
         GoTo Cleanup
      End If

      ' Get the shipping address
      With cnnCust
         strSQL = "SELECT * FROM Customers WHERE CustID = " & _
            rstCustOrder.Fields("CustID").Value
         rstCust = .Execute(strSQL)
      End With
      If rstCust.EOF Then
         strError = "No customer record found"
         GoTo Cleanup
      End If
      With cnnCust
         strSQL = "SELECT * FROM ShipAddresses " & _
            "WHERE CustID = " & rstCustOrder.Fields("CustID").Value & _
            " AND ShipToID = " & _
            rstCustOrder.Fields("ShipToID").Value
         rstShipTo = .Execute(strSQL)
      End With
      If rstShipTo.EOF Then
         strError = "No customer shipping address record found"
         GoTo Cleanup
      End If

      ' Each bytPO value is one invoice group. The first shipped house item opens a group once,
      ' and each outsourced distributor without a PO opens another. The arrays sized 10 allow
      ' groups 1 to 10, and index 0 is unused.
      bytPO = 0
      bytPOIndex = 0
      ' Make pass through all line items for this order. If all line items are available,
      ' generate a packing slip and charge the credit card for the items that shipped.
      ' if some are out of stock or on order, rollback the transaction.
      While Not rstProdOrder.EOF
         strStatusCode = ""
         With cnnProd
            strSQL = "SELECT ShipWeight, Cost FROM Products " & _
               "WHERE SKU = " & SqlText(rstProdOrder.Fields("SKU").Value)
            rstProd = .Execute(strSQL)
         End With
         If rstProd.EOF Then
            strError = "No product record found"
            GoTo Cleanup
         Else
            ' Look up the status of the item.
            If CByte(rstProdOrder.Fields("StatusID").Value) = 31 And _
                  Not CBool(rstProdOrder.Fields("Outsourced").Value) Then
               ' Commit the item
               With cnnCust
                  strSQL = "UPDATE LineItems SET StatusID = 41 WHERE " & _
                     "OrderID = " & lngOrderID & " AND ItemID = " & _
                     rstProdOrder.Fields("ItemID").Value
                  .Execute(strSQL, lngRowsAffected)
                  If lngRowsAffected = 1 Then
                     strStatusCode = "41"
                     With cnnProd
                        ' Moving Quantity from CommittedNow to ShippedInPeriod leaves the stock
                        ' level computed in CheckOrCommit unchanged. Example: 100 begin, 0
                        ' received, 10 shipped and 5 committed gives 85; after shipping the 5 it
                        ' is 100 + 0 - 15 - 0, still 85.
                        strSQL = "UPDATE Products SET " & _
                           "CommittedNow = CommittedNow - " & _
                           rstProdOrder.Fields("Quantity").Value & ", " & _
                           "ShippedInPeriod = ShippedInPeriod + " & _
                           rstProdOrder.Fields("Quantity").Value & _
                           " WHERE SKU = " & SqlText(rstProdOrder.Fields("SKU").Value)
                        .Execute(strSQL, lngRowsAffected)
                        If bytPOIndex = 0 Then
                           ' Increment bytPO; set bytPOIndex to this value
                           bytPO += 1
                           bytPOIndex = bytPO
                        Else
                           ' Leave bytPOIndex alone
                        End If
                     End With
                  Else
                     strError = "Committed to ship update failed"
                     GoTo Cleanup
                  End If
               End With
            Else
               ' Update the item's status to not in stock.
               If CBool(rstProdOrder.Fields("Outsourced").Value) And Len(rstProdOrder.Fields("OrderFrom").Value & "") > 0 Then
                  ' Outsourced item that a distributor has in stock; issue order for item.
                  strSQL = "UPDATE LineItems SET StatusID = 42 "
                  strStatusCode = "42"
                  ' If not in the list of distributors, increment bytPO
                  If InStr(strTemp, rstProdOrder.Fields("OrderFrom").Value) = 0 Then
                     bytPO += 1
                  Else
                     ' We have already issued an order to this distributor, so don't
                     ' increment bytPO, and insert the PO line item instead of a PO.
                  End If
               Else
                  ' Backorder; item not in stock
                  bolFullyCommitted = False
                  ' Generate a partial shipment. Similar to 40 status, but issue
                  ' packing slip and charge credit card.
                  strPartialShip = "1"
                  strSQL = "UPDATE LineItems SET StatusID = 40 "
                  strStatusCode = "40"
               End If
               With cnnCust
                  strSQL = strSQL & "WHERE OrderID = " & lngOrderID & _
                     " AND ItemID = " & rstProdOrder.Fields("ItemID").Value
                  .Execute(strSQL, lngRowsAffected)
                  If lngRowsAffected <> 1 Then
                     strError = "Update line item status failed"
                     GoTo Cleanup
                  End If
               End With
            End If
            ' Backordered items (40) add nothing to the subtotal, tax, freight or charge.
            If strStatusCode = "41" Or strStatusCode = "42" Then
               ' The item's own group: the house group, its distributor's earlier group, or the
               ' group just opened.
               bytGroup = bytPO
               If strStatusCode = "41" Then bytGroup = bytPOIndex
               If strStatusCode = "42" AndAlso InStr(strTemp, rstProdOrder.Fields("OrderFrom").Value) > 0 Then _
                  bytGroup = Val(Mid(strTemp, InStr(strTemp, rstProdOrder.Fields("OrderFrom").Value) + 5))
               ' Sum the order totals for this invoice.
               aOrderSubtotal(bytGroup) = aOrderSubtotal(bytGroup) + CType(rstProdOrder.Fields("Quantity").Value, Short) * _
                  CType(rstProdOrder.Fields("UnitPrice").Value, Decimal)
               ' Sum the order taxs, if any.
               If CType(rstCustOrder.Fields("SalesTaxApplies").Value, Boolean) Then
                  ' Tax is recomputed from the group's running subtotal rather than added per
                  ' item, at 6% rounded to cents. Example: a subtotal of 199.99 gives 12.00.
                  aOrderTax(bytGroup) = Math.Round(0.06D * aOrderSubtotal(bytGroup), 2)
               Else
                  aOrderTax(bytGroup) = 0
               End If
               ' Sum the shipping charges.
               Dim curFreight As Decimal = GetItemFreight(rstCust.Fields("ZIPCode").Value, _
                  rstProd.Fields("ShipWeight").Value, blnGetUPSCharge)
               If curFreight < 0 Then
                  strError = "Couldn't get the UPS charge"
                  GoTo Cleanup
               End If
               aShipAmt(bytGroup) = aShipAmt(bytGroup) + curFreight
               ' Assign the shipment type and a random tracking ID.
               Randomize()
               If CShort(rstProd.Fields("ShipWeight").Value) > 50 Then
                  ' This is a truck load shipment.
                  aShipType(bytGroup) = "33"
                  ' CInt(10000000 * Rnd()) yields a value from 0 to 10,000,000.
                  aTrackingID(bytGroup) = aTrackingID(bytGroup) & CInt(10000000 * Rnd()) & " "
               Else
                  ' A UPS service, get a random tracking ID.
                  aShipType(bytGroup) = "11"
                  aTrackingID(bytGroup) = aTrackingID(bytGroup) & "1Z" & CInt(10000000 * Rnd()) & " "
               End If
            End If
            If strStatusCode = "42" Then
               ' This is an order, not a committed shipment.
               If Trace.IsEnabled Then
                  strMsg = "* Begin Issue Distributor Order"
                  Trace.Write(strMsg)
               End If

               ' Use a connection scoped transaction to insert the PO if either of tests is true:
               '   (1) No purchase order has been issued yet; that is, lngPurchID = 0.
               '   (2) lngPurchID > 0, but no order has been issued to this
               '       distributor yet.
               If lngPurchID = 0 Or _
                     (lngPurchID > 0 And _
                     InStr(strTemp, rstProdOrder.Fields("OrderFrom").Value) = 0) Then
                  cnnProd2.Open(strProvider)
                  cnnProd2.BeginTrans()
                  strDistID = rstProdOrder.Fields("OrderFrom").Value
                  ' ShipAddresses fields 2 to 6 are taken by position as name, address, city,
                  ' state and ZIP, so that table's column order must stay fixed. ShipToCustomer is
                  ' always 1 and PartialShipOK always 0 here, and Now() is written in the current
                  ' culture's date format.
                  strSQL = "INSERT PurchaseOrders(OrderDate, DistID, " & _
                     "ShipToCustomer, ReferenceID, RequiredShipDate, " & _
                     "ShipName, ShipAddress, ShipCity, ShipState, " & _
                     "ShipZIPCode, ShipPhone, ShipByID, PartialShipOK) " & _
                     "VALUES('" & Now() & _
                     "', " & SqlText(strDistID) & ", 1, " & _
                     lngOrderID & ", '" & Now() & "', " & _
                     SqlText(rstShipTo.Fields(2).Value) & ", " & SqlText(rstShipTo.Fields(3).Value) & _
                     ", " & SqlText(rstShipTo.Fields(4).Value) & ", " & _
                     SqlText(rstShipTo.Fields(5).Value) & ", " & SqlText(rstShipTo.Fields(6).Value) & _
                     ", " & SqlText(rstCust.Fields("Phone").Value) & ", " & aShipType(bytPO) & ", 0)"
                  cnnProd2.Execute(strSQL, lngRowsAffected)
                  If lngRowsAffected = 0 Then
                     cnnProd2.RollbackTrans()
                  Else
                     ' @@identity reports the last identity value created on this connection, so
                     ' it must run on cnnProd2, the same connection as the INSERT.
                     strSQL = "SELECT @@identity"
                     rstPO = cnnProd2.Execute(strSQL)
                     If rstProdOrder.EOF Then
                        cnnProd2.RollbackTrans()
                        strSQL = "UPDATE LineItems SET StatusID = 99 "
                        strStatusCode = "99"
                     Else
                        lngPurchID = rstPO.Fields(0).Value
                        ' Store for later invoice generation
                        aPurchID(bytPO, 1) = lngPurchID
                        strSQL = "INSERT POLineItems VALUES(" & lngPurchID & _
                           ", 1, " & rstProdOrder.Fields("Quantity").Value & _
                           ", " & SqlText(rstProdOrder.Fields("SKU").Value) & ", " & _
                           rstProd.Fields("Cost").Value & ", 0, 0, 0, 0, 32)"
                        cnnProd2.Execute(strSQL, lngRowsAffected)
                        If lngRowsAffected = 0 Then
                           cnnProd2.RollbackTrans()
                           strSQL = "UPDATE LineItems SET StatusID = 99 "
                           strStatusCode = "99"
                        Else
                           cnnProd2.CommitTrans()
                           ' Set the status here; otherwise, roll back status update
                           ' for failed PO.
                           strSQL = "UPDATE LineItems SET StatusID = 42 "
                           strStatusCode = "42"
                           ' Add to summary string
                           strTemp = strTemp & rstProdOrder.Fields("OrderFrom").Value & " " & bytPO & " "
                        End If
                     End If
                     rstPO.Close()
                  End If
                  cnnProd2.Close()
               Else
                  ' Otherwise, add a line item to the existing purchase order.
                  If InStr(strTemp, rstProdOrder.Fields("OrderFrom").Value) > 0 Then
                     strSQL = "SELECT PurchID FROM PurchaseOrders " & _
                        "WHERE ReferenceID = " & lngOrderID & _
                        " AND DistID = " & SqlText(rstProdOrder.Fields("OrderFrom").Value)
                     With cnnProd
                        rstPO = .Execute(strSQL, lngRowsAffected)
                     End With
                     If Not rstPO.EOF Then
                        lngPurchID = rstPO.Fields(0).Value
                        strSQL = "SELECT COUNT(PurchID) FROM POLineItems WHERE " & _
                           "PurchID = " & lngPurchID
                        With cnnProd
                           rstPO = .Execute(strSQL)
                        End With
                        ' Increment LineItemNum by one
                        If Not rstPO.EOF Then
                           bytI = rstPO.Fields(0).Value
                           bytI += 1
                        End If
                        rstPO.Close()
                     End If
                     ' If both tests are positive, insert the line item record
                     If lngPurchID = 0 Or bytI = 0 Then
                        ' Either no purchase order or no lines in the existing
                        ' purchase order, so don't insert the record, and
                        ' add this item to backorder.
                        strSQL = "UPDATE LineItems SET StatusID = 99 "
                        strStatusCode = "99"
                     Else
                        strSQL = "INSERT POLineItems VALUES(" & lngPurchID & _
                           ", " & bytI & ", " & rstProdOrder.Fields("Quantity").Value & _
                           ", " & SqlText(rstProdOrder.Fields("SKU").Value) & ", " & _
                           rstProd.Fields("Cost").Value & ", 0, 0, 0, 0, 32)"
                        cnnProd.Execute(strSQL, lngRowsAffected)
                        If lngRowsAffected = 0 Then
                           strSQL = "UPDATE LineItems SET StatusID = 99 "
                           strStatusCode = "99"
                        Else
                           strSQL = "UPDATE LineItems SET StatusID = 42 "
                           strStatusCode = "42"
                        End If
                     End If
                  End If
               End If

               If strStatusCode = "99" Then cnnCust.Execute(strSQL & "WHERE OrderID = " & lngOrderID & _
                  " AND ItemID = " & rstProdOrder.Fields("ItemID").Value)

               If Trace.IsEnabled Then
                  strMsg = "* End Issue Distributor Order to " & _
                     rstProdOrder.Fields("OrderFrom").Value
                  Trace.Write(strMsg)
               End If
            End If
            rstProdOrder.MoveNext()

         End If
      End While

      rstProdOrder.Close()

      ' Total the current items so we can charge them.
      curTotal = 0
      ' Total all of the expenses.
      For bytInvoice = 1 To bytPO
         ' The charge is the sum over all groups of subtotal, freight and tax. Example: 100.00 +
         ' 7.50 + 6.00 = 113.50 for one group.
         curTotal = curTotal + aOrderSubtotal(bytInvoice) + aShipAmt(bytInvoice) + _
            Math.Round(aOrderTax(bytInvoice), 2)
      Next bytInvoice

      If Trace.IsEnabled Then
         strMsg = "* Begin Charge Credit Card and Release Hold"
         Trace.Write(strMsg)
      End If

      ' Get the transaction ID and charge the OmegaBank credit card account.
      ' Only an error of the charge call itself counts below.
      Err.Clear()
      If blnUseWS Then
         If blnUseMiraLix Then
            ' Use the MiraLix Consumer Electronics Web Service
            strServer = "MIRALIX-MS7"
            ' This path passes the total as Decimal; the other two paths convert it to Single.
            strStatusBank = BankProxyADO.ChargeOrCredit(strServer, strNetUser, strNetPwd, _
               151203, lngOrderID, strCardNumber, lngCCTransID, curTotal, _
               bolFullyCommitted, False, blnUseWS)
         Else
            ' Use the remoting server
            strServer = strNetServer
            strStatusBank = BankProxyRem.ChargeOrCredit(strServer, strNetUser, strNetPwd, _
               151203, lngOrderID, strCardNumber, lngCCTransID, CType(curTotal, Single), _
               bolFullyCommitted, False, blnUseWS)
         End If
      Else
         strStatusBank = BankProxyLocal.ChargeOrCredit(strNetServer, strNetUser, strNetPwd, _
            151203, lngOrderID, strCardNumber, lngCCTransID, CType(curTotal, Single), _
            bolFullyCommitted, False, blnUseWS)
      End If

      ' Parse the response.
      If InStr(UCase(strStatusBank), "ERROR") > 0 Then
         strError = strStatusBank
         GoTo Cleanup
      ElseIf Err.Number <> 0 Then
         strError = "ERROR: " & Err.Description
         GoTo Cleanup
      Else
         If Trace.IsEnabled Then
            strMsg = "* End Charge Credit Card and Release Hold"
            Trace.Write(strMsg)
         End If

         ' The bank reply carries the status code between the first "(" and ")", and the
         ' transaction ID as the word after " TRID ". Example: "OK (32) TRID 98765 done" gives
         ' code "32" and ID "98765". The ID must be followed by a space.
         If InStr(strStatusBank, "(") > 0 Then
            strStatusCode = Mid(strStatusBank, InStr(strStatusBank, "(") + 1)
            If InStr(strStatusCode, ")") > 0 Then
               strStatusCode = Left(strStatusCode, InStr(strStatusCode, ")") - 1)
               strStatusBank = Mid(strStatusBank, InStr(strStatusBank, " ") + 1)
               If InStr(strStatusBank, " TRID ") > 0 Then
                  strTransID = Mid(strStatusBank, InStr(strStatusBank, " TRID ") + 6)
                  strTransID = Left(strTransID, InStr(strTransID, " ") - 1)
               Else
                  ' Transaction ID not found
                  strError = "Invalid OmegaBank status value"
                  GoTo Cleanup
               End If
            Else
               ' Closing paren not found
               strError = "Invalid OmegaBank status value"
               GoTo Cleanup
            End If
         Else
            ' Opening paren not found
            strError = "Invalid OmegaBank status value"
            GoTo Cleanup
         End If
      End If

      ' Place the order
      lngRowsAffected = 0
      ' Get the OmegaBank status code and update the order.
      If strStatusCode = "32" Then
         ' Order is committed
         If bolFullyCommitted Then
            strStatusCode = "59"
            strAttn = "Shipment Complete"
         Else
            strStatusCode = "51"
            strAttn = "Partial Shipment 1"
         End If
         ' The order's CCTransactionID is replaced with the ID returned for this charge.
         strSQL = "UPDATE Orders SET StatusID = " & strStatusCode & _
            ", LastStatusUpdate = '" & Now() & _
            "', LastStatusMessage = '" & _
            strAttn & "', CCTransactionID = " & SqlText(strTransID) & _
            " WHERE OrderID = " & lngOrderID

         With cnnCust
            .Execute(strSQL, lngRowsAffected)
            If lngRowsAffected = 0 Then
               strError = "Couldn't update record for order " & lngOrderID
               GoTo Cleanup
            End If
         End With

         If bytPO > 0 Then
            ' Generate invoices
            With cnnCust2
               .Open(strCustProvider)
               ' All invoices share one transaction on cnnCust2 with a 10-second command timeout,
               ' so either all of them are written or none.
               .CommandTimeout = 10
               .BeginTrans()
            End With

            If Trace.IsEnabled Then
               If bytPO > 1 Then
                  strMsg = "* Begin Generate " & bytPO & " Invoices"
               Else
                  strMsg = "* Begin Generate Invoice"
               End If
               Trace.Write(strMsg)
            End If

            With rstCustOrder
               For bytInvoice = 1 To bytPO
                  ' A group with no ship type billed no items. The loop stops at the first such
                  ' group.
                  If aShipType(bytInvoice) = "" Then
                     ' Don't insert a record
                     Exit For
                  End If
                  strSQL = "INSERT Invoices(OrderID, " & _
                     "CustID, OrderDate, ShipDate, " & _
                     "ShipTypeID, TrackingID, ShippingCharge, " & _
                     "SalesTax, PartialShipment, CardDigits, ShipToID, StatusID, " & _
                     "CCTransactionID) " & _
                     "VALUES(" & _
                     .Fields("OrderID").Value & ", " & _
                     .Fields("CustID").Value & ", '" & _
                     .Fields("OrderDate").Value & "', '" & _
                     Now() & "', " & _
                     aShipType(bytInvoice) & ", '" & _
                     Trim(aTrackingID(bytInvoice)) & "', " & _
                     aShipAmt(bytInvoice) & ", " & _
                     aOrderTax(bytInvoice) & ", " & _
                     strPartialShip & ", " & SqlText(Right(strCardNumber, 4)) & _
                     ", " & .Fields("ShipToID").Value & ", " & _
                     strStatusCode & ", " & SqlText(strTransID) & _
                     ")"

                  With cnnCust2
                     .Execute(strSQL, lngRowsAffected)
                     If lngRowsAffected = 1 Then
                        ' Get the lngInvoiceID value for this invoice.
                        strSQL = "SELECT @@identity"
                        ' @@identity is read on cnnCust2, the connection that ran the INSERT, so
                        ' it returns this invoice's ID.
                        rstTemp = .Execute(strSQL, lngRowsAffected)
                        If rstTemp.EOF Then
                           cnnCust2.RollbackTrans()
                           strError = "Couldn't obtain InvoiceID for invoice " & bytPO
                           GoTo Cleanup
                        Else
                           lngInvoiceID = rstTemp.Fields(0).Value
                           ' Store for later use
                           aPurchID(bytInvoice, 2) = lngInvoiceID
                           strSQL = "INSERT OrdersInvoices VALUES(" & _
                              rstCustOrder.Fields("OrderID").Value & _
                              ", " & lngInvoiceID & ")"
                           cnnCust2.Execute(strSQL, lngRowsAffected)
                           If lngRowsAffected <> 1 Then
                              cnnCust2.RollbackTrans()
                              strError = "Couldn't add OrdersInvoices record for invoice " & _
                                 bytPO
                              GoTo Cleanup
                           End If
                           rstTemp.Close()
                        End If
                     Else
                        cnnCust2.RollbackTrans()
                        strError = "Couldn't add invoice " & bytPO
                        GoTo Cleanup
                     End If
                  End With
               Next bytInvoice

            End With
            cnnCust2.CommitTrans()

            ' Serialize the invoice to XML.
            For bytInvoice = 1 To bytPO
               ' Only groups with an outsourced PO get customer invoice XML and a sent PO. The
               ' house-stock group has no PurchID.
               If aPurchID(bytInvoice, 1) > 0 Then
                  ' There is a purchase order, so build the invoice.
                  lngPurchID = aPurchID(bytInvoice, 1)
                  lngInvoiceID = aPurchID(bytInvoice, 2)
                  ' The invoice lists the items of this purchase order's distributor.
                  strDistID = cnnProd.Execute("SELECT DistID FROM PurchaseOrders WHERE PurchID = " & lngPurchID).Fields(0).Value
                  ' Get the invoice.
                  strSQL = "SELECT * FROM Invoices WHERE InvoiceID = " & lngInvoiceID
                  rstTemp = cnnCust.Execute(strSQL)
                  strResult = SerializeCustInvoice(lngInvoiceID, lngOrderID, cnnCust, _
                     cnnProd, rstTemp, rstCust, rstShipTo, strDistID)
                  If InStr(strResult, "Error:") = 0 Then
                     ' Update the CustInvoice field of the PurchaseOrder record.
                     ' Escape apostrophes
                     strResult = Replace(strResult, "'", "''")
                     strSQL = "UPDATE PurchaseOrders SET CustInvoice = '" & _
                        strResult & "' WHERE PurchID = " & lngPurchID
                     With cnnProd
                        .Execute(strSQL, lngRowsAffected)
                     End With
                     If lngRowsAffected = 1 Then
                        strFile = ""
                        ' Send the purchase order and check the result
                        strFile = SendPurchaseOrder(strProdServer, strProdUser, _
                           strProdPwd, lngPurchID, blnUseWS, blnUseMiraLix, blnUseADODB)
                        If UCase(Left(strFile, 5)) = "ERROR" Then
                           ' Not a valid PO response
                           strError = strFile
                        End If
                     Else
                        strError = "Couldn't store the invoice of purchase order " & lngPurchID
                     End If
                  Else
                     strError = strResult
                  End If
               End If
            Next bytInvoice

            If Trace.IsEnabled Then
               If bytPO > 1 Then
                  strInvoiceReturn = "* End Generate " & bytPO & " Invoices"
               Else
                  strInvoiceReturn = "* End Generate Invoice"
               End If
               Trace.Write(strInvoiceReturn)
            End If
         End If
      Else
         strError = "Error: Order status <> 32"
      End If

' Cleanup runs on success too; an empty strError means success.
Cleanup:
      ' Update the customer order status, if necessary
      UpdateOrder = New clsUpdateOrder
      If Len(strError) > 0 Then
         lngRowsAffected = UpdateOrder.UpdateOrderStatus(strCustServer, _
            strCustUser, strCustPwd, lngOrderID, 99, _
            lngOrderID & " " & strError, 0)
         ShipItems = "Error: Can't generate invoice " & strError & " (transaction rolled back)"
      Else
         If bytPO > 0 Then
            ' Generate a complete or partial shipment
            If bytPO > 1 Then
               ShipItems = bytPO & " invoices "
            Else
               ShipItems = "Invoice "
            End If
            ' Example: 1234.5 formats as "$1,234.50".
            ShipItems = ShipItems & " issued for " & Format(curTotal, "$#,##0.00") & _
               "; card charged"
            If bolFullyCommitted Then
               ShipItems = ShipItems & " (order complete)"
            Else
               ShipItems = ShipItems & " (partial shipment)"
            End If
         End If
      End If


      With rstCust
         ' State 1 is adStateOpen. Only open objects are closed, since Close on a closed ADO
         ' object raises an error.
         If .State = 1 Then
            .Close()
         End If
      End With
      With rstCustOrder
         If .State = 1 Then
            .Close()
         End If
      End With
      With rstProdOrder
         If .State = 1 Then
            .Close()
         End If
      End With
      With rstProd
         If .State = 1 Then
            .Close()
         End If
      End With
      With rstShipTo
         If .State = 1 Then
            .Close()
         End If
      End With
      With rstPO
         If .State = 1 Then
            .Close()
         End If
      End With
      With rstTemp
         If .State = 1 Then
            .Close()
         End If
      End With
      With cnnCust
         If .State = 1 Then
            .Close()
         End If
      End With
      With cnnProd
         If .State = 1 Then
            .Close()
         End If
      End With
      With cnnCust2
         If .State = 1 Then
            .Close()
         End If
      End With
      With cnnProd2
         If .State = 1 Then
            .Close()
         End If
      End With

   End Function

   Private Function GetItemFreight(ByVal strZipCode As String, _
         ByVal sngWeight As Single, ByVal blnGetUPSCharge As Boolean) As Decimal
      ' Get the UPS freight charge for a single item package. Grounded freight rate is .5 weight
      Dim strTemp As String
      Dim objShipCost As New clsShipCost

      On Error Resume Next
      ' A ZIP+4 code is cut to its first five digits. Example: "12345-6789" becomes "12345".
      If InStr(strZipCode, "-") > 0 Then
         strZipCode = Left(strZipCode, InStr(strZipCode, "-") - 1)
      End If

      GetItemFreight = 0
      ' Weights over 50, or calls without a UPS lookup, use a flat 0.5 per weight unit. Example:
      ' 60 gives 30.00.
      If sngWeight > 50 Or Not blnGetUPSCharge Then
         GetItemFreight = 0.5 * sngWeight
      Else
         ' CShort rounds half to even before adding 1. Example: 3.2 is quoted at 4, and 2.5 at 3.
         strTemp = objShipCost.GetUpsCost("GND", strZipCode, CShort(sngWeight) + 1)
         ' A zero or non-numeric UPS reply returns -1 as the freight.
         If Val(strTemp) > 0 Then
            GetItemFreight = Val(strTemp)
         Else
            ' We got zero due to an error
            GetItemFreight = -1
         End If
      End If
   End Function

   Private Function SerializeCustInvoice(ByVal lngInvoiceID As Integer, _
         ByVal lngOrderID As Integer, ByRef cnnCust As Connection, _
         ByRef cnnProd As Connection, ByRef rstInvoice As Recordset, _
         ByRef rstCust As Recordset, ByRef rstShipTo As Recordset, _
         ByRef strDistID As String) As String
      ' Serialize a customer invoice to CustInvoice field of corresponding
      ' PO. This differs from the SerializeInvoice function in that a
      ' valid PO object requires more information about each line item
      ' rather than just ItemID and StatusID.

      Dim rstLIC As New Recordset
      Dim rstP As New Recordset
      Dim i As Short
      Dim strSQL, strDoc As String

      On Error Resume Next

      ' Get the desired sections of the serialized invoice.
      With rstInvoice
         If .EOF Then
            strDoc = "Error: Can't find invoice " & lngInvoiceID
         Else
            strDoc = "   <CustomerInvoice>" & vbCrLf & Space(6) & "<Header>" & vbCrLf
            ' Every Invoices column except the last becomes a Header element named after the
            ' column.
            For i = 0 To .Fields.Count - 2
               strDoc = strDoc & Space(9) & "<" & .Fields(i).Name & ">" & _
                  .Fields(i).Value & "</" & .Fields(i).Name & ">" & vbCrLf
            Next
            ' Add the billing and shipping addresses.
            strDoc = strDoc & Space(6) & "</Header>" & vbCrLf & _
               Space(6) & "<BillingAddr>" & vbCrLf
            With rstCust
               ' Customer fields 1 and 2 are joined into Name, and fields 3 to 6 are copied under
               ' their own names, so the Customers column order must stay fixed.
               strDoc = strDoc & Space(9) & "<Name>" & System.Security.SecurityElement.Escape(.Fields(1).Value & _
                  " " & .Fields(2).Value) & "</Name>" & vbCrLf
               For i = 3 To 6
                  strDoc = strDoc & Space(9) & "<" & .Fields(i).Name & ">" & _
                     System.Security.SecurityElement.Escape(.Fields(i).Value & "") & "</" & .Fields(i).Name & ">" & vbCrLf
               Next
            End With
            strDoc = strDoc & Space(6) & "</BillingAddr>" & vbCrLf & _
               Space(6) & "<ShippingAddr>" & vbCrLf
            With rstShipTo
               ' ShipAddresses fields from 2 onward are prefixed "Ship", so a column X becomes
               ' element ShipX.
               For i = 2 To .Fields.Count - 1
                  strDoc = strDoc & Space(9) & "<Ship" & _
                     .Fields(i).Name & ">" & System.Security.SecurityElement.Escape(.Fields(i).Value & "") & _
                     "</Ship" & .Fields(i).Name & ">" & vbCrLf
               Next
            End With

            ' Get the line items.
            strDoc = strDoc & Space(6) & "</ShippingAddr>" & vbCrLf & _
               Space(6) & "<LineItems>" & vbCrLf

            strSQL = "SELECT * FROM LineItems WHERE OrderID = " & lngOrderID
            rstLIC = cnnCust.Execute(strSQL)
            With rstLIC
               While Not .EOF
                  ' Only outsourced items ordered from strDistID are listed.
                  If .Fields("Outsourced").Value Then
                     If .Fields("OrderFrom").Value = strDistID Then
                        ' Get the Quantity from the LineItems table and get the
                        ' remaining product information from the Products table.
                        strSQL = "SELECT BrandID, Model, Description " & _
                           "FROM Products WHERE SKU = " & SqlText(.Fields(3).Value)
                        rstP = cnnProd.Execute(strSQL)
                        If rstP.EOF Then
                           ' A missing product replaces the whole document with the error text.
                           ' The caller detects "Error:" and skips the PO update.
                           strDoc = "Error: Can't find product record"
                        Else
                           ' Serialize the LineItem record.
                           strDoc = strDoc & Space(9) & "<Item>" & vbCrLf
                           ' Fields 1 to 3 of LineItems are copied, and field 3 is the SKU looked
                           ' up above.
                           For i = 1 To 3
                              strDoc = strDoc & Space(12) & "<" & .Fields(i).Name & ">" & _
                                 .Fields(i).Value & "</" & .Fields(i).Name & ">" & vbCrLf
                           Next
                           ' Serialize the product record.
                           For i = 0 To 2
                              strDoc = strDoc & Space(12) & "<" & rstP.Fields(i).Name & ">" & _
                                 rstP.Fields(i).Value & "</" & rstP.Fields(i).Name & ">" & vbCrLf
                           Next
                           ' Serialize the other Item fields.
                           For i = 5 To .Fields.Count - 4
                              strDoc = strDoc & Space(12) & "<" & .Fields(i).Name & ">" & _
                                 .Fields(i).Value & "</" & .Fields(i).Name & ">" & vbCrLf
                           Next
                           ' Close the Item element
                           strDoc = strDoc & Space(9) & "</Item>" & vbCrLf
                        End If
                     End If
                  End If
                  .MoveNext()
               End While
            End With

            ' Close the invoice unless an error occurred while serializing
            ' the line items.
            If InStr(strDoc, "Error:") = 0 Then
               ' Only the customer's fields are escaped. Any other bare "&" would stop the XML from
               ' parsing, so it is written as "and".
               strDoc = System.Text.RegularExpressions.Regex.Replace(strDoc, "&(?!(amp|lt|gt|quot|apos);)", "and")
               strDoc = strDoc & Space(6) & "</LineItems> " & vbCrLf & _
                  "   </CustomerInvoice>"
            End If
         End If
      End With
      SerializeCustInvoice = strDoc

   End Function

   ''' <summary>
   ''' Returns the distributor's reply, or a text starting with "Error:" or "ERROR:".
   ''' </summary>
   Private Function SendPurchaseOrder(ByVal strProdServer As String, _
         ByVal strProdUser As String, ByVal strProdPwd As String, _
         ByVal lngPurchID As Integer, ByVal blnUseWS As Boolean, _
         ByVal blnUseMiraLix As Boolean, ByVal blnUseADODB As Boolean) As String
      ' Generate a PO based on the PurchaseOrders and LineItems tables.
      ' Arguments:
      '    strProdServer, strProdUser, strProdPwd - database connection arguments
      '    lngPurchID - PurchID value in PurchaseOrders table
      '    blnUseWS - if True, use XML Web services
      '    blnUseMiraLix - if True, use the Miralix Web servers rather than the
      '          remoting server (only useful if blnUseWS = True)

      Dim strFile, strMsg, strProvider, strSQL, strTemp As String
      Dim strDistServer, strDistID, strDistUser, strDistPwd, strDistURL As String
      Dim cnnProd As New Connection
      Dim bytI As Short
      Dim rstLI As Recordset = New Recordset
      Dim rstPO As Recordset = New Recordset
      Dim rstDist As Recordset = New Recordset
      Dim doc As New DOMDocument40
      Dim objBeta, objAlpha, objGamma As Object
      Dim AlphaProxy As New GarveVan.clsGarveVan
      Dim BetaProxy As New GarveVan.clsGarveVan
      Dim GammaProxy As New GarveVan.clsGarveVan
      Dim MiralixRemAlpha As New AlphaWSRem.AlphaDist
      Dim MiralixADOAlpha As New AlphaWSADO.AlphaDist
      Dim MiralixRemBeta As New BetaWSRem.BetaDist
      Dim MiralixADOBeta As New BetaWSADO.BetaDist
      Dim MiralixRemGamma As New GammaWSRem.GarveVan
      Dim MiralixADOGamma As New GammaWSADO.GarveVan

      On Error Resume Next

      ' As in GetDistInventory, the proxies are late-bound Objects. Each one must expose
      ' PlaceOrder with the same six arguments.
      If blnUseWS Then
         If blnUseMiraLix Then
            objAlpha = MiralixRemAlpha
            objBeta = MiralixRemBeta
            objGamma = MiralixRemGamma
         Else
            objAlpha = MiralixADOAlpha
            objBeta = MiralixADOBeta
            objGamma = MiralixADOGamma
         End If
      Else
         objAlpha = AlphaProxy
         objBeta = BetaProxy
         objGamma = GammaProxy
      End If

      strProvider = "Provider=SQLOLEDB;Data Source=" & _
         strProdServer & ";Initial Catalog=" & _
         "IXVERA_Prod;UID=" & strProdUser & ";PWD=" & _
         strProdPwd
      cnnProd.Open(strProvider)

      ' Get the PO record from PurchaseOrders and the corresponding records
      ' from POLineItems. The distributor's server and db name are stored in the
      ' Distributors table.
      With cnnProd
         strSQL = "SELECT * FROM PurchaseOrders WHERE PurchID = " & _
            lngPurchID
         rstPO = .Execute(strSQL)
      End With
      If rstPO.EOF Then
         strFile = "Error: Can't find PO# " & lngPurchID
      Else
         With cnnProd
            strSQL = "SELECT ServerName, [Database], " & _
               "UserName, Password, OrderWS" & " FROM Distributors WHERE " & _
               "DistID = " & SqlText(rstPO.Fields(2).Value)
            rstDist = .Execute(strSQL)
         End With
         If rstDist.EOF Then
            strFile = "Error: Can't find distributor code " & _
               rstPO.Fields(2).Value
         Else
            With rstDist
               strDistServer = .Fields(0).Value
               ' The Database column is kept in strDistID, and the Select Case below matches it
               ' against "AlphaDist", "BetaDist" and "GarveVan" to pick the proxy. The same value
               ' is passed to PlaceOrder as the database name.
               strDistID = .Fields(1).Value
               strDistUser = .Fields(2).Value
               strDistPwd = .Fields(3).Value
               strDistURL = .Fields(4).Value
            End With
            ' Now, get the line items
            With cnnProd
               strSQL = "SELECT * FROM POLineItems WHERE PurchID = " & _
                  lngPurchID
               rstLI = .Execute(strSQL)
            End With
            If rstLI.EOF Then
               strFile = "Error: Can't find line items for PO# " & _
                  lngPurchID
            Else
               ' Delineate the XML doc
               With rstPO
                  ' Add the header; don't waste bandwith or processor call out of
                  ' this data
                  strMsg = "<PurchaseOrder>" & vbCrLf & _
                     "   <Header>" & vbCrLf
                  ' Only header columns 0, 1, 3, 5 and 11 up to the second from last are sent.
                  ' Column 5 is written as an empty element.
                  For bytI = 0 To .Fields.Count - 2
                     If bytI < 2 Or bytI = 3 Or bytI = 5 Or bytI > 10 Then
                        strMsg = strMsg & Space(6) & "<" & _
                        .Fields(bytI).Name & ">"
                        If bytI = 5 Then
                           ' ShipByID, may be followed with a tracking ID
                           If InStr(.Fields(bytI).Value, " ") > 0 Then

                           Else
                           End If
                        Else
                           strMsg = strMsg & System.Security.SecurityElement.Escape(.Fields(bytI).Value & "")
                        End If
                        strMsg = strMsg & "</" & .Fields(bytI).Name & _
                           ">" & vbCrLf
                     End If
                  Next
                  strMsg = strMsg & "   </Header>" & vbCrLf
                  ' Add the shipping and billing addresses
                  strMsg = strMsg & "   <BillingAddr>" & vbCrLf
                  ' Billing address is not need and wastes bandwith.
                  ' Place Miralix default values for this address
                  strMsg = strMsg & Space(6) & "<CompanyName>" & _
                     "MiraLix Consumer Electronics" & "</CompanyName>" & vbCrLf & _
                     Space(6) & "<Attention>Accounts Payable</Attention>" & vbCrLf & _
                     Space(6) & "<Address>100 Example Street</Address>" & vbCrLf & _
                     Space(6) & "<City>Springfield</City>" & vbCrLf & _
                     Space(6) & "<State>ST</State>" & vbCrLf & _
                     Space(6) & "<ZIPCode>00000</ZIPCode>" & vbCrLf & _
                     Space(6) & "<Phone>555-0100</Phone>" & vbCrLf
                  strMsg = strMsg & "   </BillingAddr>" & vbCrLf
                  strMsg = strMsg & "   <ShippingAddr>" & vbCrLf
                  ' For direct shipments, the customer's ship fields 6 to 10 are copied, and an
                  ' empty ShipAttn follows the first one so the layout matches the MiraLix
                  ' address below.
                  If .Fields("ShipToCustomer").Value Then
                     ' distributor ships direct to customer, so include that
                     ' shipping infomation
                     For bytI = 6 To 10
                        ' POShipID, RequiredShipDate are added at the distributor's;
                        ' Add an "empty" attn field for portability to other formats
                        strMsg = strMsg & Space(6) & "<" & _
                           .Fields(bytI).Name & ">" & System.Security.SecurityElement.Escape(.Fields(bytI).Value & "") & _
                           "</" & .Fields(bytI).Name & ">" & vbCrLf
                        If bytI = 6 Then
                           strMsg = strMsg & Space(6) & "<ShipAttn></ShipAttn>" & vbCrLf
                        End If
                     Next
                  Else
                     ' ship to Miralix
                     strMsg = strMsg & Space(6) & "<ShipName>MiraLix Consumer Electronics</ShipName>" & vbCrLf
                     strMsg = strMsg & Space(6) & "<ShipAttn>Receiving Dept.</ShipAttn>" & vbCrLf
                     strMsg = strMsg & Space(6) & "<ShipAddress>200 Example Avenue</ShipAddress>" & vbCrLf
                     strMsg = strMsg & Space(6) & "<ShipCity>Springfield</ShipCity>" & vbCrLf
                     strMsg = strMsg & Space(6) & "<ShipState>ST</ShipState>" & vbCrLf
                     strMsg = strMsg & Space(6) & "<ShipZIPCode>00000</ShipZIPCode>" & vbCrLf
                     strMsg = strMsg & Space(6) & "<ShipPhone>555-0101</ShipPhone>" & vbCrLf
                  End If
                  strMsg = strMsg & "   </ShippingAddr>" & vbCrLf
               End With
               ' Add the line items
               strMsg = strMsg & "   <LineItems>" & vbCrLf
               With rstLI
                  While Not .EOF
                     strMsg = strMsg & Space(6) & "<Item>" & vbCrLf
                     ' Every POLineItems column except the first, PurchID, goes into each Item.
                     For bytI = 1 To .Fields.Count - 1
                        strMsg = strMsg & Space(9) & "<" & _
                           .Fields(bytI).Name & ">" & .Fields(bytI).Value & _
                           "</" & .Fields(bytI).Name & ">" & vbCrLf
                     Next
                     strMsg = strMsg & Space(6) & "</Item>" & vbCrLf
                     .MoveNext()
                  End While
               End With

               strMsg = strMsg & "   </LineItems>" & vbCrLf
               ' Add the customer invoice if ShipToCustomer = True
               ' Otherwise, invoice will be generated by MiraLix
               ' Customer invoice is stored in CustInvoice field of PurchaseOrders
               With rstPO
                  ' The customer invoice is included only with direct shipments.
                  If rstPO.Fields("ShipToCustomer").Value Then
                     ' Unescape the apostrophes.
                     strMsg = strMsg & Replace(rstPO.Fields("CustInvoice").Value, "''", "'")
                  Else
                  End If
               End With
               ' Close the XML doc.
               strMsg = strMsg & vbCrLf & "</PurchaseOrder>" & vbCrLf
            End If
         End If
      End If

      ' Send the purchase order and check the result
      strMsg = System.Text.RegularExpressions.Regex.Replace(strMsg, "&(?!(amp|lt|gt|quot|apos);)", "and")
      With doc
         .resolveExternals = False
         .loadXML(strMsg)
         ' The order is sent only when the assembled document parses.
         If .parseError.errorCode = 0 Then
            Select Case strDistID
               Case "AlphaDist"
                  strMsg = objAlpha.PlaceOrder(strDistServer, strDistID, strDistUser, strDistPwd, strMsg, blnUseWS)
               Case "BetaDist"
                  strMsg = objBeta.PlaceOrder(strDistServer, strDistID, strDistUser, strDistPwd, strMsg, blnUseWS)
               Case "GarveVan"
                  strMsg = objGamma.PlaceOrder(strDistServer, strDistID, strDistUser, strDistPwd, strMsg, blnUseWS)
               Case Else
            End Select
            If blnUseWS = True Then
               strTemp = strMsg
               ' A Web service reply must itself parse as XML. Len(strFile) = 0 means no earlier
               ' step stored an error.
               If Err.Number = 0 And Len(strFile) = 0 Then
                  ' Insure that we got a valid PO response here.
                  .loadXML(strTemp)
                  If .parseError.errorCode = 0 Then
                     strFile = strTemp
                  Else
                     strFile = "Error: Parse error '" & .parseError.reason & _
                        "' in response document from " & strDistID & "."
                  End If
               ElseIf Err.Number <> 0 Then
                  strFile = "ERROR: " & Err.Description
               End If
            Else
               ' The MTS version doesn't use Web Services.
               If Err.Number = 0 Then
                  strFile = strMsg
               Else
                  strFile = "ERROR: " & Err.Description
               End If
            End If
         Else
            strFile = "Error: Parse error '" & .parseError.reason & _
               "' in order document."
         End If
      End With

      SendPurchaseOrder = strFile

   End Function

   ''' <summary>
   ''' Numeric values also come back quoted, and SQL Server converts them to the column type.
   ''' </summary>
   Private Function SqlText(ByVal varValue As Object) As String
      ' Returns a value as a SQL string literal with its apostrophes doubled.
      Return "'" & Replace(CStr(varValue), "'", "''") & "'"
   End Function
End Class
