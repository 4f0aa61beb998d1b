' Logs each SOAP request and response of a method marked with LogMessagesAttribute to a file, with
' the time between them. The attribute names LogMessages as the extension, and its file path
' reaches Initialize through GetInitializer. ChainStream puts a memory buffer between the runtime
' and the real stream. The request is copied into the buffer and logged, and the serialized reply
' is logged and then copied out. lngTicks carries the start time from the request stage to the
' response stage.
Imports System.Web.Services.Protocols
Imports System.IO

' This is an attribute that allows the user of the extension to specify
' if and where the logging should be taking place. An instance of this 
' class is created at method scope.

<AttributeUsage(AttributeTargets.Method)> Public Class LogMessagesAttribute
  Inherits SoapExtensionAttribute

  Private m_intPriority As Integer = 0
  Private m_strLogFile As String = "\VBWS10\ReportsWS\Report.log"

  Public Sub New(ByVal strLogFile As String, ByVal intPriority As Integer)
    Me.m_strLogFile = strLogFile
    Me.m_intPriority = intPriority
  End Sub

  Public ReadOnly Property strLogFile() As String
    Get
      Return Me.m_strLogFile
    End Get
  End Property

  Public Overrides Property Priority() As Integer
    Get
      Return Me.m_intPriority
    End Get
    Set(ByVal Value As Integer)
      Me.m_intPriority = Value
    End Set
  End Property

  Public Overrides ReadOnly Property ExtensionType() As Type
    Get
      ' Tells the SOAP runtime which extension class to create for the marked method.
      Return GetType(LogMessages)
    End Get
  End Property

End Class

Public Class LogMessages
  Inherits SoapExtension

  Private strLogFile As String

  Private stmSoap As Stream
  Private stmTemp As Stream

  Private lngTicks As Long

  Public Sub New()
    MyBase.New()
  End Sub

  Public Overrides Function GetInitializer(ByVal serviceType As Type) As Object
    Return Nothing
  End Function

  Public Overrides Function GetInitializer(ByVal methodInfo As LogicalMethodInfo, ByVal attribute As SoapExtensionAttribute) As Object
    Return CType(attribute, LogMessagesAttribute).strLogFile
  End Function

  Public Overrides Sub Initialize(ByVal initializer As Object)
    ' Keeps only the file name and puts it in the temp folder, so \VBWS10\ReportsWS\Report.log
    ' becomes Report.log under GetTempPath.
    Me.strLogFile = Path.Combine(Path.GetTempPath(), Path.GetFileName(initializer.ToString.Replace("\"c, "/"c)))
  End Sub

  Public Overrides Function ChainStream(ByVal stream As Stream) As Stream
    Me.stmSoap = stream
    ' From here on the runtime reads and writes through this buffer, while stmSoap keeps the real
    ' stream.
    Me.stmTemp = New MemoryStream()

    Return stmTemp
  End Function

  Public Overrides Sub ProcessMessage(ByVal message As SoapMessage)
    Select Case message.Stage
      Case SoapMessageStage.BeforeSerialize
      Case SoapMessageStage.AfterSerialize
        lngTicks = Date.Now.Ticks - lngTicks
        WriteResponse(lngTicks)
      Case SoapMessageStage.BeforeDeserialize
        lngTicks = Date.Now.Ticks
        ' The request must reach the buffer now, before the runtime deserializes from it.
        WriteRequest()
      Case SoapMessageStage.AfterDeserialize
    End Select
  End Sub

  Public Sub WriteRequest()
    ' Pulls the incoming request into the buffer, which is rewound at the end so deserialization
    ' starts from its beginning.
    CopyStream(Me.stmSoap, Me.stmTemp)

    Dim fs As FileStream = New FileStream(Me.strLogFile, FileMode.Append, FileAccess.Write)
    Dim sw As StreamWriter = New StreamWriter(fs)

    sw.WriteLine("<!-- SOAP Request at " + Date.Now.ToString + " -->")
    sw.Flush()

    Me.stmTemp.Position = 0L
    CopyStream(Me.stmTemp, fs)

    fs.Close()
    Me.stmTemp.Position = 0L
  End Sub

  Public Sub WriteResponse(ByVal lngTicks As Long)
    Dim fs As FileStream = New FileStream(Me.strLogFile, FileMode.Append, FileAccess.Write)
    Dim sw As StreamWriter = New StreamWriter(fs)

    With sw
      .WriteLine("<!-- SOAP Response at " + Date.Now.ToString + " -->")
      .Flush()

      Me.stmTemp.Position = 0L
      CopyStream(Me.stmTemp, fs)

      ' Ticks are 100 ns units, so 25,000,000 elapsed ticks print as 2.5 seconds.
      .WriteLine("<!-- Response time = " + CStr(lngTicks / 10000000) + " seconds -->")
      .WriteLine("")
      .Flush()
    End With

    Me.stmTemp.Position = 0L
    ' The client receives the reply only through this copy to the real stream.
    CopyStream(Me.stmTemp, Me.stmSoap)

    fs.Close()
  End Sub

  Public Sub CopyStream(ByVal stmSource As Stream, ByVal stmDest As Stream)
    Dim sr As StreamReader = New StreamReader(stmSource)
    Dim sw As StreamWriter = New StreamWriter(stmDest)

    ' Reads as text from the source's current position to its end, then writes it with an added
    ' line break.
    sw.WriteLine(sr.ReadToEnd())
    sw.Flush()
  End Sub
End Class
