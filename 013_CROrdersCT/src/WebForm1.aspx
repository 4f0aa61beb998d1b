<%@ Page Language="C#" AutoEventWireup="false" Inherits="CROrdersCT.WebForm1" %>
<%@ Register TagPrefix="cr" Namespace="CrystalDecisions.Web" Assembly="ComStubs" %>
<html>
<head><title>Orders Crosstab Report</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Label id="Label1" runat="server" Text="2001 Orders by State and Quarter" Font-Bold="true" />
<cr:CrystalReportViewer id="rptOrdersCT" runat="server" />
</form>
</body>
</html>
