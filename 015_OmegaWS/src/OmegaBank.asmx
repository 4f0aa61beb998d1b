<%@ WebService Language="C#" Class="OmegaWS.OmegaBank" %>
