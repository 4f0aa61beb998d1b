Option Explicit On
Imports System.Web
Imports System.Web.SessionState
Public Class Results
    Inherits System.Web.UI.Page
    Public strConnect, strSearch As String
    Public intMaxHits, intMinLevel, intMaxLevel As Short
    Public strTitleID As String
    Public lngTOCItems, lngSectItems As Integer
    Public strSearchType As String
    Public strXHTML, strLevel, strInTOC, strInSect As String
    Public soapSearch As Object
    Public strURL As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Response.Buffer = True
        Response.Expires = 0
        strConnect = Application.Item("strConnect")
        strURL = Application.Item("strCFRURL")

        lngTOCItems = Application("lngTOCItems")
        lngSectItems = Application("lngSectItems")

        '' Get search term
        strSearch = Request.QueryString("Term")

        If Len(strSearch) > 0 Then
            strSearch = Replace(strSearch, "+", " ")
        End If


        '' Get VoyFinder carry-over arguments
        intMaxHits = Request.QueryString("MaxHits")
        strLevel = Request.QueryString("Level")
        Select Case strLevel
            Case "Parts"
                intMaxLevel = 6
            Case "Subchapters"
                intMaxLevel = 5
            Case "Chapters"
                intMaxLevel = 4
            Case "Subtitles"
                intMaxLevel = 3
            Case "Titles"
                intMaxLevel = 2
        End Select
        strInTOC = Request.QueryString("InTOC")
        strInSect = Request.QueryString("InSect")
        intMinLevel = 0
        If strInSect = "on" Then
            intMaxLevel = 7
        End If
        If strInSect = "on" And strInTOC = "" Then
            intMinLevel = 7
        End If
        strTitleID = Request.QueryString("Title")
        strTitleID = Replace(strTitleID, "%AO", "")
        strTitleID = Left(strTitleID, InStr(strTitleID & " ", " ") - 1)
        If strTitleID = "All" Then
            strTitleID = ""
        End If

        '' Synthesize SOAP call to CFRSearchWS.GetSearchResults

        soapSearch = CreateObject("MSSOAP.SoapClient")
        soapSearch.ClientProperty("ServerHTTPRequest") = True
        strURL = strURL & "CFRSearchWS.wsdl"
        soapSearch.mssoapinit(strURL, "CFRSearchWS", "CFRSearchSoapPort")
        '' strConnect, strSearch, lngMaxHits, intMinLevel, intMaxLevel, strTitleID, lngTOCItems, lngSectItems, strResultFormat
        strXHTML = soapSearch.GetSearchResults(strConnect, strSearch, intMaxHits, intMinLevel, intMaxLevel, strTitleID, lngTOCItems, lngSectItems, "XHTML")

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
