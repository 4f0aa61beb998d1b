<%@ Application Language="C#" Inherits="OmegaWS.Global" %>
