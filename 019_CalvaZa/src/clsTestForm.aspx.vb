Option Strict Off
Option Explicit On
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Public Class clsTestForm
    Inherits System.Web.UI.Page

    'This ASP.NET PAGE contains the VB.NET code for an ASP.NET web application
    '         that generates random orders for testing purposes.
    'Updates: 10-2005 Added code to get UPS freight charges
    ' 04-2006 Modified for Chapter 17--integrating an OBA.asmx service
    '      to encapsulate business logic
    'Note: Several "magic numbers": For Customers, CardType values are Visa=3 and
    '        MasterCard=4. For OrderStatus table, ordersuspended=99,
    '        OrderCanceled=23, and NoStockVerified=25, and LineItemShipped=27.

    'Declare module-level variables
    Private strCustServer, strCustUser, strCustPwd As String
    Private strProdServer, strProdUser, strProdPwd As String
    Private strNetServer, strNetUser, strNetPwd As String
    Private strNetIP As String
    Private strAlphaServer, strAlphaUser, strAlphaPwd As String
    Private strAlphaIP As String
    Private strBetaServer, strBetaUser, strBetaPwd As String
    Private strBetaIP As String
    Private strGammaServer, strGammaUser, strGammaPwd As String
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
    Private sngTotalTime, sngTimer As Single
    Protected WithEvents cmdVerifyCard As System.Web.UI.WebControls.Button
    Protected WithEvents cmdCheckStock As System.Web.UI.WebControls.Button
    Protected WithEvents cmdIssueHolds As System.Web.UI.WebControls.Button
    Protected WithEvents cmdShipOrder As System.Web.UI.WebControls.Button
    Protected WithEvents cmdBulkOrders As System.Web.UI.WebControls.Button
    Protected WithEvents cmdHaltBulk As System.Web.UI.WebControls.Button
    Protected WithEvents txtExpDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdInitialize As System.Web.UI.WebControls.Button
    Protected WithEvents lblTitle As System.Web.UI.WebControls.Label
    Protected WithEvents lblOrderID As System.Web.UI.WebControls.Label
    Protected WithEvents lblCardType As System.Web.UI.WebControls.Label
    Protected WithEvents txtCardName As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFreight As System.Web.UI.WebControls.Label
    Protected WithEvents lblHoldAmt As System.Web.UI.WebControls.Label
    Protected WithEvents lblAction As System.Web.UI.WebControls.Label
    Protected WithEvents txtOrderID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCardType As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtZipCode As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFreight As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblOrderTotal As System.Web.UI.WebControls.Label
    Protected WithEvents lblCardNumber As System.Web.UI.WebControls.Label
    Protected WithEvents txtReqdShipDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblInStock As System.Web.UI.WebControls.Label
    Protected WithEvents chkGetUPS As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkPartialShipmentsOK As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtCardID As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkSalesTax As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtHoldAmt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAction As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCustID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCardNumber As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtInStock As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNoStock As System.Web.UI.WebControls.Label
    Protected WithEvents txtShipToID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOrderTotal As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNoStock As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtHoldMsg As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdNewOrder As System.Web.UI.WebControls.Button
    Protected WithEvents lblOutsourced As System.Web.UI.WebControls.Label
    Protected WithEvents txtOutsourced As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVerifyStatus As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkUseWS As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents chkUseMiraLix As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtHelp As System.Web.UI.WebControls.TextBox
    Protected WithEvents dgCustomer As System.Web.UI.WebControls.DataGrid
    Protected WithEvents dgOrder As System.Web.UI.WebControls.DataGrid
    Protected WithEvents txtItemsTotal As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompleted As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalTime As System.Web.UI.WebControls.TextBox
    Protected WithEvents dgItems As System.Web.UI.WebControls.DataGrid
    Protected WithEvents txtTimer As System.Web.UI.WebControls.TextBox

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set up initial values for server parameters
        'NOTE: Change these test form parameters to match your servers, IP
        '  addresses, and user accounts along with the corresponding connection strings
        strCustServer = "(LOCAL)" 'Change to match your server name
        strCustUser = "CustUser" 'As stored in SQL Server (not domain account)
        strCustPwd = "CUST_PASSWORD_PLACEHOLDER" 'As stored in SQL Server (not domain account)
        strProdServer = "(LOCAL)" 'Change to match your server name
        strProdUser = "ProdUser" 'As stored in SQL Server (not domain account)
        strProdPwd = "PROD_PASSWORD_PLACEHOLDER" 'As stored in SQL Server (not domain account)
        strNetServer = "(LOCAL)" 'Change to match your server name
        strNetUser = "NetUser" 'As stored in SQL Server (not domain account)
        strNetPwd = "NET_PASSWORD_PLACEHOLDER" 'As stored in SQL Server (not domain account)
        strNetIP = "203.0.113.10" 'Change to your Beta Distributor virtual dir
        strAlphaServer = "(LOCAL)" 'Change to match your server name
        strAlphaUser = "AlphaUser" 'As stored in SQL Server (not domain account)
        strAlphaPwd = "ALPHA_PASSWORD_PLACEHOLDER" 'As stored in SQL Server (not domain account)
        strAlphaIP = "203.0.113.10" 'Change to your Alpha Distributor virtual dir
        strBetaServer = "(LOCAL)" 'Change to match your server name
        strBetaUser = "BetaUser" 'As stored in SQL Server (not domain account)
        strBetaPwd = "BETA_PASSWORD_PLACEHOLDER" 'As stored in SQL Server (not domain account)
        strBetaIP = "203.0.113.10" 'Change to your Beta Distributor virtual dir
        strGammaServer = "(LOCAL)" 'Change to match your server name
        strGammaUser = "GammaUser" 'As stored in SQL Server (not domain account)
        strGammaPwd = "GAMMA_PASSWORD_PLACEHOLDER" 'As stored in SQL Server (not domain account)
        strGammaIP = "203.0.113.10" 'Change to your Gamma Distributor virtual dir
        'Set up several instances of the SQL Server connection string
        strCustConn = "Data Source=" & strCustServer & ";" & _
            "Initial Catalog=IXVERA_Cust;UID=" & strCustUser & ";PWD=" & strCustPwd
        strProdConn = "Data Source=" & strProdServer & ";" & _
            "Initial Catalog=IXVERA_Prod;UID=" & strProdUser & ";PWD=" & strProdPwd
        strNetConn = "Data Source=" & strNetServer & ";" & _
            "Initial Catalog=OMB_Network;UID=" & strNetUser & ";PWD=" & strNetPwd
        strAlphaConn = "Data Source=" & strAlphaServer & ";" & _
            "Initial Catalog=AlphaDist;UID=" & strAlphaUser & ";PWD=" & strAlphaPwd
        strBetaConn = "Data Source=" & strBetaServer & ";" & _
            "Initial Catalog=BetaDist;UID=" & strBetaUser & ";PWD=" & strBetaPwd
        strGammaConn = "Data Source=" & strGammaServer & ";" & _
            "Initial Catalog=GarveVan;UID=" & strGammaUser & ";PWD=" & strGammaPwd
        txtHelp.Text = "Instructions for Use of the IXVERA-Orders XML Web Service Test Harness" & Chr(10) & Chr(13)
        txtHelp.Text &= "This ASP.NET test harness form generates simulated orders for consumer audio/video electronics components. " & _
            "The Visual Basic .NET code selects a random customer account and creates orders for up to four randomly-selected products. " & _
            "The form consumes the OmegaBank.asmx ASP.NET XML Web service to verify, apply credit holds, and debit credit cards. " & _
            "Three XML Web services (AlphaDist.asmx, BetaDist.asmx, and GarveVan.asmx) deliver distributor inventory of outsourced components and enable order entry." & Chr(10) & Chr(13)
        txtHelp.Text &= "1. To process invidual steps of order creation, click the numbered submit buttons in sequence. " & _
            "Clicking Create Order displays DataGrid controls with order, line item, and customer data. You can start a new order at any point. " & _
            "(If credit card validation fails, click Create Order again.)" & Chr(10) & Chr(13)
        txtHelp.Text &= "2. To create a new order in a single step, click Add One Order. The Action text box displays the elapsed time to complete an order." & Chr(10) & Chr(13)
        txtHelp.Text &= "3. To display the elapsed time for multiple Add One Order operations, click Display Results, which re-enables the Create Order button.  " & Chr(10) & Chr(13)
        txtHelp.Text &= "4. To re-display this help file, click Instructions." & Chr(10) & Chr(13)
        txtHelp.Text &= "Note: True in the 'Out?' line items column indicates that the item is outsourced to one of the three distributors (ALPH, BETA, or GAMM) for drop shipment to the customer."
        txtAction.Text = "Click Create Order to generate a new random order."
        chkUseWS.Visible = True
        blnUseWS = chkUseWS.Checked : blnUseMiraLix = chkUseMiraLix.Checked : blnGetUPSCharge = chkGetUPS.Checked : strZipCode = txtZipCode.Text
    End Sub

