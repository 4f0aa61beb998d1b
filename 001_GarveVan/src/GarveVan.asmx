<%@ WebService Language="C#" Class="GarveVan.GarveVanService" %>
