' Calls four SOAP operations on a remote endpoint and hands back what each returns. Each operation
' takes six optional string arguments and returns a mixed array of result items plus an integer
' output value. Each operation can be called two ways: a blocking call, or a Begin/End pair where
' the End call finishes the request that Begin started. All calls go through the base SOAP client,
' which uses the Url set in the constructor and the attributes on each method to build the request
' and read the reply. Message items found in a reply are read into SqlMessage objects.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Client proxy whose shared state is the inherited connection settings such as Url, timeout and
''' credentials, so one instance serves all four operations. The debugger steps over its code, and
''' the design environment opens it in code view. The binding name and namespace must match the
''' service description, or the SOAP messages will not line up with what the endpoint expects.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SXSBinding", [Namespace]:="http://sqlxml-host.example/SQLXML/Alpha")>  _
Public Class Alpha
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Sets only the endpoint address; every other connection setting keeps the base class default.
    ''' </summary>
    Public Sub New()
        MyBase.New
        ' Callers may assign a different Url after construction and before the first call, and
        ' every later request goes to that address.
        Me.Url = "http://sqlxml-host.example/SQLXML/Alpha"
    End Sub
    
    ''' <summary>
    ''' Document/literal wrapped style means the six arguments are sent as child elements of one
    ''' wrapper element named after the operation, in the request namespace. Because of IsNullable,
    ''' an argument passed as Nothing is still sent as an element marked nil rather than being left
    ''' out.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlxml-host.example/SQLXML/Alpha/GetTop10", RequestNamespace:="http://sqlxml-host.example/SQLXML/Alpha", ResponseNamespace:="http://sqlxml-host.example/SQLXML/Alpha", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTop10(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat1 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat2 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat3 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat4 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat5 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat6 As String, ByRef returnValue As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)> Object() 
        ' Invoke blocks until the reply arrives. It finds this method's attributes by the name
        ' given, so the string must match the method name exactly. A SOAP fault from the server
        ' surfaces as an exception here, and returnValue is then left unchanged.
        Dim results() As Object = Me.Invoke("GetTop10", New Object() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6})
        ' The base class returns the function result first and then the ByRef parameters in
        ' declaration order, so index 1 holds the operation's integer output.
        returnValue = CType(results(1),Integer)
        ' Each array item's type follows the element name in the reply: SqlXml becomes an XmlNode,
        ' SqlRowSet a DataSet, SqlResultCode an Integer, and SqlMessage a SqlMessage. For example,
        ' a reply with one SqlRowSet and one SqlResultCode yields a two-item array: a DataSet,
        ' then an Integer. Callers must test each item's type before using it.
        Return CType(results(0),Object())
    End Function
    
    ''' <summary>
    ''' Sends the same argument array as GetTop10 but returns at once. The request is serialized
    ''' using GetTop10's attributes, found by name, which is why this method carries none of its
    ''' own. The callback runs when the reply arrives, and asyncState is passed back through the
    ''' IAsyncResult.
    ''' </summary>
    Public Function BeginGetTop10(ByVal Cat1 As String, ByVal Cat2 As String, ByVal Cat3 As String, ByVal Cat4 As String, ByVal Cat5 As String, ByVal Cat6 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetTop10", New Object() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Must receive the IAsyncResult from BeginGetTop10 on this same instance. The call blocks if
    ''' the reply has not arrived yet, and rethrows any fault or transport error from the request.
    ''' The result array and returnValue are unpacked exactly as in GetTop10.
    ''' </summary>
    Public Function EndGetTop10(ByVal asyncResult As System.IAsyncResult, ByRef returnValue As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)> Object() 
        Dim results() As Object = Me.EndInvoke(asyncResult)
        returnValue = CType(results(1),Integer)
        Return CType(results(0),Object())
    End Function
    
    ''' <summary>
    ''' Same shape as GetTop10 in arguments, wrapping, nullability and result mapping; only the SOAP
    ''' action and operation name differ.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlxml-host.example/SQLXML/Alpha/GetTop25", RequestNamespace:="http://sqlxml-host.example/SQLXML/Alpha", ResponseNamespace:="http://sqlxml-host.example/SQLXML/Alpha", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTop25(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat1 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat2 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat3 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat4 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat5 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat6 As String, ByRef returnValue As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)> Object() 
        Dim results() As Object = Me.Invoke("GetTop25", New Object() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6})
        returnValue = CType(results(1),Integer)
        Return CType(results(0),Object())
    End Function
    
    ''' <summary>
    ''' Begin half of GetTop25. Pair it with EndGetTop25, because the operation name used to look up
    ''' the serialization settings is fixed here.
    ''' </summary>
    Public Function BeginGetTop25(ByVal Cat1 As String, ByVal Cat2 As String, ByVal Cat3 As String, ByVal Cat4 As String, ByVal Cat5 As String, ByVal Cat6 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetTop25", New Object() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Finishes a BeginGetTop25 call; index 1 is the integer output and index 0 the mixed result
    ''' array.
    ''' </summary>
    Public Function EndGetTop25(ByVal asyncResult As System.IAsyncResult, ByRef returnValue As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)> Object() 
        Dim results() As Object = Me.EndInvoke(asyncResult)
        returnValue = CType(results(1),Integer)
        Return CType(results(0),Object())
    End Function
    
    ''' <summary>
    ''' Same contract as GetTop25, under the GetTop50 action and wrapper element name.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlxml-host.example/SQLXML/Alpha/GetTop50", RequestNamespace:="http://sqlxml-host.example/SQLXML/Alpha", ResponseNamespace:="http://sqlxml-host.example/SQLXML/Alpha", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTop50(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat1 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat2 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat3 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat4 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat5 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat6 As String, ByRef returnValue As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)> Object() 
        Dim results() As Object = Me.Invoke("GetTop50", New Object() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6})
        returnValue = CType(results(1),Integer)
        Return CType(results(0),Object())
    End Function
    
    ''' <summary>
    ''' Starts GetTop50 without blocking. The argument order Cat1 to Cat6 must stay in step with the
    ''' synchronous method's parameter list.
    ''' </summary>
    Public Function BeginGetTop50(ByVal Cat1 As String, ByVal Cat2 As String, ByVal Cat3 As String, ByVal Cat4 As String, ByVal Cat5 As String, ByVal Cat6 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetTop50", New Object() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes GetTop50 and reads its results with the same index layout as the blocking call.
    ''' </summary>
    Public Function EndGetTop50(ByVal asyncResult As System.IAsyncResult, ByRef returnValue As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)> Object() 
        Dim results() As Object = Me.EndInvoke(asyncResult)
        returnValue = CType(results(1),Integer)
        Return CType(results(0),Object())
    End Function
    
    ''' <summary>
    ''' The SqlRowSet item is listed before SqlXml here, but each element name still maps to the
    ''' same type as in the other operations. Results are therefore read the same way.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlxml-host.example/SQLXML/Alpha/GetTop100", RequestNamespace:="http://sqlxml-host.example/SQLXML/Alpha", ResponseNamespace:="http://sqlxml-host.example/SQLXML/Alpha", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTop100(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat1 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat2 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat3 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat4 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat5 As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Cat6 As String, ByRef returnValue As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)> Object() 
        ' Blocking call for GetTop100; its arguments are sent as a wrapped, literal body like the
        ' other three operations.
        Dim results() As Object = Me.Invoke("GetTop100", New Object() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6})
        returnValue = CType(results(1),Integer)
        Return CType(results(0),Object())
    End Function
    
    ''' <summary>
    ''' Starts GetTop100 asynchronously; the matching End call must be EndGetTop100.
    ''' </summary>
    Public Function BeginGetTop100(ByVal Cat1 As String, ByVal Cat2 As String, ByVal Cat3 As String, ByVal Cat4 As String, ByVal Cat5 As String, ByVal Cat6 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetTop100", New Object() {Cat1, Cat2, Cat3, Cat4, Cat5, Cat6}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Unpacks a finished GetTop100 call. The declared item mapping must stay identical to
    ''' GetTop100's so that both paths read the same reply the same way.
    ''' </summary>
    Public Function EndGetTop100(ByVal asyncResult As System.IAsyncResult, ByRef returnValue As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)> Object() 
        Dim results() As Object = Me.EndInvoke(asyncResult)
        returnValue = CType(results(1),Integer)
        Return CType(results(0),Object())
    End Function
End Class

''' <summary>
''' Holds one message item from a reply. Its public fields are read from child elements in the
''' SqlMessage namespace, except IsNested, which is read from an attribute.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlMessage")>  _
Public Class SqlMessage
    
    ''' <summary>
    ''' Bracketed because Class is a Visual Basic keyword; the XML element name is still Class.
    ''' </summary>
    Public [Class] As Integer
    
    ''' <summary>
    ''' Integer fields such as this one stay 0 when the reply leaves out their element.
    ''' </summary>
    Public LineNumber As Integer
    
    ''' <summary>
    ''' String fields stay Nothing when the matching element is missing from the reply.
    ''' </summary>
    Public Message As String
    
    Public Number As Integer
    
    ''' <summary>
    ''' Bracketed because Procedure is a reserved word; it is serialized under the plain name
    ''' Procedure.
    ''' </summary>
    Public [Procedure] As String
    
    Public Server As String
    
    Public Source As String
    
    Public State As Integer
    
    ''' <summary>
    ''' Sent as an XML attribute in the types namespace, not as a child element like the other
    ''' fields.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute([Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types")>  _
    Public IsNested As Boolean
    
    ''' <summary>
    ''' Follows the serializer's Specified pattern and is never serialized itself. It becomes True
    ''' only when the IsNested attribute is present in a reply, and it must be True for IsNested to
    ''' be written when serializing, so a False here means IsNested's value came from no attribute.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public IsNestedSpecified As Boolean
End Class
