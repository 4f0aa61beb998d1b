Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Data.SqlClient

Public Class clsTestForm
    Inherits System.Web.UI.Page

    Private strCustServer As String
    Private strCustUser As String
    Private strCustPwd As String
    Private strProdServer As String
    Private strProdUser As String
    Private strProdPwd As String
    Private strNetServer As String
    Private strNetUser As String
    Private strNetPwd As String
    Private strNetIP As String

    Private strAlphaServer As String
    Private strAlphaUser As String
    Private strAlphaPwd As String
    Private strAlphaIP As String

    Private strBetaServer As String
    Private strBetaUser As String
    Private strBetaPwd As String
    Private strBetaIP As String

    Private strGammaServer As String
    Private strGammaUser As String
    Private strGammaPwd As String
    Private strGammaIP As String

    Private strCustConn As String
    Private strProdConn As String
    Private strNetConn As String
    Private strAlphaConn As String
    Private strBetaConn As String
    Private strGammaConn As String

    Private blnUseWS As Boolean
    Private blnUseMiraLix As Boolean
    Private blnUseADODB As Boolean

    Private strSQL As String

    Private lngOrderID As Integer
    Private lngCustID As Integer
    Private bytCardID As Byte
    Private strCardNumber As String
    Private strCardType As String
    Private strCardName As String
    Private strExpDate As String
    Private strZipCode As String
    Private blnSalesTax As Boolean

    Private curOrderTotal As Decimal
    Private curItemsTotal As Decimal
    Private curShipCharge As Decimal
    Private blnPartShipOK As Boolean
    Private blnGetUPSCharge As Boolean

    Private intCtr As Short
    Private blnIsBulk As Boolean
    Private lngCompleted As Integer
    Private sngTotalTime As Single
    Private sngTimer As Single

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        ' ***** IMPORTANT *****
        ' Before using aspTestForm:
        ' 1. Go to Properties and change StartURL to testform.aspx
        ' 2. Save your changes to Web.config
        ' 3. Set a breakpoint at the beginning of Page_Load
        ' 4. Run; Visual Basic starts ASP.NET and hits your breakpoint
        ' 5. Press F5 to continue

        ' ***** Data *****
        ' These variables store the server, logon info needed to connect
        ' to everything we need in the demo
        strCustServer = "(LOCAL)"
        strCustUser = "CustUser"
        strCustPwd = "CUST_PASSWORD"

        strProdServer = "(LOCAL)"
        strProdUser = "ProdUser"
        strProdPwd = "PROD_PASSWORD"

        strNetServer = "(LOCAL)"
        strNetUser = "NetUser"
        strNetPwd = "NET_PASSWORD"
        strNetIP = "203.0.113.10"

        strAlphaServer = "(LOCAL)"
        strAlphaUser = "AlphaUser"
        strAlphaPwd = "ALPHA_PASSWORD"
        strAlphaIP = "203.0.113.10"

        strBetaServer = "(LOCAL)"
        strBetaUser = "BetaUser"
        strBetaPwd = "BETA_PASSWORD"
        strBetaIP = "203.0.113.10"

        strGammaServer = "(LOCAL)"
        strGammaUser = "GammaUser"
        strGammaPwd = "GAMMA_PASSWORD"
        strGammaIP = "203.0.113.10"

        ' Compose the connection string to the IXVERA_Cust database
        strCustConn = "Data Source=" & strCustServer & _
            ";Initial Catalog=IXVERA_Cust;UID=" & strCustUser & ";PWD=" & _
            strCustPwd

        ' Compose the connection string to the IXVERA_Prod database
        strProdConn = "Data Source=" & strProdServer & _
            ";Initial Catalog=IXVERA_Prod;UID=" & strProdUser & ";PWD=" & _
            strProdPwd

        strNetConn = "Data Source=" & strNetServer & _
            ";Initial Catalog=OMB_Network;UID=" & strNetUser & ";PWD=" & _
            strNetPwd

        strAlphaConn = "Data Source=" & strAlphaServer & _
            ";Initial Catalog=AlphaDist;UID=" & strAlphaUser & ";PWD=" & _
            strAlphaPwd

        strBetaConn = "Data Source=" & strBetaServer & _
            ";Initial Catalog=BetaDist;UID=" & strBetaUser & ";PWD=" & _
            strBetaPwd

        strGammaConn = "Data Source=" & strGammaServer & _
            ";Initial Catalog=GarveVan;UID=" & strGammaUser & ";PWD=" & _
            strGammaPwd

        txtAction.Text = "Click Create Order to generate a new random order."
        chkUseWS.Visible = True
        blnUseWS = chkUseWS.Checked : blnUseMiraLix = chkUseMiraLix.Checked : blnGetUPSCharge = chkGetUPS.Checked : strZipCode = txtZipCode.Text

    End Sub

    Private Sub cmdNewOrder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewOrder.Click

        Dim objAddOrder As New clsAddOrder
        Dim strMessage As String
        Dim bytUBound As Byte
        Dim bytLineItemID As Byte
        Dim cnCustConn As New SqlClient.SqlConnection
        Dim cmCust As SqlClient.SqlCommand
        Dim drCust As SqlClient.SqlDataReader = Nothing
        Dim cnProdConn As New SqlClient.SqlConnection
        Dim cmProd As SqlClient.SqlCommand
        Dim drProd As SqlClient.SqlDataReader = Nothing
        Dim curItemPrice As Decimal
        Dim bytOutsourced As Byte
        Dim bytStatusID As Byte
        Dim strItemSKU As String
        Dim curNetPrice As Decimal
        Dim dtmReqdShipDate As Date
        Dim bytCount As Byte
        Dim intRndNum As Integer
        Dim bytShipToID As Byte
        Dim intShipTos As Short
        Dim intCardCount As Integer
        Dim dtmToday As Date
        Dim intCounter As Integer

        Dim transOrder As SqlClient.SqlTransaction = Nothing
        Dim cnCust2Conn As New SqlClient.SqlConnection
        Dim blnIsTransact As Boolean
        ' *****************************************************************************
        ' Name       : cmdNewOrder_Click
        ' Purpose    : Adds a new order
        ' Parameters : eventSender, eventArgs
        ' Returns    : None
        ' *****************************************************************************

        ' Mark the beginning of this operation in the trace log (if turned on)
        If Trace.IsEnabled Then
            Trace.Write("Begin New Order")
        End If

        ' Set a flag that determines whether to start a transaction that includes all
        ' updates to the shipping and warehouse databases. If true, each ship or stock
        ' operation is rolled back if any other update fails.
        blnIsTransact = True

        ' Initialize sales tax and partial shipment OK variables to false
        blnSalesTax = False
        blnPartShipOK = False

        ' Start the order timer
        sngTimer = Microsoft.VisualBasic.Timer
        txtTimer.Text = CStr(sngTimer)

        ' Disable downstream controls and blank out form variables
        cmdVerifyCard.Enabled = False
        cmdCheckStock.Enabled = False
        cmdIssueHolds.Enabled = False
        cmdShipOrder.Enabled = False

        txtCardType.Text = ""
        txtCardNumber.Text = ""
        txtVerifyStatus.Text = ""
        txtInStock.Text = ""
        txtNoStock.Text = ""
        txtOutsourced.Text = ""
        txtFreight.Text = ""
        txtHoldAmt.Text = ""
        txtHoldMsg.Text = ""

        ' ********** Define the order details **********
        ' Connect to the customers database
        cnCustConn.ConnectionString = "Data Source=" & strCustServer & _
                ";Initial Catalog=IXVERA_Cust;UID=" & strCustUser & _
                ";PWD=" & strCustPwd
        cnCustConn.Open()

        ' Create a command object
        cmCust = cnCustConn.CreateCommand

        ' Randomize the generator
        Randomize()

        ' Generate a random customer ID between 1000000 and 1025344
        lngCustID = 1000000 + CInt(25344 * Rnd())
        strSQL = "SELECT State, ZIPCode FROM Customers " & _
            "WHERE CustID = " & lngCustID

        ' Execute the Reader
        With cmCust
            .CommandType = CommandType.Text
            .CommandText = strSQL
            drCust = .ExecuteReader
        End With

        ' Make sure cust ID exists in database; keep looping back until you get a
        ' valid customer ID
        intCounter = 0
        Do While drCust.Read = False
            drCust.Close()
            Randomize()
            lngCustID = 1000000 + CInt(25344 * Rnd())
            strSQL = "SELECT State, ZIPCode FROM Customers " & _
                "WHERE CustID = " & lngCustID
            cmCust.CommandText = strSQL
            drCust = cmCust.ExecuteReader
            intCounter += 1
            If intCounter > 100 Then
                drCust.Close()
                cnCustConn.Close()
                Exit Sub    ' Break out of this loop and give up
            End If
        Loop

        ' Display CustID and return the state and zip code for this customer
        txtCustID.Text = CStr(lngCustID)

        ' If this customer is in TX, set the sales tax flag to True
        If drCust.GetString(0) = "TX" Then
            blnSalesTax = True
            chkSalesTax.Checked = True
        Else
            blnSalesTax = False
            chkSalesTax.Checked = False
        End If
        strZipCode = drCust.GetString(1)
        drCust.Close()
        txtZipCode.Text = strZipCode

        ' Get number of cards for this customer
        strSQL = "SELECT COUNT(CustID) from CustCards " & _
            "WHERE CustID = " & lngCustID
        With cmCust
            .CommandText = strSQL
            intCardCount = CShort(.ExecuteScalar)
        End With

        ' Customer ID always has at least 1 card; assign one at random based on the
        ' number of cards returned above
        If intCardCount > 1 Then
            bytCardID = CByte(intCardCount * Rnd())
            If bytCardID < 1 Then bytCardID = 1
        Else
            bytCardID = 1
        End If
        txtCardID.Text = CStr(bytCardID)

        ' Get number of ship-to addresses for this customer
        strSQL = "SELECT COUNT(ShipToID) from ShipAddresses " & _
            "WHERE CustID = " & lngCustID
        With cmCust
            .CommandText = strSQL
            intShipTos = CShort(.ExecuteScalar)
        End With
        If intShipTos > 1 Then
            Randomize()
            bytShipToID = CByte(intShipTos * Rnd())
            If bytShipToID < 1 Then bytShipToID = 1
        Else
            bytShipToID = 1
        End If
        txtShipToID.Text = CStr(bytShipToID)

        ' Get required date. Select dates that have the following probabilities:
        ' 70%     Null
        ' 30%     1 week after ordered date
        Randomize()
        If Rnd() > 0.7 Then
            dtmToday = Today
            dtmReqdShipDate = dtmToday.AddDays(7)
        Else
            dtmReqdShipDate = Date.FromOADate(1)
        End If
        txtReqdShipDate.Text = CStr(dtmReqdShipDate)

        ' Set partial shipments OK to randomly to "Y" or "N"
        Randomize()
        If Rnd() > 0.5 Then
            blnPartShipOK = True
            chkPartialShipmentsOK.Checked = True
        Else
            blnPartShipOK = False
            chkPartialShipmentsOK.Checked = False
        End If

        ' Declare a fixed percent off for the entire order
        bytCount = 11

        ' ********** Add this order and return the OrderID **********
        If blnIsTransact Then
            ' If desired, start a connection and transactions so we can roll back
            ' if any other updates fail
            cnCust2Conn.ConnectionString = "Data Source=" & strCustServer & _
                    ";Initial Catalog=IXVERA_Cust;UID=" & strCustUser & _
                    ";PWD=" & strCustPwd
            cnCust2Conn.Open()
            transOrder = cnCust2Conn.BeginTransaction(IsolationLevel.ReadCommitted)

            ' Call the assembly to add the order header, passing in the transactional
            ' connection object
            lngOrderID = objAddOrder.AddNewOrderConn(cnCust2Conn, transOrder, _
                lngCustID, Now, dtmReqdShipDate, blnPartShipOK, bytCardID, _
                bytShipToID, bytCount, blnSalesTax)
        Else

            ' Call the assembly to add the order header
            lngOrderID = objAddOrder.AddNewOrder( _
                strCustServer, strCustUser, strCustPwd, _
                lngCustID, Now, dtmReqdShipDate, blnPartShipOK, bytCardID, _
                bytShipToID, bytCount, blnSalesTax)
        End If
        txtOrderID.Text = CStr(lngOrderID)

        ' ********** Add the line items **********
        If lngOrderID > 0 Then
            ' Connect to the products database
            cnProdConn.ConnectionString = "Data Source=" & strProdServer & _
                    ";Initial Catalog=IXVERA_Prod;UID=" & strProdUser & _
                    ";PWD=" & strProdPwd
            cnProdConn.Open()
            cmProd = cnProdConn.CreateCommand

            curItemsTotal = 0
            Randomize()
            bytUBound = CByte(1 + Rnd() * 3)

            ' Loop through number of random line items
            For bytLineItemID = 1 To bytUBound
                ' Generate a random number between 1 and 696
                Randomize()
                intRndNum = CInt(1 + Rnd() * 695)

                ' Get product name, etc., based on random item ID
                strSQL = "SELECT SKU, Outsourced, NetPrice FROM Products " & _
                    "WHERE ItemID = " & intRndNum

                ' Execute the Reader
                cmProd.CommandType = CommandType.Text
                cmProd.CommandText = strSQL
                drProd = cmProd.ExecuteReader

                ' If item found, add this item to the line items table
                With drProd
                    If .Read = True Then
                        strItemSKU = drProd.GetString(0)
                        bytOutsourced = CByte(drProd.Item(1))
                        curItemPrice = drProd.GetDecimal(2)
                        If Left(strItemSKU, 3) = "SPK" Then
                            bytStatusID = 2
                        Else
                            bytStatusID = 1
                        End If

                        ' Add this line item
                        If blnIsTransact Then
                            curNetPrice = objAddOrder.AddLineItemConn( _
                                cnCust2Conn, _
                                transOrder, _
                                lngOrderID, _
                                bytLineItemID, _
                                bytStatusID, _
                                strItemSKU, _
                                bytOutsourced, _
                                curItemPrice, _
                                0, _
                                0, _
                                0)
                        Else
                            curNetPrice = objAddOrder.AddLineItem( _
                                strCustServer, _
                                strCustUser, _
                                strCustPwd, _
                                lngOrderID, _
                                bytLineItemID, _
                                bytStatusID, _
                                strItemSKU, _
                                bytOutsourced, _
                                curItemPrice, _
                                0, _
                                0, _
                                0)
                        End If

                        ' If line item was added: 
                        If curNetPrice > 0 Then
                            ' Add dollar amount to items total
                            curItemsTotal = curItemsTotal + curNetPrice
                        Else
                            ' Otherwise, if add failed:
                            If blnIsTransact Then
                                ' Roll back the order header and line items
                                transOrder.Rollback()
                                GoTo Exit_This_Sub
                            End If
                        End If
                    Else
                        ' Otherwise, query didn't return any records
                        If blnIsTransact Then
                            transOrder.Rollback()
                            GoTo Exit_This_Sub
                        End If
                    End If
                    .Close()
                End With
            Next bytLineItemID

            If blnIsTransact Then transOrder.Commit()
            cnCust2Conn.Close()
            ' Display return values in web form
            txtItemsTotal.Text = CStr(curItemsTotal)
            curOrderTotal = 1.05D * curItemsTotal
            If blnSalesTax Then curOrderTotal = curOrderTotal + 0.06D * curItemsTotal
            curOrderTotal = Math.Round(curOrderTotal, 2)

            txtOrderTotal.Text = Format(curOrderTotal, "$#,##0.00")
            cmdVerifyCard.Enabled = True

            ' Display line items in the grid
            FillGrids()

            ' Prompt to verify card on screen (except in bulk mode)
            If Not blnIsBulk Then
                txtAction.Text = "Click Verify Card to check customer credit."
            End If
        Else
            If blnIsTransact Then
                transOrder.Rollback()
            End If
        End If