#Region "Button Clicks"

    '******************************************* Step 1

    Private Sub cmdNewOrder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewOrder.Click
        Dim AddOrder As CalvaZa.clsAddOrder
        Dim connCust As New SqlConnection
        Dim connCust2 As New SqlConnection
        Dim connProd As New SqlConnection
        Dim drCust As SqlDataReader = Nothing
        Dim drProd As SqlDataReader = Nothing
        Dim tranAddOrder As SqlTransaction = Nothing
        Dim cmdCust, cmdProd As SqlCommand
        Dim dtmToday, dtmReqdShipDate As Date
        Dim intCardCount As Integer
        Dim bytItemID As Byte
        Dim bytItemStatus, bytShipFromID, bytShipToID, bytNoItems, bytOrderStatusID As Byte
        Dim intAttempts, lngItemID As Integer
        Dim shpShipToID As Short
        Dim strSKU As String
        Dim decLineItemTotal, decNetPrice As Decimal
        Dim blnBegTran As Boolean

        'Create and populate a new order with x line items
        AddOrder = New clsAddOrder
        'Define version C transactions (hard-coded row guard)
        'NOTE: to define Version B transactions, change blnBegTran line to
        '  "blnBegTran = False".
        txtHelp.Visible = False 'In case user clicks Instructions
        If Trace.IsEnabled Then Trace.Write("Begin New Order")
        blnBegTran = True
        blnSalesTax = False
        blnPartShipOK = False
        sngTimer = Timer
        txtTimer.Text = CStr(sngTimer)
        'Disable buttons and highlight action text
        cmdVerifyCard.Enabled = False
        cmdCheckStock.Enabled = False
        cmdIssueHolds.Enabled = False
        cmdShipOrder.Enabled = False
        'If user is clicking Create New Order after a rejected credit card,
        '      clear the Card Type and Card Number text boxes
        txtCardType.Text = ""
        txtCardNumber.Text = ""
        txtVerifyStatus.Text = ""
        txtInStock.Text = ""
        txtNoStock.Text = ""
        txtOutsourced.Text = ""
        txtFreight.Text = ""
        txtHoldAmt.Text = ""
        txtHoldMsg.Text = ""
        'Grab a random customer from the Customers table and populate his order
        'Note: Use ADO.NET for Customer database queries
        connCust.ConnectionString = "Data Source=" & strCustServer & ";" & _
            "Initial Catalog=IXVERA_Cust;UID=" & strCustUser & ";PWD=" & strCustPwd
        connCust.Open()
        cmdCust = connCust.CreateCommand
        Randomize()
        lngCustID = 1000000 + CInt(25344 * Rnd())
        strSQL = "SELECT State, ZIPCode FROM Customers WHERE CustID = " & _
            CStr(lngCustID)
        'Use text mode for this one-time query
        With cmdCust
            .CommandType = CommandType.Text
            .CommandText = strSQL
            drCust = .ExecuteReader
        End With
        intAttempts = 0
        While Not drCust.Read
            drCust.Close()
            'Failed to find that CustId so try again
            Randomize()
            lngCustID = 1000000 + CInt(25344 * Rnd())
            strSQL = "SELECT State, ZIPCode FROM Customers WHERE CustID = " & _
                CStr(lngCustID)
            cmdCust.CommandText = strSQL
            drCust = cmdCust.ExecuteReader
            intAttempts = intAttempts + 1
            If intAttempts > 100 Then
                drCust.Close()
                connCust.Close()
                Exit Sub
            End If
        End While
        txtCustID.Text = CStr(lngCustID)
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
        'Obtain valid bytCardID for this customer, 1 - min[5,total]
        strSQL = "SELECT COUNT(CustID) from CustCards WHERE CustID = " & CStr(lngCustID)
        With cmdCust
            .CommandText = strSQL
            intCardCount = CShort(.ExecuteScalar)
        End With
        If intCardCount > 1 Then
            bytCardID = CByte(intCardCount * Rnd())
            If bytCardID < 1 Then bytCardID = 1
        Else
            bytCardID = 1
        End If
        txtCardID.Text = CStr(bytCardID)
        'Get valid ShipToID for this customer, 1 - min[max,total]
        strSQL = "SELECT COUNT(ShipToID) from ShipAddresses WHERE CustID = " & CStr(lngCustID)
        With cmdCust
            .CommandText = strSQL
            shpShipToID = .ExecuteScalar
        End With
        If shpShipToID > 1 Then
            Randomize()
            bytShipToID = shpShipToID * Rnd()
            If bytShipToID < 1 Then bytShipToID = 1
        Else
            bytShipToID = 1
        End If
        txtShipToID.Text = CStr(bytShipToID)
        'Generate a new random order date and required ship date and
        '   populate the order datagrid
        Randomize()
        If Rnd() > 0.7 Then
            dtmToday = Today
            dtmReqdShipDate = Date.FromOADate(dtmToday.ToOADate + 7)
        Else
            dtmReqdShipDate = Date.FromOADate(1)
        End If
        txtReqdShipDate.Text = CStr(dtmReqdShipDate)
        '50% of orders specify partial shipments OK
        Randomize()
        If Rnd() > 0.5 Then
            blnPartShipOK = True
            chkPartialShipmentsOK.Checked = True
        Else
            blnPartShipOK = False
            chkPartialShipmentsOK.Checked = False
        End If
        'Add the order header. 13 is the order hold status
        '  (confirmed, but unpaid). 11 is Online for new customer sources
        bytOrderStatusID = 11
        If blnBegTran Then
            'Get a connection to IXVERA_Cust
            connCust2.ConnectionString = "Data Source=" & strCustServer & ";" & _
                "Initial Catalog=IXVERA_Cust;UID=" & strCustUser & ";PWD=" & strCustPwd
            connCust2.Open()
            tranAddOrder = connCust2.BeginTransaction(IsolationLevel.ReadCommitted)
            lngOrderID = AddOrder.AddNewOrderConn(connCust2, tranAddOrder, lngCustID, Now, dtmReqdShipDate, blnPartShipOK, bytCardID, _
                bytShipToID, bytOrderStatusID, blnSalesTax)
        Else
            lngOrderID = AddOrder.AddNewOrder(strCustServer, strCustUser, strCustPwd, lngCustID, Now, dtmReqdShipDate, blnPartShipOK, bytCardID, _
                bytShipToID, bytOrderStatusID, blnSalesTax)
        End If
        txtOrderID.Text = CStr(lngOrderID)

        If lngOrderID > 0 Then
            'OK, got the order header so let's add lines now
            connProd.ConnectionString = "Data Source=" & strProdServer & ";" & _
                "Initial Catalog=IXVERA_Prod;UID=" & strProdUser & ";PWD=" & strProdPwd
            connProd.Open()
            cmdProd = connProd.CreateCommand
            curItemsTotal = 0
            'Generate an order for 1 to 4 line items
            Randomize()
            bytNoItems = CByte(1 + 3 * Rnd())
            For bytItemID = 1 To bytNoItems
                'Get a random item and price
                Randomize()
                lngItemID = CInt(1 + 695 * Rnd())
                strSQL = "SELECT SKU, Outsourced, NetPrice FROM Products WHERE ItemID = " _
                    & CStr(lngItemID)
                'Use text mode for this one-time query
                With cmdProd
                    .CommandType = CommandType.Text
                    .CommandText = strSQL
                    drProd = .ExecuteReader
                End With
                With drProd
                    If .Read Then
                        strSKU = .GetString(0)
                        bytItemStatus = CByte(.Item(1)) 'Outsourced
                        decNetPrice = .GetDecimal(2)
                        'New logic to add distributor code
                        '24 Nov 2003
                        If Left(strSKU, 3) = "SPK" Then
                            bytShipFromID = 2
                        Else
                            bytShipFromID = 1
                        End If
                        'Changed bytDailyCap and bytOrderCap to 0 (not applicable for
                        '   customer orders) 4 December 2003
                        If blnBegTran Then
                            decLineItemTotal = AddOrder.AddLineItemConn(connCust2, tranAddOrder, _
                                lngOrderID, bytItemID, bytShipFromID, strSKU, bytItemStatus, _
                                decNetPrice, 0, 0, 0)
                        Else
                            decLineItemTotal = AddOrder.AddLineItem(strCustServer, strCustUser, _
                                strCustPwd, lngOrderID, bytItemID, bytShipFromID, strSKU, bytItemStatus, _
                                decNetPrice, 0, 0, 0)
                        End If
                        'Accumulate total for this line item; sentinel is -1
                        If decLineItemTotal > 0 Then
                            curItemsTotal = CDec(curItemsTotal + decLineItemTotal)
                        ElseIf blnBegTran Then
                            tranAddOrder.Rollback()
                            GoTo leavecmdNewOrder_Click
                        End If
                    ElseIf blnBegTran Then
                        tranAddOrder.Rollback()
                        GoTo leavecmdNewOrder_Click
                    End If
                End With
                drProd.Close()
            Next bytItemID
            If blnBegTran Then tranAddOrder.Commit()
            connCust2.Close()
            txtItemsTotal.Text = curItemsTotal
            'Apply just a flat 5% surcharge for shipping and handling charges
            curOrderTotal = 1.05D * curItemsTotal
            'Add sales tax if applicable (Texas only at this time)
            If blnSalesTax Then
                curOrderTotal = curOrderTotal + 0.06D * curItemsTotal
            End If
            curOrderTotal = Math.Round(curOrderTotal, 2)
            txtOrderTotal.Text = Format(curOrderTotal, "$#,##0.00")
            cmdVerifyCard.Enabled = True
            FillGrids()
            If Not blnIsBulk Then txtAction.Text = _
                "Click Verify Card to check customer credit."
        Else
            If blnBegTran Then tranAddOrder.Rollback()
        End If
