' Wraps two remote SOAP operations, CheckStock and PlaceOrder, behind ordinary method calls, each
' offered in a blocking form and as a Begin/End pair. Every method packs its six arguments into an
' object array in declaration order, and the base protocol class serializes that array as the
' request and parses the reply. Each operation's first element of the reply array is returned as a
' String. The endpoint address is set once in the constructor and shared by all calls on that
' instance.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace GammaWSRem
	
	''' <summary>
	''' The binding namespace must match the service's, or the request elements will not be
	''' recognised by the server.
	''' </summary>
	<System.Web.Services.WebServiceBindingAttribute(Name:="GarveVanSoap", [Namespace]:="http://garvevan.com/webservices/"), _
	 System.ComponentModel.DesignerCategoryAttribute("code"), _
	 System.Diagnostics.DebuggerStepThroughAttribute()> _
	Public Class GarveVan
		Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
		
        Public Sub New()
            MyBase.New()
            ' This is only a default; callers may assign Url before any call to target another
            ' server.
            Me.Url = "http://www.webservices.example/gammaado/garvevan.asmx"
        End Sub
		
		''' <summary>
		''' With wrapped literal style, the parameter names become the XML element names, so
		''' renaming a parameter changes the message the service receives.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://garvevan.com/webservices/CheckStock", RequestNamespace:="http://garvevan.com/webservices/", ResponseNamespace:="http://garvevan.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As String
			' The array order must follow the parameter list, because the serializer pairs values
			' with parameters by position.
			Dim results() As Object = Me.Invoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML})
            Return CType(results(0), String)
		End Function

        ''' <summary>
        ''' Returns at once; callback fires on completion and asyncState is handed back unchanged
        ''' through the IAsyncResult.
        ''' </summary>
        Public Function BeginCheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Must receive the IAsyncResult from BeginCheckStock; a SOAP fault from the server is
        ''' raised here as an exception.
        ''' </summary>
        Public Function EndCheckStock(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function

		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://garvevan.com/webservices/PlaceOrder", RequestNamespace:="http://garvevan.com/webservices/", ResponseNamespace:="http://garvevan.com/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As String
            Dim results() As Object = Me.Invoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML})
            Return CType(results(0), String)
        End Function

        Public Function BeginPlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML}, callback, asyncState)
        End Function

        Public Function EndPlaceOrder(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), String)
        End Function
    End Class
	
End Namespace
