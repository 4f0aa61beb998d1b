' Defines the SOAP header that carries server, user, password and merchant ID. XmlRoot and XmlType
' put it in the service namespace, and each public field is sent as a child element.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace OmegaHdr
    <System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://omegabank.com/webservices/", IsNullable:=False), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://omegabank.com/webservices/")> _
     Public Class Authenticate
        Inherits System.Web.Services.Protocols.SoapHeader

        Public ServerName As String

        Public UserName As String

        Public Password As String

        Public MerchantID As Integer
    End Class
End Namespace
