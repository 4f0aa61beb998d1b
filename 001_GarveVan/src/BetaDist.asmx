<%@ WebService Language="C#" Class="GarveVan.BetaDistService" %>
