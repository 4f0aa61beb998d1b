<%@ Application Language="C#" Inherits="CTSchema.Global" %>