leavecmdNewOrder_Click:
        'Clean up connections and command object
        connCust2.Close()
        connCust.Close()
        If Not drProd Is Nothing Then drProd.Close()
        connProd.Close()
        If Trace.IsEnabled Then _
            Trace.Write("End New Order " & txtOrderID.Text & _
            " - " & CStr(bytItemID - 1) & " item(s)")
    End Sub
    Private Sub cmdVerifyCard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdVerifyCard.Click
        Dim connCust As New SqlConnection
        Dim lngCardExpires As Long
        Dim strAction, strTransactMsg As String
        Dim strTemp As String
        Dim strServer As String
        Dim bytOrderStatusID As Byte
        Dim dtmExpDate As Date
        Dim cmdCust As SqlCommand
        Dim shtRowsDeleted As Short
        Dim drCust As SqlDataReader = Nothing
        Dim objOmegaBank As New OmegaBank.clsOmegaBank
        Dim objUpdateOrder As New clsUpdateOrder
        Dim objOmegaBankRem As New CalvaZa.OmegaWSRem.OmegaBank
        Dim objOmegaBankADO As New CalvaZa.OmegaWSADO.OmegaBank

        'Test the costs of created objects and methods (2006-04-29)
        '*** OmegaWSRem is the reference to the remote component
        '*** OmegaBankADO is the reference to the local proxy component
        On Error Resume Next
        If Trace.IsEnabled Then
            strAction = "Begin Verify Card"
            If chkUseWS.Checked Then
                'This test harness form is calling an XML Web service
                If chkUseMiraLix.Checked Then
                    strAction &= " - Remote services.example services"
                Else
                    strAction &= " - Local XML Web services"
                End If
            Else
                'Use COM components
                strAction &= " - Local components"
            End If
            Trace.Write(strAction)
        End If
        'Disable command button
        cmdVerifyCard.Enabled = False
        'Set parameters for checking credit and debiting a card
        lngOrderID = CInt(txtOrderID.Text)
        lngCustID = CInt(txtCustID.Text)
        bytCardID = CByte(txtCardID.Text)
        strTemp = Mid(txtOrderTotal.Text, 2)
        curOrderTotal = CDec(Replace(strTemp, ",", ""))
        strZipCode = txtZipCode.Text
        'Query for the credit card data (rather than pass sensitive data through forms)
        strSQL = "SELECT CardNumber, CardType, CardName, ExpDate FROM CustCards WHERE " & _
            "CustID = " & CStr(lngCustID) & " AND CardID = " & CStr(bytCardID)
        connCust.ConnectionString = strCustConn
        connCust.Open()
        cmdCust = connCust.CreateCommand
        With cmdCust
            .CommandType = CommandType.Text
            .CommandText = strSQL
            drCust = .ExecuteReader
        End With
        With drCust
            If .Read() Then
                'Get the card expiration date. Check that card has at least 7 days
                '  left before it expires.
                dtmExpDate = .GetDateTime(3)
                lngCardExpires = DateDiff(DateInterval.Day, Today, dtmExpDate)
                If lngCardExpires < 7 Then
                    strTransactMsg = CStr(lngOrderID) & " Unable to process: Card expires in " & _
                        CStr(DateDiff(DateInterval.Day, Today, dtmExpDate)) & " days (13)."
                    .Close() 'Not enough time left
                Else
                    strCardNumber = .GetString(0)
                    strCardType = .GetString(1)
                    strCardName = .GetString(2)
                    txtCardName.Text = strCardName
                    'Note: As of 2002, card exp dates must be displayed and entered
                    '  as string mm/yy
                    strExpDate = .Item(3).ToString
                    txtExpDate.Text = strExpDate

                    'Vary the server and order ID to avoid deadlocks by causing transaction
                    '        collisions on the same order row
                    .Close()
                    If chkUseWS.Checked Then
                        If chkUseMiraLix.Checked Then
                            'Verify that the remote server is OK and has available credit
                            strServer = "remotedb.example"
                            strTransactMsg = objOmegaBankRem.VerifyOrHold(strServer, strNetUser, _
                                strNetPwd, 151203, lngOrderID, strCardType, strCardNumber, _
                                strCardName, strZipCode, strExpDate, curOrderTotal, _
                                False, blnUseWS)
                        Else
                            strServer = strNetServer
                            strTransactMsg = objOmegaBankADO.VerifyOrHold(strServer, strNetUser, _
                                strNetPwd, 151203, lngOrderID, strCardType, strCardNumber, _
                                strCardName, strZipCode, strExpDate, curOrderTotal, _
                                False, blnUseWS)
                        End If
                    Else
                        strTransactMsg = objOmegaBank.VerifyOrHold(strNetServer, strNetUser, _
                            strNetPwd, 151203, lngOrderID, strCardType, strCardNumber, _
                            strCardName, strZipCode, strExpDate, curOrderTotal, _
                            False, blnUseWS)
                    End If
                    If InStr(UCase(strTransactMsg), "ERROR") > 0 Then
                        If InStr(strTransactMsg, "(") > 0 Then strTransactMsg = Left(strTransactMsg _
                            , InStr(strTransactMsg, "(") - 1)
                    Else
                        'Detect a method error
                        If Err().Number Then strTransactMsg = Err().Description
                    End If
                End If
            Else
                strTransactMsg = CStr(lngOrderID) & " Error: Card not found in database. (0)"
                strCardType = "????"
                strCardNumber = "??????????"
                .Close()
            End If
        End With
        connCust.Close()
        ' A failed database or bank call changes nothing; the card can be verified again.
        If Err.Number <> 0 Then
            txtVerifyStatus.Text = lngOrderID & " Error: " & Err.Description
            cmdVerifyCard.Enabled = True
            Exit Sub
        End If
        txtVerifyStatus.Text = strTransactMsg
        txtCardType.Text = strCardType
        txtCardNumber.Text = strCardNumber
        'Extract the error number from the transaction result
        'Look for the customer services-generated error code in parens at end of
        '  message and return the code (0 - 4) in bytStatus. This code will be returned
        '  by the OMB_Network SQL Server 2000 stored procedures in the intErrorNo parameter.
        If InStr(strTransactMsg, "(") > 0 Then
            strTemp = Mid(strTransactMsg, InStr(strTransactMsg, "(") + 1)
            If InStr(strTemp, ")") > 0 Then
                strTemp = Left(strTemp, InStr(strTemp, ")") - 1)
                bytOrderStatusID = CByte(strTemp)
            Else
                bytOrderStatusID = 0
            End If
        Else
            bytOrderStatusID = 0
        End If
        'Update order status here
        shtRowsDeleted = objUpdateOrder.UpdateOrderStatus(strCustServer, _
            strCustUser, strCustPwd, lngOrderID, bytOrderStatusID, strTransactMsg, 0)
        If bytOrderStatusID = 12 Then
            cmdCheckStock.Enabled = True
            If Not blnIsBulk Then txtAction.Text = _
                "Click Check Stock to verify inventory; apply out-of-stock business rules."
        Else
            'Customer credit failed. Delete any existing line items for this order
            cmdCheckStock.Enabled = False
            'Remove branch to business component 25 Nov 2003; discontinue if successful
            'Return values: >0 = # lines deleted; -1 = conn failed; -2 = delete failed;
            '   0 = zero line items found
            shtRowsDeleted = objUpdateOrder.DeleteLineItem(strCustServer, strCustUser, _
                strCustPwd, lngOrderID, 0)
            If shtRowsDeleted > 0 Then
                txtAction.Text = "Send cancel e-mail to customer; " & shtRowsDeleted & _
                    " line items deleted."
            Else
                If shtRowsDeleted = -1 Then
                    txtAction.Text = "Error: Can't connect to Customers database."
                ElseIf shtRowsDeleted = -2 Then
                    txtAction.Text = "Error: Can't execute DELETE query."
                ElseIf shtRowsDeleted = 0 Then
                    txtAction.Text = "Error: No line items found to delete."
                End If
            End If
        End If
        FillGrids()
        drCust.Close()
        drCust = Nothing
        If Trace.IsEnabled Then
            strAction = "End Verify Card - "
            If bytOrderStatusID = 12 Then
                strAction &= "Authorized"
            Else
                strAction &= "Declined"
            End If
            Trace.Write(strAction)
        End If
    End Sub
    Private Sub cmdCheckStock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCheckStock.Click
        Dim strMsg As String

        If Trace.IsEnabled Then Trace.Write("Begin Check Stock")
        'Call shared subroutine to check inventory for each line item
        '    and take action on insufficient supply
        CheckOrHoldStock(False, 0, "", blnGetUPSCharge)
        If Trace.IsEnabled Then
            strMsg = "End Check Stock - " & txtInStock.Text & " in stock; " & _
                txtNoStock.Text & " no stock; " & _
                txtOutsourced.Text & " outsourced"
            Trace.Write(strMsg)
        End If
    End Sub
    Private Sub CheckOrHoldStock(ByVal blnCommit As Boolean, ByVal lngHoldTransID As Integer, _
        ByVal strTransactMsg As String, ByVal blnGetUPSCharge As Boolean)
        'Called from cmdCheckStock operation and
        '  cmdIssueHolds operation

        'This procedure calls the clsFulfillOrder.CheckOrCommit component method
        '   to check inventory of each line item and updates IXVERA_Cust.LineItems for
        '   outsourced items.
        Dim strLineItems(,) As String ' First dimension is BOUND-1; second dimension = 3
        ' First dimension is zero-based; second dimension is
        '0 = SKU, 1 = quantity, 2 = available item Y/N ("Yes" means sufficient
        '   quantity; "No" = N/A; "" = N/A for outsourced),
        '3 = unit weight
        Dim bytNoItems, bytIndex, bytOrderStatusID As Byte
        Dim connCust As New SqlConnection
        Dim drCust As SqlDataReader = Nothing
        Dim cmdCust As SqlCommand
        Dim shtOrderStatusID As Short
        Dim intNoRowsAffected As Integer
        Dim blnInStock As Boolean
        Dim blnTruckShip As Boolean
        Dim strStatusMsg, strZip, strShipCharge, strActionMsg As String
        Dim objUpdateOrder As New clsUpdateOrder
        Dim objShipCost As New clsShipCost
        Dim objFulfillOrder As New clsFulfillOrder

        ReDim strLineItems(5, 3) 'Initialize array for BulkInsert op
        lngOrderID = CInt(txtOrderID.Text)
        curItemsTotal = CDec(txtItemsTotal.Text) 'Use original order vice IXVERA_Cust
            'copy created to implement SaveChanges
        connCust.ConnectionString = "Data Source=" & strCustServer & ";" & _
            "Initial Catalog=IXVERA_Cust;UID=" & strCustUser & ";PWD=" & strCustPwd
        connCust.Open()
        cmdCust = connCust.CreateCommand
        With cmdCust
            .CommandType = CommandType.Text
            .CommandText = "SELECT SKU, Quantity FROM LineItems WHERE " & _
                "OrderID = " & CStr(lngOrderID)
            'Use text mode for this query
            drCust = .ExecuteReader()
        End With
        With drCust
            bytNoItems = 0
            While .Read
                bytNoItems = CByte(bytNoItems + 1)
            End While
        End With
        drCust.Close()
        drCust = Nothing
        'Populate string array with order data to pass as parameter
        '  to the ASP.NET page. Component method will return an array
        '  of string arrays (BUGBUG)
        ReDim strLineItems(bytNoItems, 3)
        bytNoItems = 0
        drCust = cmdCust.ExecuteReader
        With drCust
            'Populate each string array element with queried LineItems data
            While .Read
                strLineItems(bytNoItems, 0) = .GetString(0)
                strLineItems(bytNoItems, 1) = .Item(1).ToString
                bytNoItems = CByte(bytNoItems + 1)
            End While
            .Close()
        End With
        shtOrderStatusID = objFulfillOrder.CheckOrCommit(strProdServer, _
            strProdUser, strProdPwd, strLineItems, blnCommit, blnUseWS, _
            blnUseMiraLix, blnUseADODB)
        If shtOrderStatusID < 1 Then
            'Technical error, so suspend order
            shtOrderStatusID = SuspendOrder(99, "Error checking stock (" & CStr(shtOrderStatusID) & ")")
            GoTo leaveCheckOrHoldStock
        End If
        txtInStock.Text = "0"
        txtNoStock.Text = "0"
        txtOutsourced.Text = "0"
        txtFreight.Text = "0"
        blnInStock = True
        blnTruckShip = False
        For bytIndex = 0 To UBound(strLineItems, 1) - 1
            strActionMsg = strLineItems(bytIndex, 2)
            Select Case strActionMsg
                Case "Yes"
                    'Product is in inventory
                    txtInStock.Text = CDbl(Val(txtInStock.Text) + 1)
                Case "No"
                    'Product is not in inventory and not outsourced to
                    '      drop ship distributor
                    txtNoStock.Text = CDbl(Val(txtNoStock.Text) + 1)
                    blnInStock = False
                Case ""
                Case Else
                    'Product is not in inventory but is outsourced to a distributor
                    'Update IXVERA_Cust.LineItems table with OK to fill from Distributor
                    strSQL = "UPDATE LineItems SET OrderFrom = @OrderFrom" & _
                        ", StatusID = 22 WHERE OrderID = " & _
                        CStr(lngOrderID) & " AND ItemID = " & CStr(bytIndex + 1)
                    With cmdCust
                        .CommandText = strSQL
                        .Parameters.Clear()
                        .Parameters.Add(New SqlParameter("@OrderFrom", strLineItems(bytIndex, 2)))
                        intNoRowsAffected = .ExecuteNonQuery
                    End With
                    If intNoRowsAffected = 1 Then
                        'Acceptable result
                        txtOutsourced.Text = CDbl(Val(txtOutsourced.Text) + 1)
                    Else
                        txtOutsourced.Text = "X"
                    End If
            End Select
            'Does item require truck shipment?
            If CSng(strLineItems(bytIndex, 3)) > 50 Then
                'Yes: Trigger LTL shipment (prorated here)
                blnTruckShip = True
            End If
        Next bytIndex
        'Set OK for partial shipment flag from default.aspx ASP.NET page
        'UPS charges for outsourced and nonoutsourced items in a mixed order
        '  appear on both orders since they cannot be consolidated either because
        '  of variance in CustID, ShipTo, and ship date attributes in the Orders
        '  table or the order line items are transferred to the distributor
        '  for fulfillment.
        blnPartShipOK = chkPartialShipmentsOK.Checked
        If blnInStock Or (bytIndex > 1) And blnPartShipOK Then
            'No reject condition: one item in stock or more than
            'one item in order
            'Get UPS cost for scalars if charge > 0
            If InStr(strZipCode, "-") > 0 Then
                strZip = Left(strZipCode, InStr(strZipCode, "-") - 1)
            Else
                strZip = strZipCode
            End If
            curShipCharge = 0
            'Determine UPS cost for each product for orders with items < 51 lbs.
            For bytIndex = 0 To UBound(strLineItems, 1) - 1
                If blnGetUPSCharge And CShort(strLineItems(bytIndex, 3)) < 50 Then
                    'Get item-level UPS charge
                    strShipCharge = objShipCost.GetUpsCost("GND", strZip, _
                        CShort(CShort(strLineItems(bytIndex, 3)) + 1))
                    If Val(strShipCharge) > 0 Then
                        curShipCharge = CDec(curShipCharge + CDec(Val(strShipCharge)))
                    Else
                        txtAction.Text = strShipCharge & " (suspend order)"
                        txtFreight.Text = ""
                        shtOrderStatusID = SuspendOrder(99, "UPS: " & strShipCharge)
                        GoTo leaveCheckOrHoldStock
                    End If
                Else
                    If blnGetUPSCharge Then _
                        txtAction.Text = "Requires truck shipment ($.50/lb)"
                    curShipCharge = curShipCharge + CDec(0.5 * CSng(strLineItems(bytIndex, 3)) * CSng(strLineItems(bytIndex, 1)))
                End If
            Next bytIndex
            txtFreight.Text = Format(curShipCharge, "$###0.00")
            If blnCommit Then
                'Order change entry: update status to "Order to warehouse, committed"
                bytOrderStatusID = 31
                strStatusMsg = "Order to Warehouse (Committed)"
            Else
                If blnInStock Then
                    bytOrderStatusID = 21
                    strStatusMsg = "Inventory checked"
                Else
                        bytOrderStatusID = 25
                        strStatusMsg = "Partial shipment OK"
                End If
            End If
            If blnCommit Then
                shtOrderStatusID = objUpdateOrder.UpdateOrderStatus(strCustServer, strCustUser, _
                    strCustPwd, lngOrderID, 31, strTransactMsg, lngHoldTransID)
            Else
                shtOrderStatusID = objUpdateOrder.UpdateOrderStatus(strCustServer, strCustUser, strCustPwd, lngOrderID, _
                    bytOrderStatusID, lngOrderID & " " & strStatusMsg, lngHoldTransID)
            End If
            If shtOrderStatusID > 0 Then
                curOrderTotal = curItemsTotal
                'Calculate the order total including any sales tax and/or freight charges
                If chkSalesTax.Checked Then
                    'Assume 6% state and local sales tax
                    blnSalesTax = True
                    curOrderTotal = curOrderTotal * 1.06D
                Else
                    blnSalesTax = False
                End If
                curOrderTotal = CDec(curOrderTotal + curShipCharge)
                curOrderTotal = Math.Round(curOrderTotal, 2)
                txtHoldAmt.Text = Format(curOrderTotal, "$#,##0.00")
                txtOrderTotal.Text = txtHoldAmt.Text
                If Not blnIsBulk Then _
                    txtAction.Text = "Click Card/Item Hold to apply credit card hold and commit inventory"
                cmdIssueHolds.Enabled = True
                cmdCheckStock.Enabled = False
            Else
                'Suspend order
                shtOrderStatusID = SuspendOrder(99, "Error updating order status (" & _
                    CStr(shtOrderStatusID))
            End If
        Else
            txtFreight.Text = ""
            txtAction.Text = "Item out of stock; send e-mail to customer (suspend order)"
            shtOrderStatusID = SuspendOrder(23, _
                "Item out of stock, request partial shipment")
        End If
