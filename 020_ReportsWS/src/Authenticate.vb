' Declares a SOAP header with public server name, user name and password fields.
Option Strict On
Option Explicit On 

Imports System.Web.Services.Protocols

Public Class Authenticate
    Inherits SoapHeader

    Public ServerName As String
    Public UserName As String
    Public Password As String

End Class
