<%@ Application Language="C#" Inherits="CalvaZa.Global" %>
