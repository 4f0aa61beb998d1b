Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CROrdersCT.CROrdersWS
Imports CrystalDecisions.Shared

Public Class WebForm1
        Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

        'This call is required by the Web Form Designer.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()

        End Sub

        ''' <summary>
        ''' Init runs on every request, postbacks included, and before Load, so the viewer has its
        ''' source and logon before it handles paging or drill-down events.
        ''' </summary>
        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            '
            InitializeComponent()
            rptOrdersCT.ReportSource = New OrdersCTService

            Dim logoninfo As CrystalDecisions.Shared.TableLogOnInfo
            Dim conninfo As CrystalDecisions.Shared.ConnectionInfo

            ' Only the first table's logon is set here; any other tables in the report get no
            ' password from this page.
            logoninfo = rptOrdersCT.LogOnInfo(0)
            conninfo = logoninfo.ConnectionInfo
            conninfo.Password = "YOUR_DB_PASSWORD"
        End Sub

#End Region

        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            'Put user code to initialize the page here

        End Sub

End Class