leaveCheckOrHoldStock:
        connCust.Close()
        'Disable check stock button
        cmdCheckStock.Enabled = False
        FillGrids()
    End Sub

    Private Sub cmdIssueHolds_Click(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs) Handles cmdIssueHolds.Click
        Dim lngHoldTransID As Integer
        Dim strMsg As String
        Dim intError As Short
        Dim strServer As String
        Dim objOmegaBank As New OmegaBank.clsOmegaBank
        Dim objOmegaBankRem As New CalvaZa.OmegaWSRem.OmegaBank
        Dim objOmegaBankADO As New CalvaZa.OmegaWSADO.OmegaBank
        Dim strActionMsg, strTemp, strHold As String

        strActionMsg = "End Issue Holds - "
        If Trace.IsEnabled Then Trace.Write("Begin Credit Card and Inventory Holds")
        'Set up parameters for calls to VerifyOrHold component method
        lngOrderID = CInt(txtOrderID.Text)
        strCardType = txtCardType.Text
        strCardNumber = txtCardNumber.Text
        strCardName = txtCardName.Text
        strExpDate = txtExpDate.Text
        strZipCode = txtZipCode.Text
        strTemp = Mid(txtOrderTotal.Text, 2)
        curOrderTotal = CDec(Replace(strTemp, ",", ""))
        'Pass test=False; blnUseWS=False to call OmegaWS from .aspx page
        If chkUseWS.Checked Then
            If chkUseMiraLix.Checked Then
                'Verify that the remote server is OK and has available credit
                strServer = "remotedb.example"
                strHold = objOmegaBankRem.VerifyOrHold(strServer, strNetUser, _
                    strNetPwd, 151203, lngOrderID, strCardType, strCardNumber, _
                    strCardName, strZipCode, strExpDate, curOrderTotal, _
                    True, blnUseWS)
            Else
                strServer = strNetServer
                strHold = objOmegaBankADO.VerifyOrHold(strServer, strNetUser, _
                    strNetPwd, 151203, lngOrderID, strCardType, strCardNumber, _
                    strCardName, strZipCode, strExpDate, curOrderTotal, _
                    True, blnUseWS)
            End If
        Else
            strHold = objOmegaBank.VerifyOrHold(strNetServer, strNetUser, _
                strNetPwd, 151203, lngOrderID, strCardType, strCardNumber, _
                strCardName, strZipCode, strExpDate, curOrderTotal, _
                True, blnUseWS)
        End If
        If Err().Number Then strHold = Err().Description
        txtHoldMsg.Text = strHold
        'If no Trxn ID in message, status = suspended
        If InStr(strHold, " TRID ") = 0 Then
            If Val(strHold) > 0 Then
                'BUGBUG
                'Error from component method (Getting ID, not trxn success from component)
                'Suspend the order here
                strHold = Mid(strHold, InStr(strHold, " ") + 1)
            End If
            'Suspend the order and use the return value to update the order status
            intError = SuspendOrder(99, strHold)
            strActionMsg &= "Credit card hold failed"
        Else
            'Success--get the Trxn ID
            strMsg = Mid(strHold, InStr(strHold, " TRID ") + 6)
            strMsg = Left(strMsg, InStr(strMsg, " ") - 1)
            lngHoldTransID = CInt(strMsg)
            'Second parameter specifies commit op
            'CheckStock subroutine will update order status
            CheckOrHoldStock(True, lngHoldTransID, strHold, blnGetUPSCharge)
            If txtOutsourced.Text = "0" Then
                strActionMsg &= "Stock committed and card hold applied"
            Else
                strActionMsg &= "Stock committed/checked; card hold applied"
            End If
        End If
        'Clean up and exit
        cmdIssueHolds.Enabled = False
        cmdShipOrder.Enabled = True
        FillGrids()
        If Not blnIsBulk Then _
            txtAction.Text = "Click Ship/Bill Order to ship item(s) and charge card"
        If Trace.IsEnabled Then _
            Trace.Write(strActionMsg)

    End Sub
    Private Sub cmdShipOrder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShipOrder.Click
        Dim objFulfillOrder As New clsFulfillOrder
        Dim strMsg As String

        If Trace.IsEnabled Then Trace.Write("Begin Ship Order")
        'Pass objFulfillOrder transaction parameters
        lngOrderID = CInt(txtOrderID.Text)
        strCardNumber = txtCardNumber.Text
        blnGetUPSCharge = chkGetUPS.Checked
        strMsg = objFulfillOrder.ShipItems(strCustServer, strCustUser, _
        strCustPwd, strProdServer, strProdUser, strProdPwd, strNetServer, _
        strNetUser, strNetPwd, strNetIP, lngOrderID, strCardNumber, _
        blnGetUPSCharge, blnUseWS, blnUseMiraLix, blnUseADODB)
        'ShipItems returns final order amount; other error status
        txtAction.Text = strMsg
        'Parse message for charged amount
        If InStr(strMsg, "$") > 0 Then
            strMsg = Mid(strMsg, InStr(strMsg, "$"))
            strMsg = Left(strMsg, InStr(strMsg, ";") - 1)
            txtOrderTotal.Text = strMsg
            txtHoldAmt.Text = strMsg
        End If
        FillGrids()
        'Stop bulk order if time expired and bulk/halt button is enabled
        If Timer > CSng(txtTimer.Text) And _
            cmdHaltBulk.Enabled Then
            'Perform numeric validation
            If Val(txtTimer.Text) = 0 Then
                txtTimer.Text = "0"
            End If
            If Val(txtCompleted.Text) = 0 Then
                txtCompleted.Text = "0"
            End If
            If Val(txtTotalTime.Text) = 0 Then
                txtTotalTime.Text = "0"
            End If
            sngTimer = CSng(Timer) - CSng(txtTimer.Text)
            txtAction.Text &= " - " & Format(sngTimer, "#0.000") & " secs."
            lngCompleted = CInt(txtCompleted.Text)
            lngCompleted = lngCompleted + 1
            txtCompleted.Text = CStr(lngCompleted)
            sngTotalTime = CSng(txtTotalTime.Text)
            sngTotalTime = CSng(sngTotalTime + sngTimer)
            txtTotalTime.Text = CStr(sngTotalTime)
        End If
        cmdShipOrder.Enabled = False
        If Trace.IsEnabled Then Trace.Write("End Ship Order - Order complete")


    End Sub

