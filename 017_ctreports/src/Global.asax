<%@ Application Language="C#" Inherits="ctreports.Global" %>
