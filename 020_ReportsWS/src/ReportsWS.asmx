<%@ WebService Language="C#" Class="ReportsWS.ReportsWS" %>
