' Client-side SOAP proxy and XML data contracts for a report web service. OrdersCTService turns
' each call into a document/literal SOAP request posted to its Url, and the other classes define
' the XML shapes that are sent and received. Every operation except TestReport takes one request
' object derived from RequestContext. Every operation returns a ResponseContext whose Item carries
' the payload, and the payload's runtime type decides its element name on the wire. Each operation
' has three forms: a blocking call through Invoke, and a Begin/End pair through
' BeginInvoke/EndInvoke that must be used together on the same IAsyncResult. A value-type field
' paired with a Specified Boolean is written only when that flag is True, so callers must set
' both, and all types share one XML namespace that must match the server's for fields to bind.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CROrdersWS
    
    ''' <summary>
    ''' The binding name and namespace must match the service description, because every SOAP action
    ''' and schema type below uses that same namespace. The XmlInclude on ParameterValue makes the
    ''' serializer built for this proxy aware of ParameterValue and, through its own XmlInclude
    ''' list, of its subclasses. DebuggerStepThrough makes the debugger step over these members
    ''' instead of into them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="OrdersCTServiceSoap", [Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ParameterValue))>  _
    Public Class OrdersCTService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each new instance targets the address below. Every Invoke and BeginInvoke reads Url at
        ''' call time, so assigning a new Url afterwards redirects all later calls made through this
        ''' instance.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The default endpoint is on the local machine, so a service hosted anywhere else is
            ' reached only if Url is overwritten before the first call.
            Me.Url = "http://localhost/crordersws/crordersws.asmx"
        End Sub
        
        ''' <summary>
        ''' The attribute sets the SOAPAction header and, with Wrapped style, places the single
        ''' argument inside a GetGroupLevelData element in the service namespace. The parameter name
        ''' request becomes the child element name, so renaming the parameter changes the message
        ''' the server receives. Literal use means the body follows the schema types directly, with
        ''' no SOAP encoding.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crystaldecisions.com/reportwebservice/9.1/GetGroupLevelData", RequestNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", ResponseNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGroupLevelData(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal request As GroupLevelDataRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResponseContext
            ' Invoke finds this method's metadata by the name string, so the string must equal the
            ' function's own name. It serializes the request, posts it to Url and blocks until the
            ' reply is parsed. A SOAP fault surfaces as a SoapException and a transport failure as
            ' a WebException, so in those cases nothing is returned.
            Dim results() As Object = Me.Invoke("GetGroupLevelData", New Object() {request})
            ' results(0) holds the deserialized return element. Because the return is nillable, a
            ' nil reply yields Nothing rather than an empty ResponseContext, so test for Nothing
            ' before reading Item or ErrorInfo.
            Return CType(results(0),ResponseContext)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking the caller. The callback runs when the reply
        ''' has arrived, and asyncState is handed back through the IAsyncResult for the caller's own
        ''' bookkeeping.
        ''' </summary>
        Public Function BeginGetGroupLevelData(ByVal request As GroupLevelDataRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetGroupLevelData", New Object() {request}, callback, asyncState)
        End Function
        
        Public Function EndGetGroupLevelData(ByVal asyncResult As System.IAsyncResult) As ResponseContext
            ' Must be given the IAsyncResult returned by BeginGetGroupLevelData. EndInvoke waits
            ' if the call is still running, and any fault or transport error from the call is
            ' thrown here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResponseContext)
        End Function
        
        ''' <summary>
        ''' RequestContext is MustInherit, so the caller must pass an instance of one of the
        ''' subclasses listed in its XmlInclude attributes. The serializer then writes an xsi:type
        ''' naming that subclass, which lets the server read the subclass's extra fields.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crystaldecisions.com/reportwebservice/9.1/GetReportInfo", RequestNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", ResponseNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetReportInfo(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal reqContext As RequestContext) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResponseContext
            ' Same blocking path as GetGroupLevelData; only the method name string, the SOAPAction
            ' and the child element name reqContext differ in the message.
            Dim results() As Object = Me.Invoke("GetReportInfo", New Object() {reqContext})
            Return CType(results(0),ResponseContext)
        End Function
        
        Public Function BeginGetReportInfo(ByVal reqContext As RequestContext, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetReportInfo", New Object() {reqContext}, callback, asyncState)
        End Function
        
        Public Function EndGetReportInfo(ByVal asyncResult As System.IAsyncResult) As ResponseContext
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResponseContext)
        End Function
        
        ''' <summary>
        ''' The ExportRequestContext is written as a reqContext element inside an Export wrapper.
        ''' Whatever the server places in the reply's Item arrives as one of the five types listed
        ''' on ResponseContext.Item, or as Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crystaldecisions.com/reportwebservice/9.1/Export", RequestNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", ResponseNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Export(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal reqContext As ExportRequestContext) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResponseContext
            Dim results() As Object = Me.Invoke("Export", New Object() {reqContext})
            Return CType(results(0),ResponseContext)
        End Function
        
        Public Function BeginExport(ByVal reqContext As ExportRequestContext, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Export", New Object() {reqContext}, callback, asyncState)
        End Function
        
        Public Function EndExport(ByVal asyncResult As System.IAsyncResult) As ResponseContext
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResponseContext)
        End Function
        
        ''' <summary>
        ''' Like GetReportInfo, this takes the abstract base type, so any listed subclass can be
        ''' passed, and the xsi:type tells the server which one was sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crystaldecisions.com/reportwebservice/9.1/Refresh", RequestNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", ResponseNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Refresh(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal reqContext As RequestContext) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResponseContext
            Dim results() As Object = Me.Invoke("Refresh", New Object() {reqContext})
            Return CType(results(0),ResponseContext)
        End Function
        
        Public Function BeginRefresh(ByVal reqContext As RequestContext, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Refresh", New Object() {reqContext}, callback, asyncState)
        End Function
        
        Public Function EndRefresh(ByVal asyncResult As System.IAsyncResult) As ResponseContext
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResponseContext)
        End Function
        
        ''' <summary>
        ''' The argument type fixes which subclass fields reach the server, but the response shape
        ''' is the same ResponseContext that every other operation here returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crystaldecisions.com/reportwebservice/9.1/DrillGraph", RequestNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", ResponseNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DrillGraph(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal reqContext As DrillDownRequestContext) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResponseContext
            Dim results() As Object = Me.Invoke("DrillGraph", New Object() {reqContext})
            Return CType(results(0),ResponseContext)
        End Function
        
        Public Function BeginDrillGraph(ByVal reqContext As DrillDownRequestContext, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DrillGraph", New Object() {reqContext}, callback, asyncState)
        End Function
        
        Public Function EndDrillGraph(ByVal asyncResult As System.IAsyncResult) As ResponseContext
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResponseContext)
        End Function
        
        ''' <summary>
        ''' A FindGroupContext carries the shared RequestContext fields plus its own, and all of
        ''' them are serialized into the reqContext element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crystaldecisions.com/reportwebservice/9.1/FindGroup", RequestNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", ResponseNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FindGroup(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal reqContext As FindGroupContext) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResponseContext
            Dim results() As Object = Me.Invoke("FindGroup", New Object() {reqContext})
            Return CType(results(0),ResponseContext)
        End Function
        
        Public Function BeginFindGroup(ByVal reqContext As FindGroupContext, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("FindGroup", New Object() {reqContext}, callback, asyncState)
        End Function
        
        Public Function EndFindGroup(ByVal asyncResult As System.IAsyncResult) As ResponseContext
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResponseContext)
        End Function
        
        ''' <summary>
        ''' Exceptions from a failed FindText call propagate straight to the caller, because the
        ''' proxy adds no handling around Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crystaldecisions.com/reportwebservice/9.1/FindText", RequestNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", ResponseNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FindText(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal reqContext As FindTextRequestContext) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResponseContext
            Dim results() As Object = Me.Invoke("FindText", New Object() {reqContext})
            Return CType(results(0),ResponseContext)
        End Function
        
        Public Function BeginFindText(ByVal reqContext As FindTextRequestContext, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("FindText", New Object() {reqContext}, callback, asyncState)
        End Function
        
        Public Function EndFindText(ByVal asyncResult As System.IAsyncResult) As ResponseContext
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResponseContext)
        End Function
        
        ''' <summary>
        ''' If the reply carries a number, it arrives boxed as an Integer in Item under the
        ''' ReturnedInt element. Callers unbox it with CInt after a TypeOf check.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crystaldecisions.com/reportwebservice/9.1/GetLastPageNumber", RequestNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", ResponseNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastPageNumber(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal reqContext As ReportPageRequestContext) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResponseContext
            Dim results() As Object = Me.Invoke("GetLastPageNumber", New Object() {reqContext})
            Return CType(results(0),ResponseContext)
        End Function
        
        Public Function BeginGetLastPageNumber(ByVal reqContext As ReportPageRequestContext, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetLastPageNumber", New Object() {reqContext}, callback, asyncState)
        End Function
        
        Public Function EndGetLastPageNumber(ByVal asyncResult As System.IAsyncResult) As ResponseContext
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResponseContext)
        End Function
        
        ''' <summary>
        ''' A TotallerNodeID placed in the reply arrives in Item under the ReturnedTotallerNodeID
        ''' element; any other returned type lands in the same field.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crystaldecisions.com/reportwebservice/9.1/GetTotaller", RequestNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", ResponseNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTotaller(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal reqContext As TotallerRequestContext) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResponseContext
            Dim results() As Object = Me.Invoke("GetTotaller", New Object() {reqContext})
            Return CType(results(0),ResponseContext)
        End Function
        
        Public Function BeginGetTotaller(ByVal reqContext As TotallerRequestContext, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetTotaller", New Object() {reqContext}, callback, asyncState)
        End Function
        
        Public Function EndGetTotaller(ByVal asyncResult As System.IAsyncResult) As ResponseContext
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResponseContext)
        End Function
        
        ''' <summary>
        ''' The blocking form holds the calling thread for the whole round trip; the
        ''' BeginGetPage/EndGetPage pair below avoids that while producing the same result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crystaldecisions.com/reportwebservice/9.1/GetPage", RequestNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", ResponseNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPage(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal reqContext As PageRequestContext) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResponseContext
            Dim results() As Object = Me.Invoke("GetPage", New Object() {reqContext})
            Return CType(results(0),ResponseContext)
        End Function
        
        Public Function BeginGetPage(ByVal reqContext As PageRequestContext, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetPage", New Object() {reqContext}, callback, asyncState)
        End Function
        
        Public Function EndGetPage(ByVal asyncResult As System.IAsyncResult) As ResponseContext
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResponseContext)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://crystaldecisions.com/reportwebservice/9.1/TestReport", RequestNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", ResponseNamespace:="http://crystaldecisions.com/reportwebservice/9.1/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TestReport() As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResponseContext
            ' New Object(-1) {} is a zero-length array, because an upper bound of -1 gives no
            ' elements. This matches the empty parameter list, so the TestReport wrapper element
            ' is sent with no children.
            Dim results() As Object = Me.Invoke("TestReport", New Object(-1) {})
            Return CType(results(0),ResponseContext)
        End Function
        
        Public Function BeginTestReport(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The asynchronous form also passes the empty argument array; only callback and
            ' asyncState are supplied.
            Return Me.BeginInvoke("TestReport", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndTestReport(ByVal asyncResult As System.IAsyncResult) As ResponseContext
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResponseContext)
        End Function
    End Class
    
    ''' <summary>
    ''' Extends the shared request fields with GroupPath and NumChildren. When passed to
    ''' GetGroupLevelData, it is written with an xsi:type naming this class.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class GroupLevelDataRequest
        Inherits RequestContext
        
        ''' <summary>
        ''' XmlArrayItem names each entry i inside a GroupPath wrapper, so {0, 2} is written as a
        ''' GroupPath element holding two i elements with 0 and 2. A Nothing array leaves the
        ''' wrapper out entirely.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("i", IsNullable:=false)>  _
        Public GroupPath() As Integer
        
        ''' <summary>
        ''' Written as an attribute only when NumChildrenSpecified is True. With the flag left
        ''' False, a value such as 5 is silently dropped and the server sees no attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public NumChildren As Integer
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself off the wire. On a received message the serializer sets
        ''' it True when the attribute was present, which is the only way to tell an absent value
        ''' from 0.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public NumChildrenSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Each XmlInclude registers a subclass, so a parameter typed as this abstract class can carry
    ''' that subclass's fields under an xsi:type naming it. Serializing a subclass not listed here
    ''' throws InvalidOperationException.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GroupLevelDataRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReportPageRequestContext)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ExportRequestContext)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DrillDownRequestContext)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindTextRequestContext)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindGroupContext)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TotallerRequestContext)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PageRequestContext))>  _
    Public MustInherit Class RequestContext
        
        ''' <summary>
        ''' Nillable, so a Nothing value is written as an empty element marked nil rather than left
        ''' out, and the server always sees the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public ReportStateItem As ReportStateInfo
        
        ''' <summary>
        ''' XmlElement on an array writes one ExtraDataItem element per entry, with no wrapper.
        ''' Because entries are nillable, a Nothing entry is written as a nil element, so the count
        ''' and order of entries, gaps included, reach the server.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ExtraDataItem", IsNullable:=true)>  _
        Public ExtraDataItem() As NameValuePair
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public IsForDesignMode As Boolean
        
        ''' <summary>
        ''' The flag also defaults to False, so IsForDesignMode stays off the wire unless both
        ''' fields are set, even when the value itself is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public IsForDesignModeSpecified As Boolean
        
        ''' <summary>
        ''' A String attribute needs no flag: Nothing omits the attribute, while an empty string
        ''' writes it with an empty value.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public ReportUri As String
    End Class
    
    ''' <summary>
    ''' Bundles parameter fields, table logon details and the selection formula into a request.
    ''' ReportInfo uses the same element names and item types for the first two arrays, so those
    ''' arrays can be assigned from a reply into a later request.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class ReportStateInfo
        
        ''' <summary>
        ''' Each entry becomes a repeated ParameterFieldInfoItem element directly under the parent.
        ''' Because the element is not nillable, a Nothing entry is skipped rather than sent as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ParameterFieldInfoItem")>  _
        Public ParameterFieldInfoItem() As ParameterField
        
        <System.Xml.Serialization.XmlElementAttribute("TableLogOnInfoItem")>  _
        Public TableLogOnInfoItem() As TableLogOnInfo
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public RecordSelectionFormula As String
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class ParameterField
        
        ''' <summary>
        ''' The element name is chosen from the runtime type of the value: Boolean is written as
        ''' MinimumValueBool, Decimal as MinimumValueCurrency, Date as MinimumValueDateTime and
        ''' String as MinimumValueString. Reading reverses this mapping. Any other type, such as an
        ''' Integer 5, makes serialization throw, so a whole number has to be stored as a Decimal
        ''' such as 5D.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("MinimumValueBool", GetType(Boolean)),  _
         System.Xml.Serialization.XmlElementAttribute("MinimumValueCurrency", GetType(Decimal)),  _
         System.Xml.Serialization.XmlElementAttribute("MinimumValueDateTime", GetType(Date)),  _
         System.Xml.Serialization.XmlElementAttribute("MinimumValueString", GetType(String))>  _
        Public Item As Object
        
        ''' <summary>
        ''' Same type-to-name mapping as Item, with a Maximum prefix; for example, a Date value here
        ''' is written as MaximumValueDateTime.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("MaximumValueBool", GetType(Boolean)),  _
         System.Xml.Serialization.XmlElementAttribute("MaximumValueCurrency", GetType(Decimal)),  _
         System.Xml.Serialization.XmlElementAttribute("MaximumValueDateTime", GetType(Date)),  _
         System.Xml.Serialization.XmlElementAttribute("MaximumValueString", GetType(String))>  _
        Public Item1 As Object
        
        ''' <summary>
        ''' Repeated ParameterDefaultDiscreteValue elements without a wrapper. Each entry's own Item
        ''' picks its Value element name by type.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ParameterDefaultDiscreteValue")>  _
        Public ParameterDefaultDiscreteValue() As ParameterDiscreteValue
        
        ''' <summary>
        ''' Each entry's runtime subclass chooses its element name: ParameterDiscreteValue is
        ''' written as ParameterCurrentDiscreteValue and ParameterRangeValue as
        ''' ParameterCurrentRangeValue. Discrete and range values can therefore be mixed in one
        ''' array, and their order is kept.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ParameterCurrentDiscreteValue", GetType(ParameterDiscreteValue)),  _
         System.Xml.Serialization.XmlElementAttribute("ParameterCurrentRangeValue", GetType(ParameterRangeValue))>  _
        Public Items() As ParameterValue
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public ParameterFieldName As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public PromptText As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public ReportName As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public EditMask As String
        
        ''' <summary>
        ''' The Specified rule also covers Booleans here: HasCurrentValue set to True is sent only
        ''' when HasCurrentValueSpecified is True, so otherwise the server sees no attribute at all.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public HasCurrentValue As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public HasCurrentValueSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public EnableAllowEditingDefaultValue As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public EnableAllowEditingDefaultValueSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public EnableAllowMultipleValue As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public EnableAllowMultipleValueSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public EnableNullValue As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public EnableNullValueSpecified As Boolean
        
        ''' <summary>
        ''' The proxy passes these Integer values through unchanged. Each of the five U-prefixed
        ''' fields in this class follows the same Specified rule as the Booleans above it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public UParameterValueKind As Integer
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public UParameterValueKindSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public UParameterType As Integer
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public UParameterTypeSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public UDiscreteOrRangeKind As Integer
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public UDiscreteOrRangeKindSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public UDefaultValueSortOrder As Integer
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public UDefaultValueSortOrderSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public UDefaultValueSortMethod As Integer
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public UDefaultValueSortMethodSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Inherits UKind from ParameterValue and adds one typed value. The value's runtime type picks
    ''' its name: Boolean as ValueBool, Decimal as ValueCurrency, Date as ValueDateTime and String
    ''' as ValueString; any other type fails to serialize.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class ParameterDiscreteValue
        Inherits ParameterValue
        
        <System.Xml.Serialization.XmlElementAttribute("ValueBool", GetType(Boolean)),  _
         System.Xml.Serialization.XmlElementAttribute("ValueCurrency", GetType(Decimal)),  _
         System.Xml.Serialization.XmlElementAttribute("ValueDateTime", GetType(Date)),  _
         System.Xml.Serialization.XmlElementAttribute("ValueString", GetType(String))>  _
        Public Item As Object
    End Class
    
    ''' <summary>
    ''' Abstract base for parameter values. ParameterRangeValue must stay in this XmlInclude list so
    ''' the serializer can create it when reading a ParameterCurrentRangeValue element.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ParameterRangeValue)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ParameterDiscreteValue))>  _
    Public MustInherit Class ParameterValue
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public UKind As Integer
        
        ''' <summary>
        ''' UKind reaches the wire only with UKindSpecified set to True. On read, a False flag means
        ''' the attribute was missing, not that its value was 0.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public UKindSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Carried in ResponseContext.ErrorInfo. ErrorMsg is an attribute, so a missing message reads
    ''' back as Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class RequestErrorInfo
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public ErrorMsg As String
    End Class
    
    ''' <summary>
    ''' If a reply omits Width or Height, that field stays 0 and its Specified flag stays False.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class TwipSize
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Width As Integer
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public WidthSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Height As Integer
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public HeightSpecified As Boolean
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class ReportInfo
        
        <System.Xml.Serialization.XmlElementAttribute("ParameterFieldInfoItem")>  _
        Public ParameterFieldInfoItem() As ParameterField
        
        <System.Xml.Serialization.XmlElementAttribute("TableLogOnInfoItem")>  _
        Public TableLogOnInfoItem() As TableLogOnInfo
        
        ''' <summary>
        ''' Has no naming attribute, so the element takes the field name, and a Nothing value is
        ''' simply left out.
        ''' </summary>
        Public PageContentSizeItem As TwipSize
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public ReportTitle As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public ReportFileName As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public PrinterName As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public RecordSelectionFormula As String
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class TableLogOnInfo
        
        ''' <summary>
        ''' Nillable, so a TableLogOnInfo without connection details still sends the element, marked
        ''' nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public ConnectionInfoItem As ConnectionInfo
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public TableName As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public ReportName As String
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class ConnectionInfo
        
        ''' <summary>
        ''' Has no naming attribute, so it is written as an EncodedPassword element with one int
        ''' child per entry. The proxy copies the numbers unchanged and applies no encoding of its
        ''' own.
        ''' </summary>
        Public EncodedPassword() As Integer
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public ServerName As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public DatabaseName As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public UserID As String
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class ResponseContext
        
        ''' <summary>
        ''' The element name in the reply picks the runtime type: ReturnedInt gives a boxed Integer,
        ''' ReturnedDataSet a DataSet, ReturnedReportInfo a ReportInfo, ReturnedString a String and
        ''' ReturnedTotallerNodeID a TotallerNodeID. Test with TypeOf before casting. If none of
        ''' these elements is present, Item stays Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ReturnedDataSet", GetType(DataSet)),  _
         System.Xml.Serialization.XmlElementAttribute("ReturnedInt", GetType(Integer)),  _
         System.Xml.Serialization.XmlElementAttribute("ReturnedReportInfo", GetType(ReportInfo)),  _
         System.Xml.Serialization.XmlElementAttribute("ReturnedString", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("ReturnedTotallerNodeID", GetType(TotallerNodeID))>  _
        Public Item As Object
        
        <System.Xml.Serialization.XmlElementAttribute("ExtraDataItem", IsNullable:=true)>  _
        Public ExtraDataItem() As NameValuePair
        
        ''' <summary>
        ''' Not nillable, so it is Nothing after deserialization unless the reply includes the
        ''' element. Check it together with Item to tell a failure reply from an empty result.
        ''' </summary>
        Public ErrorInfo As RequestErrorInfo
        
        ''' <summary>
        ''' Meaningful only when ReturnedObjectTypeIntSpecified is True; with the flag False, the 0
        ''' in this field means the attribute was absent.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public ReturnedObjectTypeInt As Integer
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ReturnedObjectTypeIntSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public ExceptionTypeName As String
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class TotallerNodeID
        
        ''' <summary>
        ''' Uses default array naming, with an int child per entry, unlike the i children in
        ''' GroupLevelDataRequest. The same path therefore has different child element names in the
        ''' two types.
        ''' </summary>
        Public GroupPath() As Integer
        
        ''' <summary>
        ''' A Short, so values above 32767 cannot be held here. It is read and written only together
        ''' with GroupLevelSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public GroupLevel As Short
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public GroupLevelSpecified As Boolean
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public GroupName As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public GroupNamePath As String
    End Class
    
    ''' <summary>
    ''' Both parts are attributes, so a Nothing name or value is left out on the wire and reads back
    ''' as Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class NameValuePair
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Value As String
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class ExchangeFolderDestinationOptions
        
        ''' <summary>
        ''' Written the same way as ConnectionInfo.EncodedPassword: a wrapper element with one int
        ''' child per entry, copied unchanged.
        ''' </summary>
        Public EncodedPassword() As Integer
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Profile As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public FolderPath As String
        
        ''' <summary>
        ''' Passed through unchanged as an Integer, and written only when UDestinationTypeSpecified
        ''' is True.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public UDestinationType As Integer
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public UDestinationTypeSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Its single attribute is left out when DiskFileName is Nothing, which leaves an element with
    ''' no data.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class DiskFileDestinationOptions
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public DiskFileName As String
    End Class
    
    ''' <summary>
    ''' All six fields are String attributes, each left out when Nothing. MailToList and MailCCList
    ''' are single strings, so any separators between addresses are passed through exactly as
    ''' written.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://crystaldecisions.com/reportwebservice/9.1/")>  _
    Public Class MicrosoftMailDestinationOptions
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public MailToList As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public MailCCList As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public MailSubject As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public MailMessage As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public UserName As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Password As String
    End Class
    
End Namespace
