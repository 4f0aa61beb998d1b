' Client proxy for a remote SOAP service that converts whole numbers to Roman numerals and back.
' Each conversion has a blocking call and a Begin/End pair: Begin starts the request and returns
' an IAsyncResult, which must be passed to the matching End call to get the reply.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' SoapHttpClientProtocol does the sending over HTTP, and the RPC attribute on each blocking
''' method sets that operation's SOAP action and namespaces.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="IRomanbinding", [Namespace]:="http://www.borland.com/soapServices/")>  _
Public Class IRomanservice
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' Every call goes to this address unless Url is changed before calling.
        Me.Url = "http://www.romanservice.example/cgi-bin/Romulan.exe/soap/IRoman"
    End Sub
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:Roman-IRoman#IntToRoman", RequestNamespace:="urn:Roman-IRoman", ResponseNamespace:="urn:Roman-IRoman")>  _
    Public Function IntToRoman(ByVal Int As Integer) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        ' Invoke sends the arguments in array order and returns the reply's values, with the
        ' Roman numeral as the first element.
        Dim results() As Object = Me.Invoke("IntToRoman", New Object() {Int})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginIntToRoman(ByVal Int As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("IntToRoman", New Object() {Int}, callback, asyncState)
    End Function
    
    Public Function EndIntToRoman(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke waits until the request started by BeginIntToRoman finishes and rethrows
        ' any error that request raised.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:Roman-IRoman#RomanToInt", RequestNamespace:="urn:Roman-IRoman", ResponseNamespace:="urn:Roman-IRoman")>  _
    Public Function RomanToInt(ByVal Rom As String) As <System.Xml.Serialization.SoapElementAttribute("return")> Integer
        Dim results() As Object = Me.Invoke("RomanToInt", New Object() {Rom})
        ' CType throws if the reply's first value cannot be converted to Integer.
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginRomanToInt(ByVal Rom As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RomanToInt", New Object() {Rom}, callback, asyncState)
    End Function
    
    Public Function EndRomanToInt(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
End Class
