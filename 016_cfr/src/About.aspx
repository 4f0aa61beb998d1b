<%@ Page Language="C#" AutoEventWireup="false" Inherits="cfr.About" %>
<html>
<head><title>About</title></head>
<body>
<h1>About</h1>
<p>Browses and searches the Code of Federal Regulations through the CFR table-of-contents, section and search web services.</p>
<p><a href="default.aspx">Home</a></p>
</body>
</html>
