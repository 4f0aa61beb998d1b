Option Explicit On 
Public Class OpenTOC
    Inherits System.Web.UI.Page
    Public strID As String
    Public soapClient
    Public strConnect As String
    Public strXHTML As String
    Public strURL As String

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

    ' ----------------------------------------------------------------------
    ' Page_Load
    ' Return XHTML version of a part or subpart TOC (or any other TOC) for 
    ' display in right-hand index frame.
    ' Takes TOC ID from query string
    ' ----------------------------------------------------------------------
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Response.Buffer = True
        Response.Expires = 0
        strConnect = Application.Item("strConnect")
        strURL = Application.Item("strCFRURL")

        strID = Request.QueryString("TocID")
        If strID = "" Then
            strID = "ti0"
        End If

        soapClient = CreateObject("MSSOAP.SoapClient")
        soapClient.ClientProperty("ServerHTTPRequest") = True
        If InStr(strID, "sn") > 0 Then
            Server.ScriptTimeout = 300
            soapClient.mssoapinit(strURL + "CFRSectWS.wsdl", "CFRSectWS", "CFRSectSoapPort")
            strXHTML = soapClient.GetSectById(strConnect, "XHTML", strID)
            Server.ScriptTimeout = 90
        Else
            soapClient.mssoapinit(strURL + "CFRTocWS.wsdl", "CFRTocWS", "CFRTocSoapPort")
            strXHTML = soapClient.GetTocById(strConnect, "", "XHTML", strID)

            ' Handle case when title and subtitle ID arguments are identical
            If Len(strXHTML) < 500 Then
                If InStr(strXHTML, "ERROR: Table of contents missing") > 0 Then
                    If InStr(strID, "ch") = 0 Then
                        strID = Replace(strID, "st_", "")
                        strID = strID & "stA"
                        strXHTML = soapClient.GetTocById(strConnect, "", "XHTML", strID)
                        If Len(strXHTML) < 500 Then
                            strID = Replace(strID, "stA", "stB")
                            strXHTML = soapClient.GetTocById(strConnect, "", "XHTML", strID)
                        End If
                    End If
                End If
            End If

        End If
        soapClient = Nothing

        Response.Write(strXHTML)
    End Sub

End Class
