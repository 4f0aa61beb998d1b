<%@ WebService Language="C#" Class="OutsideServices.CFRTocWS" %>
