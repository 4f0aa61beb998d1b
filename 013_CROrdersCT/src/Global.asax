<%@ Application Language="C#" Inherits="CROrdersCT.Global" %>
