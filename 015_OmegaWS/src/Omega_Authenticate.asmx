<%@ WebService Language="C#" Class="OmegaWS.ComponentService" %>
