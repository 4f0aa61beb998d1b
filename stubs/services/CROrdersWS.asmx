<%@ WebService Language="C#" Class="OutsideServices.OrdersReportService" %>
