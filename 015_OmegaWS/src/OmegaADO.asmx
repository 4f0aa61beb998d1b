<%@ WebService Language="C#" Class="OmegaBank.clsOmegaBank" %>
