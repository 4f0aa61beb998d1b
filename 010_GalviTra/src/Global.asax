<%@ Application Language="C#" Inherits="GalviTra.Global" %>