#End Region

    Private Sub FillGrids()
        'This procedure fills the 3 separate grids for order,
        '    line items, and customer
        'Returns: void
        Dim connGrids As New SqlConnection(strCustConn)
        Dim dataCustomer, dataOrder, dataItems As DataTable
        Dim drCustomer, drOrder As DataRow
        Dim cmdBLL As SqlCommand
        Dim adpItems As SqlDataAdapter
        Dim drCust As SqlDataReader
        Dim drOrd As SqlDataReader
        Dim intCtr As Integer
        Dim strTemp As String

        dataItems = New DataTable("LineItems")
        dataOrder = New DataTable("Order")
        dataCustomer = New DataTable("Customer")
        If Trace.IsEnabled Then Trace.Write("* Start Fill Data Grids")
        connGrids.Open()
        'Create the order columns--actually read down not across
        strSQL = "SELECT ItemID AS [#], Quantity AS Quan, " & _
            "SKU, Outsourced AS [Out?], UnitPrice AS Price, " & _
            "StatusID AS Status, OrderFrom AS Dist FROM LineItems " & _
            "WHERE OrderID = @OrderID"
        adpItems = New SqlDataAdapter(strSQL, connGrids)
        adpItems.SelectCommand.Parameters.Add(New SqlParameter("@OrderID", txtOrderID.Text))
        adpItems.Fill(dataItems)
        'databind the datagrid control to the line items datatable
        With dgItems
            .DataSource = dataItems
            .DataBind()
        End With
        'create a new DataTable
        With dataOrder
            .Columns.Add("Column Name", Type.GetType("System.String"))
            .Columns.Add("Value", Type.GetType("System.String"))
        End With
        'Extract the values for each row and add them to the table
        strSQL = "SELECT * FROM Orders WHERE OrderID = @OrderID"
        cmdBLL = connGrids.CreateCommand
        With cmdBLL
            .CommandType = CommandType.Text
            .CommandText = strSQL
            .Parameters.Add(New SqlParameter("@OrderID", txtOrderID.Text))
            drOrd = .ExecuteReader
            drOrd.Read() 'Return the first row
            For intCtr = 0 To drOrd.FieldCount - 1
                'Create a new row
                drOrder = dataOrder.NewRow
                drOrder(0) = drOrd.GetName(intCtr)
                If intCtr = 3 Then 'StatusID number
                    strTemp = drOrd.Item(intCtr).ToString
                    If InStr(strTemp, " ") > 0 Then
                        'Parse out the text description of the status
                        strTemp = Left(strTemp, InStr(strTemp, " ") - 1)
                    End If
                    drOrder(1) = strTemp
                Else
                    drOrder(1) = drOrd.Item(intCtr).ToString
                End If
                dataOrder.Rows.Add(drOrder)
            Next intCtr
        End With

        With dgOrder
            .DataSource = dataOrder
            .DataBind()
        End With
        drOrd.Close()
        'Return the customer row using the ADO.NET DR construct
        With dataCustomer
            .Columns.Add("Column Name", Type.GetType("System.String"))
            .Columns.Add("Value", Type.GetType("System.String"))
        End With
        strSQL = "SELECT * FROM Customers WHERE CustID = @CustID"
        With cmdBLL
            .CommandType = CommandType.Text
            .CommandText = strSQL
            .Parameters.Clear()
            .Parameters.Add(New SqlParameter("@CustID", txtCustID.Text))
            drCust = .ExecuteReader
            drCust.Read() 'Return first row
            For intCtr = 0 To drCust.FieldCount - 1
                'Create a new row
                drCustomer = dataCustomer.NewRow
                drCustomer(0) = drCust.GetName(intCtr)
                If intCtr = 9 Then 'Password
                    drCustomer(1) = "********"
                Else
                    drCustomer(1) = drCust.Item(intCtr).ToString
                End If
                dataCustomer.Rows.Add(drCustomer)
            Next intCtr
        End With

        drCust.Close()
        connGrids.Close()
        drCust = Nothing
        drOrd = Nothing
        With dgCustomer
            .DataSource = dataCustomer
            .DataBind()
        End With
        If Trace.IsEnabled Then Trace.Write("* End Fill Data Grids")

    End Sub

