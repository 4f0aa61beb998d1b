<%@ WebService Language="C#" Class="OutsideServices.CFRSectWS" %>
