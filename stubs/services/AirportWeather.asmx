<%@ WebService Language="C#" Class="OutsideServices.AirportWeatherService" %>