#Region "Miscellaneous Other Procedures"
    Private Sub chkGetUPS_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGetUPS.CheckedChanged

        If chkGetUPS.Checked Then
            blnGetUPSCharge = True
        Else
            blnGetUPSCharge = False
        End If

    End Sub
    Private Sub chkUseWS_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseWS.CheckedChanged

        If chkUseWS.Checked = False Then
            blnUseWS = False
            chkUseMiraLix.Visible = False
        Else
            blnUseWS = True
            'Do not automatically use the remote server (security risk)
            chkUseMiraLix.Visible = True
        End If

    End Sub
    Private Sub chkUseMiraLix_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseMiraLix.CheckedChanged

        If Not chkUseMiraLix.Checked Then blnUseMiraLix = False Else blnUseMiraLix = True

    End Sub
    Private Function SuspendOrder(ByVal bytStatus As Byte, _
        ByVal strReason As String) As Short
        'This procedure suspends an order
        Dim objUpdateOrder As New clsUpdateOrder

        SuspendOrder = objUpdateOrder.UpdateOrderStatus(strCustServer, strCustUser, strCustPwd, lngOrderID, bytStatus, _
            lngOrderID & " " & strReason, 0)

    End Function
#End Region

    Private Sub cmdBulkOrders_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBulkOrders.Click
        'Simulate processing n bulk orders

        'Initialize variables to count bulk orders
        lngCompleted = 0
        sngTotalTime = 0
        cmdHaltBulk.Enabled = True
        cmdNewOrder.Enabled = False
        blnIsBulk = True
        cmdNewOrder_Click(cmdNewOrder, New System.EventArgs)
        If cmdVerifyCard.Enabled Then
            cmdVerifyCard_Click(cmdVerifyCard, New System.EventArgs)
        End If
        If cmdCheckStock.Enabled Then
            cmdCheckStock_Click(cmdCheckStock, New System.EventArgs)
        End If
        If cmdIssueHolds.Enabled Then
            cmdIssueHolds_Click(cmdIssueHolds, New System.EventArgs)
        End If
        If cmdShipOrder.Enabled Then
            cmdShipOrder_Click(cmdShipOrder, New System.EventArgs)
        End If
    End Sub

    Private Sub cmdHaltBulk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHaltBulk.Click
        ' Turn off bulk process and display results

        cmdHaltBulk.Enabled = False
        cmdBulkOrders.Enabled = True
        cmdNewOrder.Enabled = True
        cmdInitialize.Enabled = True
        If Val(txtCompleted.Text) > 0 Then
            'lngTotal Time initialized by timestamp
            txtAction.Text = txtCompleted.Text & " order(s) processed in " & _
            Format(CSng(txtTotalTime.Text), "#,##0.0") & " seconds; average time = " & _
            Format(CSng(txtTotalTime.Text) / CSng(txtCompleted.Text), "#0.000") & " sec."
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

    Private Sub cmdInitialize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInitialize.Click
        'Show the Help TextBox control
        txtHelp.Visible = True

    End Sub
End Class
