<%@ WebService Language="C#" Class="GarveVan.BetaDistRpcService" %>
