<%@ WebService Language="C#" Class="OutsideServices.SqlXmlAlphaService" %>
