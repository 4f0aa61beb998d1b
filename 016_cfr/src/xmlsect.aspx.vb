Option Explicit On 
Public Class XMLSect
    Inherits System.Web.UI.Page
    Public strID As String
    Public soapClient
    Public strConnect As String
    Public strXHTML As String
    Public strURL As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Response.Buffer = True
        Response.Expires = 0
        strConnect = Application("strConnect")
        strURL = Application("strCFRURL")

        strID = "ti21st-ch1scBpn101sn9"

        soapClient = CreateObject("MSSOAP.SoapClient")
        soapClient.ClientProperty("ServerHTTPRequest") = True
        soapClient.mssoapinit(strURL + "CFRSectWS.wsdl", "CFRSectWS", "CFRSectSoapPort")
        strXHTML = soapClient.GetSectById(strConnect, "XML", strID)

        soapClient = Nothing

        Response.Write(strXHTML)
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

End Class
