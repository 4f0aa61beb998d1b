' Defines the XML shapes of a crosstab time-series request and two SOAP client proxies that send
' such a request as a string. clsCT_Untyped and clsCT_Typed map the same "crosstab" root element:
' the untyped pair keeps every value as text, while the typed pair converts some values to Integer
' and Boolean. Each ReportsWS proxy offers TimeSeriesValidated and TimeSeriesReport, and each of
' these can be called synchronously or as a Begin/End pair. Each takes a request document string
' and returns the response body as a string. Setting AuthenticateValue before a call adds the
' credentials header to that call.
Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

   
''' <summary>
''' Both clsCT_Untyped and clsCT_Typed declare the same root name and namespace, so XmlSerializer
''' can read one request document into either shape.
''' </summary>
<System.Xml.Serialization.XmlRoot("crosstab", [Namespace]:="http://crosstab-samples.example/services/crosstabs/request", IsNullable:=false)>  _
Public Class clsCT_Untyped
	
	Public title As String
	
	''' <summary>
	''' A null value here makes XmlSerializer leave out the timeseries element, and a missing
	''' element reads back as Nothing.
	''' </summary>
	Public timeseries As clsTS_Untyped
	
End Class

''' <summary>
''' Every field is a String, so any element text is accepted unchanged on read, such as "yes" for a
''' flag or "abc" for datacolumns.
''' </summary>
Public Class clsTS_Untyped
	
	Public datatable As String
	
	Public rowsby As String
	
	Public startdate As String
	
	Public starttime As String
	
	Public interval As String
	
	''' <summary>
	''' datacolumns, count, avgvalue, rowtotals, coltotals and nulltozero are typed Integer or
	''' Boolean in clsTS_Typed; here they hold raw text.
	''' </summary>
	Public datacolumns As String
	
	Public count As String
	
	Public avgvalue As String
	
	Public rowtotals As String
	
	Public coltotals As String
	
	Public nulltozero As String
	
	Public format As String
	
End Class

<System.Xml.Serialization.XmlRoot("crosstab", [Namespace]:="http://crosstab-samples.example/services/crosstabs/request", IsNullable:=false)>  _
Public Class clsCT_Typed
	
	Public title As String
	
	Public timeseries As clsTS_Typed
	
End Class

''' <summary>
''' XmlSerializer converts text using XML Schema rules, so datacolumns must be an integer and each
''' flag must be true, false, 1 or 0. Any other text makes Deserialize throw
''' InvalidOperationException.
''' </summary>
Public Class clsTS_Typed
	
	Public datatable As String
	
	Public rowsby As String
	
	Public startdate As String
	
	Public starttime As String
	
	Public interval As String
	
	''' <summary>
	''' Because Integer is a value type, the element is always written (0 if unset), and a missing
	''' element reads as 0.
	''' </summary>
	Public datacolumns As Integer
	
	''' <summary>
	''' The Boolean flags are written as "true" or "false", and a missing element reads as False.
	''' </summary>
	Public count As Boolean
	
	Public avgvalue As Boolean
	
	Public rowtotals As Boolean
	
	Public coltotals As Boolean
	
	Public nulltozero As Boolean
	
	Public format As String
	
End Class


