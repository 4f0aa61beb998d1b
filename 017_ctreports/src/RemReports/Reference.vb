' A second SOAP client proxy for the same TimeSeriesReport operation and Authenticate header, in a
' separate namespace so both can be used side by side. Only the default endpoint differs from the
' other proxy, and this one uses HTTPS. The attribute order on TimeSeriesReport is reversed, which
' has no effect on the request produced. As with the other proxy, AuthenticateValue must be set
' before calling so the header is attached, and Begin/End calls must be paired.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace RemReports
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ReportsWSSoap", [Namespace]:="http://crosstab-samples.example/services/crosstabs/")>  _
    Public Class ReportsWS
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Read by the framework at call time because TimeSeriesReport's SoapHeader attribute
        ''' refers to this field by name.
        ''' </summary>
        Public AuthenticateValue As Authenticate
        
        Public Sub New()
            MyBase.New
            ' Default endpoint over HTTPS; Url can be reassigned after construction.
            Me.Url = "https://www.miralix.ws/reportsws/reportsws.asmx"
        End Sub
        
        ''' <summary>
        ''' Request and response elements both use the service namespace, with RequestDoc wrapped in
        ''' an element named for the operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crosstab-samples.example/services/crosstabs/TimeSeriesReport", RequestNamespace:="http://crosstab-samples.example/services/crosstabs/", ResponseNamespace:="http://crosstab-samples.example/services/crosstabs/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticateValue")>  _
        Public Function TimeSeriesReport(ByVal RequestDoc As String) As String
            ' The operation name string must match this method, since Invoke uses it to look up
            ' the SOAP metadata; element 0 of the result is the returned document.
            Dim results() As Object = Me.Invoke("TimeSeriesReport", New Object() {RequestDoc})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginTimeSeriesReport(ByVal RequestDoc As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Asynchronous start; the IAsyncResult returned must later be given to
            ' EndTimeSeriesReport.
            Return Me.BeginInvoke("TimeSeriesReport", New Object() {RequestDoc}, callback, asyncState)
        End Function
        
        Public Function EndTimeSeriesReport(ByVal asyncResult As System.IAsyncResult) As String
            ' Blocks until completion and rethrows any exception raised during the call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crosstab-samples.example/services/crosstabs/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://crosstab-samples.example/services/crosstabs/", IsNullable:=false)>  _
    Public Class Authenticate
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' These three fields become the child elements of the header sent with each request.
        ''' </summary>
        Public ServerName As String
        
        Public UserName As String
        
        Public Password As String
    End Class
End Namespace
