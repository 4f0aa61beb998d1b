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

        ''' <summary>Renders each table of the data that the report web service's Refresh returns.</summary>
        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            If ReportSource Is Nothing Then Return
            Dim objData As System.Data.DataSet = TryCast(ReportSource.Refresh(Nothing).Item, System.Data.DataSet)
            If objData Is Nothing Then Return
            For Each dtbTable As System.Data.DataTable In objData.Tables
                Dim grdTable As New GridView With {.DataSource = dtbTable, .Caption = dtbTable.TableName}
                grdTable.DataBind()
                grdTable.RenderControl(writer)
            Next
        End Sub

    End Class

End Namespace
