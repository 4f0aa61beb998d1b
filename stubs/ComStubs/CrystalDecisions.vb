' Stand-in for the report engine's web viewer (CrystalDecisions.Web and CrystalDecisions.Shared):
' only the members that the report page uses. The engine itself is not rebuilt.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace CrystalDecisions.Shared

    Public Class ConnectionInfo
        Public Password As String
    End Class

    Public Class TableLogOnInfo
        Public ReadOnly ConnectionInfo As New ConnectionInfo
    End Class

End Namespace

Namespace CrystalDecisions.Web

    Public Class CrystalReportViewer
        Inherits WebControl

        Public ReportSource As Object
        Public ReadOnly LogOnInfo As New List(Of CrystalDecisions.Shared.TableLogOnInfo) From {New CrystalDecisions.Shared.TableLogOnInfo}

    End Class

End Namespace
