<%@ Application Language="C#" Inherits="ReportsWS.Global" %>
