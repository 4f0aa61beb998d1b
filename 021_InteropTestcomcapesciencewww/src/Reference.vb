' Calls a remote SOAP weather service over HTTP. AirportWeather exposes one operation per reading,
' and each takes a single string argument and returns either a string or a WeatherSummary. Every
' operation comes in three forms: a blocking call through Invoke, and a Begin/End pair through
' BeginInvoke and EndInvoke that must be used together. All of them send to the endpoint in the
' inherited Url property, which the constructor sets. The attributes on each blocking method
' decide the RPC-style message layout for both its blocking and its asynchronous forms.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' The binding name and namespace tie this proxy to one binding of the service description.
''' DesignerCategory("code") makes the class open as code rather than on a design surface.
''' DebuggerStepThrough makes the debugger step over these members.
''' </summary>
<System.Web.Services.WebServiceBindingAttribute(Name:="AirportWeatherBinding", [Namespace]:="http://www.capeclear.com/AirportWeather.wsdl"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class AirportWeather
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Url is only the starting target. Callers may assign Url afterwards to reach another
    ''' endpoint, and each later call uses the value current when it is sent.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.Url = "http://www.capescience.com/ccgw/GWXmlServlet"
    End Sub
    
    ''' <summary>
    ''' The first attribute argument is the SOAPAction value sent with the request. The request and
    ''' response namespaces qualify the RPC wrapper elements, so all three must stay matched to what
    ''' the server uses.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("capeconnect:AirportWeather:com.capeclear.weatherstation.Station#getLocation", RequestNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station", ResponseNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station")>  _
    Public Function getLocation(ByVal arg0 As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        ' The name passed to Invoke must equal this method's own name, because the base class
        ' finds the attributes above by that name. arg0 becomes the single parameter part of the
        ' request.
        Dim results() As Object = Me.Invoke("getLocation", New Object() {arg0})
        ' Invoke returns the response parts in order, so index 0 is the element named "return" by
        ' SoapElementAttribute. A nil return comes back as Nothing.
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' Sends the same request without blocking. If a callback is given, it runs when the call
    ''' completes, and asyncState is carried on the returned IAsyncResult.
    ''' </summary>
    Public Function BegingetLocation(ByVal arg0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getLocation", New Object() {arg0}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' This must get the IAsyncResult returned by BegingetLocation. It waits if the call is still
    ''' running and rethrows any transport error or SOAP fault raised during the call.
    ''' </summary>
    Public Function EndgetLocation(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' Follows the same pattern as getLocation. Only the action and the operation name differ.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("capeconnect:AirportWeather:com.capeclear.weatherstation.Station#getWind", RequestNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station", ResponseNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station")>  _
    Public Function getWind(ByVal arg0 As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        Dim results() As Object = Me.Invoke("getWind", New Object() {arg0})
        Return CType(results(0),String)
    End Function
    
    Public Function BegingetWind(ByVal arg0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getWind", New Object() {arg0}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' The result is taken from index 0, as in the blocking form, so both forms return the same
    ''' value for the same response.
    ''' </summary>
    Public Function EndgetWind(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' The action text is split over two lines with &amp;, and the parts are joined into one
    ''' constant, so the action is still one unbroken value.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("capeconnect:AirportWeather:com.capeclear.weatherstation.Station#getSkyCondit"& _ 
        "ions", RequestNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station", ResponseNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station")>  _
    Public Function getSkyConditions(ByVal arg0 As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        Dim results() As Object = Me.Invoke("getSkyConditions", New Object() {arg0})
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' The name string here must match getSkyConditions exactly. BeginInvoke reads that method's
    ''' attributes, not attributes on this method.
    ''' </summary>
    Public Function BegingetSkyConditions(ByVal arg0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getSkyConditions", New Object() {arg0}, callback, asyncState)
    End Function
    
    Public Function EndgetSkyConditions(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' The name is split across lines in the same way as the sky-conditions action. The joined
    ''' value is what goes on the wire.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("capeconnect:AirportWeather:com.capeclear.weatherstation.Station#getVisibil"& _ 
        "ity", RequestNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station", ResponseNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station")>  _
    Public Function getVisibility(ByVal arg0 As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        Dim results() As Object = Me.Invoke("getVisibility", New Object() {arg0})
        Return CType(results(0),String)
    End Function
    
    Public Function BegingetVisibility(ByVal arg0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getVisibility", New Object() {arg0}, callback, asyncState)
    End Function
    
    Public Function EndgetVisibility(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' The temperature is returned as text. Any units or number format are whatever the service
    ''' puts in the return element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("capeconnect:AirportWeather:com.capeclear.weatherstation.Station#getTempera"& _ 
        "ture", RequestNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station", ResponseNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station")>  _
    Public Function getTemperature(ByVal arg0 As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        Dim results() As Object = Me.Invoke("getTemperature", New Object() {arg0})
        Return CType(results(0),String)
    End Function
    
    Public Function BegingetTemperature(ByVal arg0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getTemperature", New Object() {arg0}, callback, asyncState)
    End Function
    
    Public Function EndgetTemperature(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    ''' <summary>
    ''' Here the trailing &amp; joins an empty piece, so the action stays the text before it.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("capeconnect:AirportWeather:com.capeclear.weatherstation.Station#getPressure"& _ 
        "", RequestNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station", ResponseNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station")>  _
    Public Function getPressure(ByVal arg0 As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        Dim results() As Object = Me.Invoke("getPressure", New Object() {arg0})
        Return CType(results(0),String)
    End Function
    
    Public Function BegingetPressure(ByVal arg0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getPressure", New Object() {arg0}, callback, asyncState)
    End Function
    
    Public Function EndgetPressure(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("capeconnect:AirportWeather:com.capeclear.weatherstation.Station#getHumidity"& _ 
        "", RequestNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station", ResponseNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station")>  _
    Public Function getHumidity(ByVal arg0 As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        Dim results() As Object = Me.Invoke("getHumidity", New Object() {arg0})
        Return CType(results(0),String)
    End Function
    
    Public Function BegingetHumidity(ByVal arg0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getHumidity", New Object() {arg0}, callback, asyncState)
    End Function
    
    Public Function EndgetHumidity(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("capeconnect:AirportWeather:com.capeclear.weatherstation.Station#getSummary"& _ 
        "", RequestNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station", ResponseNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station")>  _
    Public Function getSummary(ByVal arg0 As String) As <System.Xml.Serialization.SoapElementAttribute("return")> WeatherSummary
        Dim results() As Object = Me.Invoke("getSummary", New Object() {arg0})
        ' CType only casts here. The object is already a WeatherSummary when Invoke returns, and a
        ' nil return gives Nothing, not an empty summary.
        Return CType(results(0),WeatherSummary)
    End Function
    
    Public Function BegingetSummary(ByVal arg0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getSummary", New Object() {arg0}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Callers that started with BegingetSummary must end here to get the typed summary. Any fault
    ''' from the call surfaces at this point, not in the callback.
    ''' </summary>
    Public Function EndgetSummary(ByVal asyncResult As System.IAsyncResult) As WeatherSummary
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),WeatherSummary)
    End Function
    
    ''' <summary>
    ''' The result is returned unparsed, as a single string, like the single-reading operations.
    ''' </summary>
    <System.Web.Services.Protocols.SoapRpcMethodAttribute("capeconnect:AirportWeather:com.capeclear.weatherstation.Station#getOb", RequestNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station", ResponseNamespace:="capeconnect:AirportWeather:com.capeclear.weatherstation.Station")>  _
    Public Function getOb(ByVal arg0 As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
        Dim results() As Object = Me.Invoke("getOb", New Object() {arg0})
        Return CType(results(0),String)
    End Function
    
    Public Function BegingetOb(ByVal arg0 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("getOb", New Object() {arg0}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Each BegingetOb call needs exactly one matching EndgetOb call to collect its result or its
    ''' fault.
    ''' </summary>
    Public Function EndgetOb(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
End Class

''' <summary>
''' SoapType maps the encoded type name and namespace in the response onto this class. These values
''' must match the service's schema, or the summary cannot be read into it.
''' </summary>
<System.Xml.Serialization.SoapTypeAttribute("WeatherSummary", "http://www.capeclear.com/AirportWeather.xsd")>  _
Public Class WeatherSummary
    
    ''' <summary>
    ''' Public fields are filled by element name, so renaming a field breaks the mapping. A field
    ''' whose element is missing from a response keeps its default of Nothing.
    ''' </summary>
    Public location As String
    
    Public wind As String
    
    Public sky As String
    
    ''' <summary>
    ''' Every reading is kept as text, so callers must parse values such as temperature themselves.
    ''' </summary>
    Public temp As String
    
    Public humidity As String
    
    Public pressure As String
    
    ''' <summary>
    ''' The last of the seven summary fields. Its text comes from the same response as the others,
    ''' so one getSummary call replaces seven separate calls.
    ''' </summary>
    Public visibility As String
End Class
