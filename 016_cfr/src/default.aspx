<%@ Page Language="C#" AutoEventWireup="false" Inherits="cfr.CDefault" %>
<html>
<head><title>Code of Federal Regulations</title></head>
<body>
<h1>Code of Federal Regulations</h1>
<p><a href="opentoc.aspx?TocID=ti0">Table of contents</a> | <a href="search.aspx">Search</a> | <a href="help.aspx">Help</a> | <a href="About.aspx">About</a></p>
<!-- #include file="searchform.inc" -->
</body>
</html>
