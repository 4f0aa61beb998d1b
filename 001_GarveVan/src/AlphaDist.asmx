<%@ WebService Language="C#" Class="GarveVan.AlphaDistService" %>
