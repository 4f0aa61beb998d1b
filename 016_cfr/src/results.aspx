<%@ Page Language="C#" AutoEventWireup="false" Inherits="cfr.Results" %>
