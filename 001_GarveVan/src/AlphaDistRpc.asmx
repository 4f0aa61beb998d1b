<%@ WebService Language="C#" Class="GarveVan.AlphaDistRpcService" %>
