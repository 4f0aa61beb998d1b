<%@ Page Language="C#" AutoEventWireup="false" Inherits="cfr.Help" %>
<html>
<head><title>Help</title></head>
<body>
<h1>Help</h1>
<p>Open the table of contents and follow its entries from the titles down to the sections of a part.</p>
<p>A search finds the table-of-contents entries (down to the level chosen) and the sections whose heading or text holds the term,
in all titles or in the one chosen.</p>
<p><a href="default.aspx">Home</a></p>
</body>
</html>
