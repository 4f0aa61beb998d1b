<%@ Page Language="C#" AutoEventWireup="false" Inherits="CTSchema.frmCTReport" %>
<html>
<head><title>Crosstab Report</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Label id="lblTitle" runat="server" Text="Crosstab Report" Font-Bold="true" /><br />
<asp:Label id="lblStartDate" runat="server" Text="Start date" />
<asp:DropDownList id="ddlMonth" runat="server"><asp:ListItem Value="1">Jan</asp:ListItem><asp:ListItem Value="2">Feb</asp:ListItem><asp:ListItem Value="3">Mar</asp:ListItem><asp:ListItem Value="4">Apr</asp:ListItem><asp:ListItem Value="5">May</asp:ListItem><asp:ListItem Value="6">Jun</asp:ListItem><asp:ListItem Value="7">Jul</asp:ListItem><asp:ListItem Value="8">Aug</asp:ListItem><asp:ListItem Value="9">Sep</asp:ListItem><asp:ListItem Value="10">Oct</asp:ListItem><asp:ListItem Value="11">Nov</asp:ListItem><asp:ListItem Value="12">Dec</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddlDay" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList>
<asp:DropDownList id="ddlYear" runat="server"><asp:ListItem Value="2000">2000</asp:ListItem><asp:ListItem Value="2001" Selected="true">2001</asp:ListItem><asp:ListItem Value="2002">2002</asp:ListItem></asp:DropDownList><br />
<asp:Label id="lblInterval" runat="server" Text="Interval" />
<asp:DropDownList id="ddlInterval" runat="server" AutoPostBack="true"><asp:ListItem Value="Quarterly">Quarter</asp:ListItem><asp:ListItem Value="Monthly">Month</asp:ListItem><asp:ListItem Value="Weekly">Week</asp:ListItem><asp:ListItem Value="Daily">Day</asp:ListItem></asp:DropDownList>
<asp:TextBox id="txtInterval" runat="server" Visible="false" Text="Quarter" />
<asp:Label id="lblDataCols" runat="server" Text="Columns" />
<asp:DropDownList id="ddlDataCols" runat="server"><asp:ListItem Value="1">1</asp:ListItem><asp:ListItem Value="2">2</asp:ListItem><asp:ListItem Value="3">3</asp:ListItem><asp:ListItem Value="4">4</asp:ListItem><asp:ListItem Value="5">5</asp:ListItem><asp:ListItem Value="6">6</asp:ListItem><asp:ListItem Value="7">7</asp:ListItem><asp:ListItem Value="8">8</asp:ListItem><asp:ListItem Value="9">9</asp:ListItem><asp:ListItem Value="10">10</asp:ListItem><asp:ListItem Value="11">11</asp:ListItem><asp:ListItem Value="12">12</asp:ListItem><asp:ListItem Value="13">13</asp:ListItem><asp:ListItem Value="14">14</asp:ListItem><asp:ListItem Value="15">15</asp:ListItem><asp:ListItem Value="16">16</asp:ListItem><asp:ListItem Value="17">17</asp:ListItem><asp:ListItem Value="18">18</asp:ListItem><asp:ListItem Value="19">19</asp:ListItem><asp:ListItem Value="20">20</asp:ListItem><asp:ListItem Value="21">21</asp:ListItem><asp:ListItem Value="22">22</asp:ListItem><asp:ListItem Value="23">23</asp:ListItem><asp:ListItem Value="24">24</asp:ListItem><asp:ListItem Value="25">25</asp:ListItem><asp:ListItem Value="26">26</asp:ListItem><asp:ListItem Value="27">27</asp:ListItem><asp:ListItem Value="28">28</asp:ListItem><asp:ListItem Value="29">29</asp:ListItem><asp:ListItem Value="30">30</asp:ListItem><asp:ListItem Value="31">31</asp:ListItem></asp:DropDownList><br />
<asp:Label id="lblRowsBy" runat="server" Text="Rows by" />
<asp:RadioButtonList id="rblRowsBy" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="State" Selected="true">State</asp:ListItem><asp:ListItem Value="Category">Category</asp:ListItem></asp:RadioButtonList>
<asp:Label id="lblFormat" runat="server" Text="Format" />
<asp:CheckBoxList id="cblFormat" runat="server" RepeatDirection="Horizontal"><asp:ListItem Selected="true">Row totals</asp:ListItem><asp:ListItem Selected="true">Column totals</asp:ListItem><asp:ListItem Selected="true">Null to zero</asp:ListItem></asp:CheckBoxList>
<asp:Label id="lblUserID" runat="server" Text="User" /> <asp:TextBox id="txtUserID" runat="server" />
<asp:Label id="lblPassword" runat="server" Text="Password" /> <asp:TextBox id="txtPassword" runat="server" />
<asp:CheckBox id="chkRemoteWS" runat="server" Text="Remote service" />
<asp:Button id="cmdResponse" runat="server" Text="Get Report" /><br />
<asp:Label id="lblError" runat="server" Visible="false" ForeColor="Red" /><br />
<asp:Table id="tblReport" runat="server" GridLines="Both" CellPadding="3" />
<asp:TextBox id="txtTimedOut" runat="server" Visible="false" Text="False" />
</form>
</body>
</html>
