<%@ WebService Language="C#" Class="GarveVan.GarveVanRpcService" %>
