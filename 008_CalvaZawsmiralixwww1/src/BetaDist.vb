' Acts as a SOAP client for a remote stock and ordering service with two RPC-style operations,
' each offered as a blocking call and as a Begin/End pair for asynchronous use. Every call sends
' database connection details, a payload and a boolean flag, and returns the single string the
' service replies with. The endpoint is set in the constructor and can be replaced through Url
' before any call.
Option Strict Off
Option Explicit On


<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="clsBetaDistSoapBinding", [Namespace]:="http://betadist.com/wsdl/")>  _
Public Class BetaDist
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' Points at the local machine by default; assign Url afterwards to reach another host.
        Me.Url = "http://localhost/beta/BetaDist.WSDL"
    End Sub
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://betadist.com/action/clsBetaDist.CheckStock", RequestNamespace:="http://betadist.com/message/", ResponseNamespace:="http://betadist.com/message/")>  _
    Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("Result")> String
        ' Invoke finds this method's SOAP attributes by the name passed, so the string must match
        ' the method name and the array order must match the parameter order.
        Dim results() As Object = Me.Invoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginCheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Has no attribute of its own; BeginInvoke reuses the CheckStock method's SOAP description
        ' by name.
        Return Me.BeginInvoke("CheckStock", New Object() {strServer, strDatabase, strUser, strPassword, strSKU, blnXML}, callback, asyncState)
    End Function
    
    Public Function EndCheckStock(ByVal asyncResult As System.IAsyncResult) As String
        ' asyncResult must come from BeginCheckStock; EndInvoke blocks until the reply arrives and
        ' throws any fault.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://betadist.com/action/clsBetaDist.PlaceOrder", RequestNamespace:="http://betadist.com/message/", ResponseNamespace:="http://betadist.com/message/")>  _
    Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As <System.Xml.Serialization.SoapElementAttribute("Result")> String
        ' Follows the CheckStock pattern, with the order XML fifth.
        Dim results() As Object = Me.Invoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginPlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("PlaceOrder", New Object() {strServer, strDatabase, strUser, strPassword, strXML, blnXML}, callback, asyncState)
    End Function
    
    Public Function EndPlaceOrder(ByVal asyncResult As System.IAsyncResult) As String
        ' Pass the IAsyncResult returned by BeginPlaceOrder.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
End Class