Exit_This_Sub:
        cnCustConn.Close()
        cnCust2Conn.Close()
        If drProd IsNot Nothing Then drProd.Close()
        cnProdConn.Close()

        If Trace.IsEnabled Then
            Trace.Write("End New Order " & txtOrderID.Text & " - " & CStr(bytLineItemID - 1) & " item(s)")
        End If
    End Sub

    Private Sub cmdVerifyCard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdVerifyCard.Click
        Dim strMessage As String
        Dim bytReturnCode As Byte
        Dim cmCust As SqlClient.SqlCommand
        Dim cnCust As New SqlClient.SqlConnection
        Dim dtmCardExpDate As Date
        Dim objOmegaBank As New OmegaBank.clsOmegaBank
        Dim strServer As String
        Dim intReturnCode As Integer
        Dim drCust As SqlClient.SqlDataReader = Nothing
        Dim objUpdate As New clsUpdateOrder
        Dim objOmegaBankRem As New GalviTra.OmegaWSRem.OmegaBank()
        Dim objOmegaBankADO As New GalviTra.OmegaWSADO.OmegaBank()

        On Error Resume Next

        ' *****************************************************************************
        ' Name       : cmdVerifyCard_Click
        ' Purpose    : Verifies that the credit card is valid and active
        ' Parameters : eventSender, eventArgs
        ' Returns    : None
        ' *****************************************************************************

        If Trace.IsEnabled Then
            strMessage = "Begin Verify Card"
            If chkUseWS.Checked Then
                If chkUseMiraLix.Checked Then
                    strMessage = strMessage & " - Remote bankserver.example services"
                Else
                    strMessage = strMessage & " - Local XML Web services"
                End If
            Else
                strMessage = strMessage & " - Local components"
            End If
            Trace.Write(strMessage)
        End If

        ' Disable downstream controls
        cmdVerifyCard.Enabled = False

        lngOrderID = CInt(txtOrderID.Text)
        lngCustID = CInt(txtCustID.Text)
        bytCardID = CByte(txtCardID.Text)

        strMessage = Mid$(txtOrderTotal.Text, 2)
        curOrderTotal = CDec(Replace(strMessage, ",", ""))

        strZipCode = txtZipCode.Text
        strSQL = "SELECT CardNumber, CardType, CardName, " & _
            "ExpDate FROM CustCards WHERE CustID = " & lngCustID & _
            " AND CardID = " & bytCardID
        cnCust.ConnectionString = "Data Source=" & strCustServer & _
                ";Initial Catalog=IXVERA_Cust;UID=" & strCustUser & _
                ";PWD=" & strCustPwd
        cnCust.Open()
        cmCust = cnCust.CreateCommand()
        With cmCust
            .CommandType = CommandType.Text
            .CommandText = strSQL
            drCust = .ExecuteReader
        End With

        With drCust
            ' Test the card on the network database (OMB_Network)
            ' Read again to get the card number, etc.
            If .Read Then
                dtmCardExpDate = .GetDateTime(3)
                If DateDiff(DateInterval.Day, Today, dtmCardExpDate) < 7 Then
                    strMessage = lngOrderID & " Unable to process: Card expires in " & _
                        DateDiff(DateInterval.Day, Today, dtmCardExpDate) & " days (13)."
                    .Close()
                Else
                    strCardNumber = .GetString(0)
                    strCardType = .GetString(1)
                    strCardName = .GetString(2)
                    txtCardName.Text = strCardName
                    strExpDate = .Item(3).ToString
                    txtExpDate.Text = strExpDate
                    .Close()

                    ' Call the network assembly
                    If chkUseWS.Checked Then
                        If chkUseMiraLix.Checked Then
                            strServer = "bankserver.example"
                            strMessage = objOmegaBankRem.VerifyOrHold(strServer, _
                                strNetUser, strNetPwd, 151203, lngOrderID, _
                                strCardType, strCardNumber, strCardName, _
                                strZipCode, strExpDate, curOrderTotal, False, blnUseWS)
                        Else
                            strServer = strNetServer
                            strMessage = objOmegaBankADO.VerifyOrHold(strServer, _
                                strNetUser, strNetPwd, 151203, lngOrderID, _
                                strCardType, strCardNumber, strCardName, _
                                strZipCode, strExpDate, curOrderTotal, False, blnUseWS)
                        End If
                    Else
                        strMessage = objOmegaBank.VerifyOrHold(strNetServer, _
                            strNetUser, strNetPwd, 151203, lngOrderID, _
                            strCardType, strCardNumber, strCardName, _
                            strZipCode, strExpDate, curOrderTotal, False, blnUseWS)
                    End If
                    If InStr(UCase$(strMessage), "ERROR") > 0 Then
                        If InStr(strMessage, "(") > 0 Then
                            strMessage = Left$(strMessage, CInt(InStr(strMessage, "(") - 1))
                        End If
                    ElseIf Err.Number <> 0 Then
                        strMessage = Err.Description
                    End If
                End If
            Else
                strMessage = lngOrderID & " Error: Card not found in database. (0)"
                strCardType = "????"
                strCardNumber = "??????????"
                .Close()
            End If

            ' A failed database or bank call changes nothing; the card can be verified again.
            If Err.Number <> 0 Then
                txtVerifyStatus.Text = lngOrderID & " Error: " & Err.Description
                cmdVerifyCard.Enabled = True
                GoTo Exit_Verify_Card
            End If

            txtVerifyStatus.Text = strMessage
            txtCardType.Text = strCardType
            txtCardNumber.Text = strCardNumber

            If InStr(strMessage, "(") > 0 Then
                strSQL = Mid$(strMessage, CInt(InStr(strMessage, "(") + 1))
                If InStr(strSQL, ")") > 0 Then
                    strSQL = Left$(strSQL, CInt(InStr(strSQL, ")") - 1))
                    bytReturnCode = CByte(strSQL)
                Else
                    bytReturnCode = 0
                End If
            Else
                bytReturnCode = 0
            End If

            intReturnCode = objUpdate.UpdateOrderStatus(strCustServer, _
            strCustUser, strCustPwd, lngOrderID, bytReturnCode, strMessage, 0)

            If bytReturnCode = 12 Then
                ' Enable downstream controls except when called in a loop
                cmdCheckStock.Enabled = True
                If Not blnIsBulk Then
                    txtAction.Text = "Click Check Stock to verify inventory; apply out-of-stock business rules."
                End If
            Else
                ' Disable downstream controls
                cmdCheckStock.Enabled = False

                ' Delete line items
                intReturnCode = objUpdate.DeleteLineItem(strCustServer, _
                    strCustUser, strCustPwd, lngOrderID, 0)
                If intReturnCode > 0 Then
                    txtAction.Text = "Send cancel e-mail to customer; " & _
                        intReturnCode & " line items deleted."
                ElseIf intReturnCode = -1 Then
                    txtAction.Text = "Error: Can't connect to Customers database."
                ElseIf intReturnCode = -2 Then
                    txtAction.Text = "Error: Can't execute DELETE query."
                ElseIf intReturnCode = 0 Then
                    txtAction.Text = "Error: No line items found to delete."
                End If

            End If
            FillGrids()
            .Close()
        End With
