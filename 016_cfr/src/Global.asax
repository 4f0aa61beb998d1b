<%@ Application Language="C#" Inherits="cfr.Global" %>
