<%@ Page Language="C#" AutoEventWireup="false" Inherits="cfr.Search" %>
<html>
<head><title>Search the Code of Federal Regulations</title></head>
<body>
<h1>Search</h1>
<!-- #include file="searchform.inc" -->
<p><a href="<%= strCFRURL %>">Home</a></p>
</body>
</html>