Exit_Verify_Card:
        cnCust.Close()

        If Trace.IsEnabled Then
            strMessage = "End Verify Card - "
            If bytReturnCode = 12 Then
                strMessage = strMessage & "Authorized"
            Else
                strMessage = strMessage & "Declined"
            End If
            Trace.Write(strMessage)
        End If
    End Sub

    Private Sub cmdCheckStock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCheckStock.Click
        ' Callback procedure for clicking Check Stock button.
        ' Main routine calls sub procedure to check in stock and handle any OSDs.
        ' *****************************************************************************
        ' Name       : cmdCheckStock_Click
        ' Purpose    : Checks inventory to ensure availability
        ' Parameters : eventSender, eventArgs
        ' Returns    : None
        ' *****************************************************************************

        ' Mark the beginning of the check stock routine
        If Trace.IsEnabled Then
            Trace.Write("Begin Check Stock")
        End If

        ' Call the sub that checks or holds inventory, and handles out-of-stock cases.
        CheckOrHoldStock(False, 0, "", blnGetUPSCharge)

        ' Mark the end of each check stock operation
        If Trace.IsEnabled Then
            Trace.Write("End Check Stock - " & txtInStock.Text & _
                " in stock; " & txtNoStock.Text & " no stock; " & _
                txtOutsourced.Text & " outsourced")
        End If
    End Sub

    Private Sub CheckOrHoldStock(ByVal blnCommit As Boolean, _
    ByVal lngHoldTransID As Integer, _
    ByVal strTransactMsg As String, _
    ByVal blnGetUPSCharge As Boolean)
        ' *****************************************************************************
        ' Name       : CheckOrHoldStock
        ' Purpose    : Checks inventory to ensure availability
        ' Parameters : blnCommit - Flag that tells this routine whether the operation
        '                 at hand is to do a temporary hold or commit
        '              lngHoldTransID - Transaction ID returned after a credit card hold
        '                          has been issued
        '              strTransactMsg - Complete message for the card hold, e.g.,
        '                          "Transaction 12345 successful (0)"
        '              blnGetUPSCharge - If True, fetch the UPS shipping charge
        '                           (slows process considerably)
        ' Returns    : None
        ' *****************************************************************************
        Dim strLineItemDetails(,) As String
        Dim bytCtr As Byte
        Dim cmCust As SqlClient.SqlCommand
        Dim cnCust As New SqlClient.SqlConnection
        Dim blnInStock As Boolean
        Dim intStockResults As Short
        Dim intUpdateStatus As Integer
        Dim drCust As SqlClient.SqlDataReader = Nothing
        Dim objFulfill As New clsFulfillOrder
        Dim blnPastLimit As Boolean
        Dim strZip As String
        Dim strUpsResponse As String
        Dim strNewStatus As String
        Dim bytNewStatusID As Byte
        Dim objUpdate As New clsUpdateOrder
        Dim objFreight As New clsShipCost

        ReDim strLineItemDetails(5, 3)
        lngOrderID = CInt(txtOrderID.Text)
        curItemsTotal = CDec(txtItemsTotal.Text)

        ' Get number of line items in this order
        cnCust.ConnectionString = "Data Source=" & strCustServer & _
                    ";Initial Catalog=IXVERA_Cust;UID=" & strCustUser & _
                    ";PWD=" & strCustPwd
        cnCust.Open()
        cmCust = cnCust.CreateCommand

        With cmCust
            .CommandType = CommandType.Text
            .CommandText = "SELECT SKU, Quantity FROM LineItems " & _
                        "WHERE OrderID = " & lngOrderID
            drCust = .ExecuteReader
        End With

        bytCtr = 0
        With drCust
            Do While .Read
                bytCtr += 1
            Loop
            .Close()
        End With

        ReDim strLineItemDetails(bytCtr, 3)
        bytCtr = 0
        ' Get list of SKUs for this order
        drCust = cmCust.ExecuteReader

        With drCust
            Do While .Read
                strLineItemDetails(bytCtr, 0) = .GetString(0)
                strLineItemDetails(bytCtr, 1) = .Item(1).ToString
                bytCtr += 1
            Loop
            .Close()
        End With

        ' Now have product database return new info (in-stock status, outsourced status,
        ' weight), passing a pointer to this array.
        ' If committing, commit the held items and return remaining In Stock quantity
        ' and outsourced flag. Otherwise just check inventory for any items, and
        ' return a flag and current quantity for each item
        intStockResults = objFulfill.CheckOrCommit(strProdServer, strProdUser, strProdPwd, _
            strLineItemDetails, blnCommit, blnUseWS, blnUseMiraLix, blnUseADODB)

        If intStockResults < 1 Then
            ' If the stock failed check (e.g., server error), suspend this order and look at
            ' it later
            intStockResults = SuspendOrder(99, "Error checking stock (" & _
                intStockResults & ")")
            GoTo Exit_This_Sub
        End If

        ' Reinitialize In Stock, Outsourced, and Freight counters
        txtInStock.Text = "0"
        txtNoStock.Text = "0"
        txtOutsourced.Text = "0"
        txtFreight.Text = "0"
        blnInStock = True
        blnPastLimit = False

        For bytCtr = 0 To UBound(strLineItemDetails, 1) - 1
            Select Case strLineItemDetails(bytCtr, 2)
                Case "Yes"
                    txtInStock.Text = CStr(Val(txtInStock.Text) + 1)
                Case "No"
                    txtNoStock.Text = CStr(Val(txtNoStock.Text) + 1)

                    ' If this item is out of stock, record this fact
                    blnInStock = False
                Case ""
                Case Else
                    ' Outsourced. Update Items record for this order/item
                    ' to indicate where this item will be ordered from this item,
                    ' and update the status of this item to 22
                    strSQL = "UPDATE LineItems SET " & _
                        "OrderFrom = @OrderFrom" & _
                        ", StatusID = 22 " & _
                        "WHERE OrderID = " & lngOrderID & " AND " & _
                        "ItemID = " & bytCtr + 1
                    With cmCust
                        .CommandText = strSQL
                        .Parameters.Clear()
                        .Parameters.AddWithValue("@OrderFrom", strLineItemDetails(bytCtr, 2))
                        intUpdateStatus = .ExecuteNonQuery
                        .Parameters.Clear()
                    End With
                    If intUpdateStatus = 1 Then
                        txtOutsourced.Text = CStr(Val(txtOutsourced.Text) + 1)
                    Else
                        txtOutsourced.Text = "X"
                    End If
            End Select

            ' If the item weighs more than 50 lb, set flag for total weight to
            ' True
            If CSng(strLineItemDetails(bytCtr, 3)) > 50 Then
                blnPastLimit = True
            End If
        Next

        blnPartShipOK = chkPartialShipmentsOK.Checked

        If blnInStock Or bytCtr > 1 And blnPartShipOK Then
            ' Fetch UPS shipping options and cost. If necessary, divide the packages
            If InStr(strZipCode, "-") > 0 Then
                strZip = Left$(strZipCode, InStr(strZipCode, "-") - 1)
            Else
                strZip = strZipCode
            End If
            curShipCharge = 0
            For bytCtr = 0 To UBound(strLineItemDetails, 1) - 1
                If blnGetUPSCharge And _
                CShort(strLineItemDetails(bytCtr, 3)) < 50 Then
                    strUpsResponse = objFreight.GetUpsCost("GND", _
                        strZip, CShort(CShort(strLineItemDetails(bytCtr, 3)) + 1))

                    ' The ups fetch routine returns a text message if the cost is zero. So
                    ' if the returned value is numeric and greater than zero, set the
                    ' status to "Order to Warehouse; inventory committed.  Otherwise, we
                    ' can't get the shipping charge and need to suspend the order. Put an
                    ' error message in Action.
                    If Val(strUpsResponse) > 0 Then
                        curShipCharge = curShipCharge + CDec(Val(strUpsResponse))
                    Else
                        txtAction.Text = strUpsResponse & " (suspend order)"
                        txtFreight.Text = ""
                        strNewStatus = "UPS: " & strUpsResponse
                        intUpdateStatus = SuspendOrder(99, strNewStatus)
                        GoTo Exit_This_Sub
                    End If
                Else
                    If blnGetUPSCharge Then txtAction.Text = "Requires truck shipment ($.50/lb)"
                    ' If weight too high, assign a freight rate
                    curShipCharge = curShipCharge + CDec(0.5 * CSng(strLineItemDetails(bytCtr, 3)) * CSng(strLineItemDetails(bytCtr, 1)))
                End If
            Next
            txtFreight.Text = Format(curShipCharge, "$###0.00")

            ' Set a flag that we have enough inventory to fulfill,
            ' including any partial shipments. Update this order's
            ' status if needed.
            If blnCommit Then
                ' Committing stock (card hold was successful)
                bytNewStatusID = 31
                strNewStatus = "Order to Warehouse (Committed)"
            Else
                If blnInStock Then
                    ' In stock
                    bytNewStatusID = 21
                    strNewStatus = "Inventory checked"
                Else
                    ' Partial shipment OK
                    bytNewStatusID = 25
                    strNewStatus = "Partial shipment OK"
                End If
            End If

            ' Update order status
            If blnCommit Then
                intUpdateStatus = objUpdate.UpdateOrderStatus(strCustServer, _
                    strCustUser, strCustPwd, lngOrderID, _
                    bytNewStatusID, strTransactMsg, lngHoldTransID)
            Else
                intUpdateStatus = objUpdate.UpdateOrderStatus(strCustServer, _
                    strCustUser, strCustPwd, lngOrderID, _
                    bytNewStatusID, CStr(lngOrderID) & " " & strNewStatus, lngHoldTransID)
            End If

            If intUpdateStatus > 0 Then
                ' If we are committing stock (i.e., card hold was successful), set
                ' hold status and order total (items plus shipping cost)

                curOrderTotal = curItemsTotal
                If chkSalesTax.Checked Then
                    blnSalesTax = True
                    curOrderTotal = curOrderTotal * 1.06D
                Else
                    blnSalesTax = False
                End If
                curOrderTotal = Math.Round(curOrderTotal + curShipCharge, 2)

                txtHoldAmt.Text = Format(curOrderTotal, "$#,##0.00")
                txtOrderTotal.Text = txtHoldAmt.Text
                ' Prompt to Issue Holds on screen (except in bulk mode)
                If Not blnIsBulk Then
                    txtAction.Text = "Click Card/Item Hold to apply credit card hold and commit inventory"
                End If
                cmdIssueHolds.Enabled = True
                cmdCheckStock.Enabled = False
            Else
                ' If the update failed, suspend this order and look at it later
                intUpdateStatus = SuspendOrder(99, "Error updating order status (" & _
                    intUpdateStatus)
            End If

        Else

            txtFreight.Text = ""
            ' If we get this far, at least one item is partially or fully
            ' out of stock and the order CAN'T be filled. (This happens 
            ' once in awhile when the user edits the quantity of an in-stock
            ' item to an amount that exceeds the quantity on hand.) Present 
            ' these options:
            'a) Send cancel e-mail to customer; zero total
            'b) Send backorder (full backorders awaiting a supervisor's approval) email
            ' to customer; reschedule
            'c) Call customer (not a real option since we don't have a call center)
            'd) Send partial shipment; backorder out-of-stock items
            txtAction.Text = "Item out of stock; send e-mail to customer (suspend order)"
            strNewStatus = "Item out of stock, request partial shipment"
            bytNewStatusID = 23  'Awaiting backorder rep (full order)

            intUpdateStatus = SuspendOrder(bytNewStatusID, strNewStatus)

        End If

