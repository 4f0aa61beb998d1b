<%@ WebService Language="C#" Class="OutsideServices.RomanService" %>
