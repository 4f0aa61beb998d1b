<%@ WebService Language="C#" Class="OutsideServices.ChicagoTravelTimesService" %>
