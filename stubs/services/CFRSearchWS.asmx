<%@ WebService Language="C#" Class="OutsideServices.CFRSearchWS" %>