Exit_This_Sub:
        cnCust.Close()
        'Disable this control - except in bulk mode, don't let them recheck stock 
        'once we are past this step
        cmdCheckStock.Enabled = False

        ' Display line items in the grid
        FillGrids()
    End Sub

    Private Sub cmdIssueHolds_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIssueHolds.Click
        ' Callback procedure for clicking Issue Holds button.
        ' Declares the remainder of the variables needed to pass to this object.
        ' Main routine calls subroutine that requests both procedures (credit card
        ' hold request & remaining status update).
        Dim objOmegaBank As New OmegaBank.clsOmegaBank
        Dim strServer As String
        Dim intNewStatus As Short
        Dim strMessage As String
        Dim intTransID As Integer
        Dim strTransID As String
        Dim strAction As String
        Dim objOmegaBankRem As GalviTra.OmegaWSRem.OmegaBank = New GalviTra.OmegaWSRem.OmegaBank
        Dim objOmegaBankADO As GalviTra.OmegaWSADO.OmegaBank = New GalviTra.OmegaWSADO.OmegaBank

        ' *****************************************************************************
        ' Name       : cmdIssueHolds_Click
        ' Purpose    : Puts credit card and inventory holds
        ' Parameters : eventSender, eventArgs
        ' Returns    : None
        ' *****************************************************************************

        strAction = "End Issue Holds - "

        ' *** Update the order status. This depends on the results of the Omega Bank
        ' call: if we got an approval, set the status to Inventory checked, if a decline,
        ' set the status to Suspended

        ' Mark the beginning of this operation in the trace log (if turned on)
        If Trace.IsEnabled Then
            Trace.Write("Begin Credit Card and Inventory Holds")
        End If

        ' Set variables with user-entered data
        lngOrderID = CInt(txtOrderID.Text)

        strCardType = txtCardType.Text
        strCardNumber = txtCardNumber.Text
        strCardName = txtCardName.Text
        strExpDate = txtExpDate.Text
        strZipCode = txtZipCode.Text

        strMessage = Mid$(txtOrderTotal.Text, 2)
        curOrderTotal = CDec(Replace(strMessage, ",", ""))

        ' Call the network assembly
        If chkUseWS.Checked Then
            If chkUseMiraLix.Checked Then
                strServer = "bankserver.example"
                strMessage = objOmegaBankRem.VerifyOrHold(strServer, _
                strNetUser, strNetPwd, 151203, lngOrderID, _
                strCardType, strCardNumber, strCardName, _
                strZipCode, strExpDate, curOrderTotal, True, blnUseWS)
            Else
                strServer = strNetServer
                strMessage = objOmegaBankADO.VerifyOrHold(strServer, _
                strNetUser, strNetPwd, 151203, lngOrderID, _
                strCardType, strCardNumber, strCardName, _
                strZipCode, strExpDate, curOrderTotal, True, blnUseWS)
            End If
        Else
            strMessage = objOmegaBank.VerifyOrHold(strNetServer, _
            strNetUser, strNetPwd, 151203, lngOrderID, _
            strCardType, strCardNumber, strCardName, _
            strZipCode, strExpDate, curOrderTotal, True, blnUseWS)
        End If


        If Err.Number <> 0 Then
            strMessage = Err.Description
        End If
        txtHoldMsg.Text = strMessage

        ' New in this sub procedure:
        ' If OmegaBank call is successful, this sub procedure calls another
        ' sub, setting the flag to try to commit inventory while the
        ' credit card hold is active.
        If InStr(strMessage, " TRID ") = 0 Then
            ' Card not approved; suspend order (99)
            If Val(strMessage) > 0 Then
                strMessage = Mid$(strMessage, InStr(strMessage, " ") + 1)
            End If
            intNewStatus = SuspendOrder(99, strMessage)
            strAction = strAction & "Credit card hold failed"
            txtAction.Text = "Credit card hold failed (suspend order)"
        Else
            ' ******* Card approved *******
            ' Get the transaction ID and pass it to the check/commit stock sub procedure
            strTransID = Mid$(strMessage, InStr(strMessage, " TRID ") + 6)
            strTransID = Left$(strTransID, InStr(strTransID, " ") - 1)
            intTransID = CInt(strTransID)

            ' Call check/commit stock sub, passing the flag to commit inventory
            ' We're hoping that enough stock is on hand for any out-of-stock
            ' goods that we already checked, but currently not committed
            CheckOrHoldStock(True, intTransID, strMessage, blnGetUPSCharge)
            If txtOutsourced.Text = "0" Then
                strAction = strAction & "Stock committed and card hold applied"
            Else
                strAction = strAction & "Stock committed/checked; card hold applied"
            End If

        End If

        ' Disable downstream controls
        cmdIssueHolds.Enabled = False

        ' Enable downstream controls when the hold was applied
        cmdShipOrder.Enabled = InStr(strMessage, " TRID ") > 0

        ' Display line items in the grid
        FillGrids()

        ' Prompt to ship order on screen (except in bulk mode)
        If Not blnIsBulk And cmdShipOrder.Enabled Then
            txtAction.Text = "Click Ship/Bill Order to ship item(s) and charge card"
        End If

        ' Mark the end of this operation in the trace log (if turned on)
        If Trace.IsEnabled Then
            Trace.Write(strAction)
        End If
    End Sub

    Private Sub cmdShipOrder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShipOrder.Click
        ' Callback procedure for clicking Ship/Bill Order button.
        ' Sets the neede objects and initializes the needed variables  before calling
        ' main routine, which does the actual ship & bill functions.
        Dim objFulfill As New clsFulfillOrder
        Dim strActionMsg As String

        ' *****************************************************************************
        ' Name       : cmdShipOrder_Click
        ' Purpose    : Gets UPS shipping charge, ships, and charges card
        ' Parameters : eventSender, eventArgs
        ' Returns    : None
        ' *****************************************************************************

        ' Mark the beginning of this operation in the trace log (if turned on)
        If Trace.IsEnabled Then
            Trace.Write("Begin Ship Order")
        End If

        lngOrderID = CInt(txtOrderID.Text)

        strCardNumber = txtCardNumber.Text

        blnGetUPSCharge = chkGetUPS.Checked

        strActionMsg = objFulfill.ShipItems(strCustServer, _
                strCustUser, strCustPwd, strProdServer, _
                strProdUser, strProdPwd, strNetServer, _
                strNetUser, strNetPwd, strNetIP, lngOrderID, _
                strCardNumber, blnGetUPSCharge, blnUseWS, blnUseMiraLix, blnUseADODB)

        txtAction.Text = strActionMsg

        ' If the ship/bill routine returned an order total, rewrite and resave it
        If InStr(strActionMsg, "$") > 0 Then
            strActionMsg = Mid$(strActionMsg, InStr(strActionMsg, "$"))
            strActionMsg = Left$(strActionMsg, InStr(strActionMsg, ";") - 1)
            txtOrderTotal.Text = strActionMsg
            txtHoldAmt.Text = strActionMsg
        End If

        ' Display line items in the grid
        FillGrids()

        ' Calculate order timing values - each time an order is completed add 1 to 
        ' Completed, then add this order's elapsed time to Total time, then calculate
        ' average time. If order is aborted, the order's elapsed time is lost 
        ' (but can be calculated manually, e.g., total average time for all completed
        '  and aborted orders)
        If Microsoft.VisualBasic.Timer > CSng(txtTimer.Text) And cmdHaltBulk.Enabled Then
            ' Convert empty text fields to numbers
            If Val(txtTimer.Text) = 0 Then
                txtTimer.Text = "0"
            End If
            If Val(txtCompleted.Text) = 0 Then
                txtCompleted.Text = "0"
            End If
            If Val(txtTotalTime.Text) = 0 Then
                txtTotalTime.Text = "0"
            End If

            ' Now do the calculation
            sngTimer = CSng(Microsoft.VisualBasic.Timer) - CSng(txtTimer.Text)
            txtAction.Text = txtAction.Text & " - " & Format$(sngTimer, "#0.000") & " secs."

            lngCompleted = CInt(txtCompleted.Text)
            lngCompleted = lngCompleted + 1
            txtCompleted.Text = CStr(lngCompleted)

            sngTotalTime = CSng(txtTotalTime.Text)
            sngTotalTime = sngTotalTime + sngTimer
            txtTotalTime.Text = CStr(sngTotalTime)
        End If

        ' Disable downstream controls
        cmdShipOrder.Enabled = False

        ' Mark the end of this operation in the trace log (if turned on)
        If Trace.IsEnabled Then
            Trace.Write("End Ship Order - Order complete")

        End If
    End Sub

    Private Sub FillGrids()

    End Sub

    Private Sub chkGetUPS_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGetUPS.CheckedChanged
        If chkGetUPS.Checked Then
            blnGetUPSCharge = True
        Else
            blnGetUPSCharge = False
        End If
    End Sub

    Private Sub chkUseWS_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseWS.CheckedChanged
        If Not chkUseWS.Checked Then
            blnUseWS = False
            chkUseMiraLix.Visible = False
        Else
            blnUseWS = True
            chkUseMiraLix.Visible = True
        End If
    End Sub

    Private Sub chkUseMiraLix_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseMiraLix.CheckedChanged
        If Not chkUseMiraLix.Checked Then
            blnUseMiraLix = False
        Else
            blnUseMiraLix = True
        End If
    End Sub

    Private Function SuspendOrder(ByVal bytStatus As Byte, _
    ByVal strReason As String) As Short

        Dim objSuspend As New clsUpdateOrder
        Dim intReturnCode As Short
        ' *****************************************************************************
        ' Name       : SuspendOrder
        ' Purpose    : Suspends an order that has been put on hold
        ' Parameters : bytStatus - Order status to suspend the order under
        '              strReason - Text description being passed to the suspend order
        '                          status update
        ' Returns    : intReturnCode - result of suspend order status update
        '                     0 or positive:  Success (update was done), n records updated
        '                     -1  Couldn't create comm object
        '                     -2  Couldn't execute the update query
        ' *****************************************************************************

        intReturnCode = objSuspend.UpdateOrderStatus(strCustServer, _
            strCustUser, strCustPwd, lngOrderID, bytStatus, CStr(lngOrderID) & " " & strReason, 0)

        Return intReturnCode
    End Function

    Private Sub cmdBulkOrders_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBulkOrders.Click
        lngCompleted = 0
        sngTotalTime = 0

        ' Disable Initialize and Create Order buttons until run is over
        cmdHaltBulk.Enabled = True
        cmdNewOrder.Enabled = False
        cmdInitialize.Enabled = False

        ' Set flag that indicates that we are cycling thru orders automagically
        blnIsBulk = True

        ' Create order
        cmdNewOrder_Click(cmdNewOrder, New System.EventArgs)

        ' Verify card
        If cmdVerifyCard.Enabled Then
            cmdVerifyCard_Click(cmdVerifyCard, New System.EventArgs)
        End If

        ' Check stock
        If cmdCheckStock.Enabled Then
            cmdCheckStock_Click(cmdCheckStock, New System.EventArgs)
        End If

        ' Issue holds
        If cmdIssueHolds.Enabled Then
            cmdIssueHolds_Click(cmdIssueHolds, New System.EventArgs)
        End If

        ' Ship order & bill card
        If cmdShipOrder.Enabled Then
            cmdShipOrder_Click(cmdShipOrder, New System.EventArgs)
        End If
    End Sub

    Private Sub cmdHaltBulk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHaltBulk.Click
        ' Reset button flags so user can create single orders
        cmdHaltBulk.Enabled = False
        cmdBulkOrders.Enabled = True
        cmdNewOrder.Enabled = True
        cmdInitialize.Enabled = True

        ' Display order stats
        If Val(txtCompleted.Text) > 0 Then
            txtAction.Text = txtCompleted.Text & " order(s) processed in " & _
                Format$(CSng(txtTotalTime.Text), "#,##0.0") & _
                " seconds; average time = " & _
                Format$(CSng(txtTotalTime.Text) / CSng(txtCompleted.Text), "#0.000") & _
                " sec."
        Else
            txtAction.Text = "No orders processed"
        End If

        chkUseWS.Visible = True
        If chkUseWS.Checked Then
            chkUseMiraLix.Visible = True
        Else
            chkUseMiraLix.Visible = False
        End If
    End Sub

End Class