Namespace RemReports
	
	<System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.Web.Services.WebServiceBindingAttribute(Name:="ReportsWSSoap", [Namespace]:="http://crosstab-samples.example/services/crosstabs/")>  _
	Public Class ReportsWS
		Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
		
		''' <summary>
		''' With Required:=False on both operations, the header is sent only when this field is not
		''' Nothing, so assign it before invoking.
		''' </summary>
		Public AuthenticateValue As Authenticate
		
		Public Sub New()
			MyBase.New
			' Callers can reassign Url before any call to target a different endpoint.
			Me.Url = "https://www.crosstab-reports.example/reportsws/reportsws.asmx"
		End Sub
		
		''' <summary>
		''' In Wrapped literal style, the body is an element named after the operation, holding one
		''' RequestDoc element. Any XML passed in RequestDoc travels as escaped text, not as markup.
		''' </summary>
		<System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticateValue", Required:=False),  _
		 System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crosstab-samples.example/services/crosstabs/TimeSeriesValidated", RequestNamespace:="http://crosstab-samples.example/services/crosstabs/", ResponseNamespace:="http://crosstab-samples.example/services/crosstabs/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function TimeSeriesValidated(ByVal RequestDoc As String) As String
			' Invoke finds this method's SOAP metadata by the name passed in, so the string must
			' match the method name. results(0) holds the single return value.
			Dim results() As Object = Me.Invoke("TimeSeriesValidated", New Object() {RequestDoc})
			Return CType(results(0),String)
		End Function
		
		''' <summary>
		''' BeginInvoke uses the same metadata as TimeSeriesValidated, so the action and header
		''' rules are the same as the synchronous call.
		''' </summary>
		Public Function BeginTimeSeriesValidated(ByVal RequestDoc As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
			Return Me.BeginInvoke("TimeSeriesValidated", New Object() {RequestDoc}, callback, asyncState)
		End Function
		
		''' <summary>
		''' asyncResult must come from BeginTimeSeriesValidated; EndInvoke blocks until completion
		''' and rethrows any SOAP fault or transport error.
		''' </summary>
		Public Function EndTimeSeriesValidated(ByVal asyncResult As System.IAsyncResult) As String
			Dim results() As Object = Me.EndInvoke(asyncResult)
			Return CType(results(0),String)
		End Function
		
		''' <summary>
		''' This is the same request and header pattern as TimeSeriesValidated, only under a
		''' different SOAP action.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crosstab-samples.example/services/crosstabs/TimeSeriesReport", RequestNamespace:="http://crosstab-samples.example/services/crosstabs/", ResponseNamespace:="http://crosstab-samples.example/services/crosstabs/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
		 System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticateValue", Required:=False)>  _
		Public Function TimeSeriesReport(ByVal RequestDoc As String) As String
			Dim results() As Object = Me.Invoke("TimeSeriesReport", New Object() {RequestDoc})
			Return CType(results(0),String)
		End Function
		
		Public Function BeginTimeSeriesReport(ByVal RequestDoc As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
			Return Me.BeginInvoke("TimeSeriesReport", New Object() {RequestDoc}, callback, asyncState)
		End Function
		
		''' <summary>
		''' asyncResult must come from BeginTimeSeriesReport.
		''' </summary>
		Public Function EndTimeSeriesReport(ByVal asyncResult As System.IAsyncResult) As String
			Dim results() As Object = Me.EndInvoke(asyncResult)
			Return CType(results(0),String)
		End Function
	End Class
	
	''' <summary>
	''' This is a distinct type from IXVERAReports.Authenticate, so an instance of one cannot be
	''' assigned to the other proxy.
	''' </summary>
	<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crosstab-samples.example/services/crosstabs/"),  _
	 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://crosstab-samples.example/services/crosstabs/", IsNullable:=false)>  _
	Public Class Authenticate
		Inherits System.Web.Services.Protocols.SoapHeader
		
		''' <summary>
		''' ServerName, UserName and Password are each written as a child element of the
		''' Authenticate header, and a null field is left out.
		''' </summary>
		Public ServerName As String
		
		Public UserName As String
		
		Public Password As String
	End Class
End Namespace

Namespace IXVERAReports
	
	''' <summary>
	''' This proxy declares the same operations and binding as RemReports.ReportsWS; only its
	''' default Url differs, pointing at the local host.
	''' </summary>
	<System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.Web.Services.WebServiceBindingAttribute(Name:="ReportsWSSoap", [Namespace]:="http://crosstab-samples.example/services/crosstabs/")>  _
	Public Class ReportsWS
		Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
		
		Public AuthenticateValue As Authenticate
		
		Public Sub New()
			MyBase.New
			' The default targets the local machine, so reassign Url to reach another server.
			Me.Url = "http://localhost/reportsws/reportsws.asmx"
		End Sub
		
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crosstab-samples.example/services/crosstabs/TimeSeriesValidated", RequestNamespace:="http://crosstab-samples.example/services/crosstabs/", ResponseNamespace:="http://crosstab-samples.example/services/crosstabs/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
		 System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticateValue", Required:=False)>  _
		Public Function TimeSeriesValidated(ByVal RequestDoc As String) As String
			Dim results() As Object = Me.Invoke("TimeSeriesValidated", New Object() {RequestDoc})
			Return CType(results(0),String)
		End Function
		
		Public Function BeginTimeSeriesValidated(ByVal RequestDoc As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
			Return Me.BeginInvoke("TimeSeriesValidated", New Object() {RequestDoc}, callback, asyncState)
		End Function
		
		Public Function EndTimeSeriesValidated(ByVal asyncResult As System.IAsyncResult) As String
			Dim results() As Object = Me.EndInvoke(asyncResult)
			Return CType(results(0),String)
		End Function
		
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crosstab-samples.example/services/crosstabs/TimeSeriesReport", RequestNamespace:="http://crosstab-samples.example/services/crosstabs/", ResponseNamespace:="http://crosstab-samples.example/services/crosstabs/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
		 System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticateValue", Required:=False)>  _
		Public Function TimeSeriesReport(ByVal RequestDoc As String) As String
			Dim results() As Object = Me.Invoke("TimeSeriesReport", New Object() {RequestDoc})
			Return CType(results(0),String)
		End Function
		
		Public Function BeginTimeSeriesReport(ByVal RequestDoc As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
			Return Me.BeginInvoke("TimeSeriesReport", New Object() {RequestDoc}, callback, asyncState)
		End Function
		
		Public Function EndTimeSeriesReport(ByVal asyncResult As System.IAsyncResult) As String
			Dim results() As Object = Me.EndInvoke(asyncResult)
			Return CType(results(0),String)
		End Function
	End Class
	
	''' <summary>
	''' This type has the same XML shape as RemReports.Authenticate, but AuthenticateValue on this
	''' proxy accepts only this type.
	''' </summary>
	<System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://crosstab-samples.example/services/crosstabs/", IsNullable:=false),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crosstab-samples.example/services/crosstabs/")>  _
	Public Class Authenticate
		Inherits System.Web.Services.Protocols.SoapHeader
		
		Public ServerName As String
		
		Public UserName As String
		
		Public Password As String
	End Class
End Namespace
