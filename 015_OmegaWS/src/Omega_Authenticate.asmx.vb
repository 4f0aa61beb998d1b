Option Strict On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class ComponentService
    Inherits System.Web.Services.WebService

#Region " Web Services Designer Generated Code "

    Private components As System.ComponentModel.IContainer

    'Included so the disposition of the base component can be controlled.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'Do not delete or move it.
    End Sub

#End Region

    Public Component As Authenticate

End Class

' Strongly-typed class used to communicate authentication information between client and server
Public Class Authenticate
    Inherits System.Web.Services.Protocols.SoapHeader
    Public ServerName As String
    Public UserName As String
    Public Password As String
    Public MerchantID As Integer
End Class
