<%@ WebService Language="C#" Class="OmegaWS.CardTransactionService" %>
