Option Explicit On 
Public Class CDefault
    Inherits System.Web.UI.Page
    Public lngTOCItems, lngSectItems As Integer
    Public strTOCItems, strSectItems, strBothItems As String
    Public strCFRURL, strSearchPage As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        strCFRURL = Application("strCFRURL")
        lngTOCItems = Application("lngTOCItems")
        lngSectItems = Application("lngSectItems")
        strTOCItems = FormatNumber(lngTOCItems, 0, TriState.False, TriState.False, TriState.True)
        strSectItems = FormatNumber(lngSectItems, 0, TriState.False, TriState.False, TriState.True)
        strBothItems = FormatNumber(lngTOCItems + lngSectItems, 0, TriState.False, TriState.False, TriState.True)
        strSearchPage = strCFRURL & "results.aspx"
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
