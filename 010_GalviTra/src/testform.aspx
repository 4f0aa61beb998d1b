<%@ Page Language="C#" AutoEventWireup="false" Inherits="GalviTra.clsTestForm" %>
<html>
<head><title>IXVERA Orders Test Harness</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Button id="cmdNewOrder" runat="server" Text="1. Create Order" />
<asp:TextBox id="txtTimer" runat="server" />
<br />
<asp:TextBox id="txtTotalTime" runat="server" />
<br />
<asp:Button id="cmdVerifyCard" runat="server" Text="2. Verify Card" />
<asp:TextBox id="txtCompleted" runat="server" />
<br />
<asp:Button id="cmdCheckStock" runat="server" Text="3. Check Stock" />
<asp:Button id="cmdIssueHolds" runat="server" Text="4. Issue Holds" />
<asp:TextBox id="txtItemsTotal" runat="server" />
<br />
<asp:Button id="cmdShipOrder" runat="server" Text="5. Ship Order" />
<asp:Button id="cmdBulkOrders" runat="server" Text="Add One Order" />
<asp:Button id="cmdHaltBulk" runat="server" Text="Display Results" />
<asp:TextBox id="txtExpDate" runat="server" />
<br />
<asp:TextBox id="txtCardName" runat="server" />
<br />
<asp:TextBox id="txtZipCode" runat="server" />
<br />
<asp:TextBox id="txtReqdShipDate" runat="server" />
<br />
<asp:TextBox id="txtCardID" runat="server" />
<br />
<asp:TextBox id="txtCustID" runat="server" />
<br />
<asp:Button id="cmdInitialize" runat="server" Text="Instructions" />
<asp:Label id="lblTitle" runat="server">Title</asp:Label>
<asp:Label id="lblOrderID" runat="server">Order ID</asp:Label>
<asp:TextBox id="txtShipToID" runat="server" />
<br />
<asp:TextBox id="txtOrderTotal" runat="server" />
<br />
<asp:TextBox id="txtHoldMsg" runat="server" />
<br />
<asp:Label id="lblCardType" runat="server">Card Type</asp:Label>
<asp:CheckBox id="chkUseMiraLix" runat="server" Text="Use remote host" />
<br />
<asp:CheckBox id="chkUseWS" runat="server" Text="Use web services" />
<br />
<asp:TextBox id="txtVerifyStatus" runat="server" />
<br />
<asp:CheckBox id="chkGetUPS" runat="server" Text="Get UPS charge" />
<br />
<asp:TextBox id="txtOutsourced" runat="server" />
<br />
<asp:Label id="lblOutsourced" runat="server">Outsourced</asp:Label>
<asp:TextBox id="txtNoStock" runat="server" />
<br />
<asp:Label id="lblNoStock" runat="server">No Stock</asp:Label>
<asp:TextBox id="txtInStock" runat="server" />
<br />
<asp:CheckBox id="chkPartialShipmentsOK" runat="server" Text="Partial Shipments OK" />
<br />
<asp:TextBox id="txtCardNumber" runat="server" />
<br />
<asp:TextBox id="txtAction" runat="server" />
<br />
<asp:Label id="lblCardNumber" runat="server">Card Number</asp:Label>
<asp:Label id="lblFreight" runat="server">Freight</asp:Label>
<asp:Label id="lblHoldAmt" runat="server">Hold Amt</asp:Label>
<asp:Label id="lblAction" runat="server">Action</asp:Label>
<asp:TextBox id="txtOrderID" runat="server" />
<br />
<asp:TextBox id="txtHoldAmt" runat="server" />
<br />
<asp:TextBox id="txtCardType" runat="server" />
<br />
<asp:TextBox id="txtFreight" runat="server" />
<br />
<asp:CheckBox id="chkSalesTax" runat="server" Text="Sales Tax" />
<br />
<asp:Label id="lblOrderTotal" runat="server">Order Total</asp:Label>
<asp:Label id="lblInStock" runat="server">In Stock</asp:Label>
</form>
</body>
</html>
