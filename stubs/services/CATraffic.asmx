<%@ WebService Language="C#" Class="OutsideServices.CATrafficService" %>
