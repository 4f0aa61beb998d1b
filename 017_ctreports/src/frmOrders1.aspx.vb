' A web form that builds an XML crosstab time-series request from the user's choices and sends it
' to one of the two report proxies, showing the reply in txtDoc. On first load, Page_Load fills in
' default credentials. Changing ddlInterval moves the ddlDataCols selection to match the interval.
' cmdResponse_Click reads every setting from the controls, assembles the request text, and uses
' chkRemoteWS to choose which proxy receives it. A new page object is created for each request, so
' the fields below start again from their initial values every time.
Imports System.DateTime
Imports ctreports.RemReports

Public Class frmOrders1
    Inherits System.Web.UI.Page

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

''' <summary>
''' Filled only in cmdResponse_Click and passed as the RequestDoc argument.
''' </summary>
Dim strXML As String                    'Report Request Data
Dim strCrLf As String = vbCrLf          'Carriage return and Linefeed for Return to the Server
''' <summary>
''' Replaced in cmdResponse_Click by a title built from the year, interval and row grouping.
''' </summary>
Dim strTitle As String = "2001 Quarterly Orders by State"
Dim strRowTotals As String = "Yes"
Dim strColTotals As String = "Yes"
Dim strNullToZero As String = "Yes"
Dim dblTimer As Double

Public ServerName As String = "(local)"       'SQL/Oracle Server Addresss
Public UserName As String = "CustUser"          'SQL/Oracle User ID
Public Password As String = "<db-password>"       'SQL/Oracle User Password

''' <summary>
''' Rebuilt on each click from the month, day and year lists.
''' </summary>
Dim strStartDate As String = "1/1/2001"
Dim datStartDate As Date = #1/1/2001#
Dim strStartTime As String = "00:00:00 AM"
Dim strInterval As String = "Quarter"
Dim strTitleInt As String = "Quarterly"
Dim strDataCols As String = "4"
Dim strQuery As String
Dim blnStates As Boolean = True

Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

   ' Guarded so that on postbacks the credentials the user typed are kept instead of being reset
   ' to the defaults.
   If Not IsPostBack Then
      txtUserID.Text = "CustUser"
      txtPassword.Text = "<db-password>"
   End If
End Sub

Private Sub ddlInterval_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlInterval.SelectedIndexChanged
   With ddlInterval
      strInterval = .SelectedItem.ToString

      ' Each interval position picks a ddlDataCols position: 0 gives 3, 1 gives 11, 2 gives 12 and
      ' 3 gives 6; any other index leaves the selection unchanged.
      If .SelectedIndex = 0 Then
         ddlDataCols.SelectedIndex = 3
         strTitleInt = "Quarterly"
      ElseIf .SelectedIndex = 1 Then
         ddlDataCols.SelectedIndex = 11
         strTitleInt = "Monthly"
      ElseIf .SelectedIndex = 2 Then
         ddlDataCols.SelectedIndex = 12
         strTitleInt = "Weekly"
      ElseIf .SelectedIndex = 3 Then
         strTitleInt = "Daily"
         ddlDataCols.SelectedIndex = 6
      End If
   End With
End Sub

''' <summary>
''' The proxy and header objects for both services are created on every click, but only the pair
''' chosen by chkRemoteWS is used.
''' </summary>
Private Sub cmdResponse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResponse.Click
Dim rpt As New IXVERAReports.ReportsWS
Dim authent As New IXVERAReports.Authenticate
Dim rptRem As New RemReports.ReportsWS
Dim authentRem As New RemReports.Authenticate

'CREATE REPORT STRING
   strTitle = ddlYear.SelectedItem.Value & " " & ddlInterval.SelectedItem.Value & " Orders by " & rblRowsBy.SelectedItem.Value
   ' Month/day/year order: selections 1, 1 and 2001 give "1/1/2001".
   strStartDate = ddlMonth.SelectedItem.Value & "/" & ddlDay.SelectedItem.Value & "/" & ddlYear.SelectedItem.Value
   ' Positions 0, 1 and 2 of cblFormat control row totals, column totals and null-to-zero; an
   ' unchecked box sends "No".
   If cblFormat.Items(0).Selected Then strRowTotals = "Yes" Else strRowTotals = "No"
   If cblFormat.Items(1).Selected Then strColTotals = "Yes" Else strColTotals = "No"
   If cblFormat.Items(2).Selected Then strNullToZero = "Yes" Else strNullToZero = "No"

   ' Selected values are joined straight into the element text. Interval and datacolumns use each
   ' item's display text, while rowsby uses the item value. The start time, count, avgvalue and
   ' format values are fixed here.
   strXML = "<crosstab xmlns='http://miralix.ws/services/crosstabs/request' >" & strCrLf & _
            "   <title>" & strTitle & "</title>" & strCrLf & _
            "   <timeseries> " & strCrLf & _
            "      <datatable>Orders</datatable>" & strCrLf & _
            "      <rowsby>" & rblRowsBy.SelectedItem.Value & "</rowsby>" & strCrLf & _
            "      <startdate>" & strStartDate & "</startdate>" & strCrLf & _
            "      <starttime>00:00:00AM</starttime>" & strCrLf & _
            "      <interval>" & ddlInterval.SelectedItem.ToString & "</interval>" & strCrLf & _
            "      <datacolumns>" & ddlDataCols.SelectedItem.ToString & "</datacolumns>" & strCrLf & _
            "      <count>No</count>" & strCrLf & _
            "      <avgvalue>No</avgvalue>" & strCrLf & _
            "      <rowtotals>" & strRowTotals & "</rowtotals>" & strCrLf & _
            "      <coltotals>" & strColTotals & "</coltotals>" & strCrLf & _
            "      <nulltozero>" & strNullToZero & "</nulltozero>" & strCrLf & _
            "      <format>XML</format>" & strCrLf & _
            "   </timeseries>" & strCrLf & _
            "</crosstab>"


   ' Both branches take the credentials from the text boxes. The remote branch sends a fixed
   ' remote server name and the local branch sends "(local)".
   If chkRemoteWS.Checked Then
      With authentRem
         .ServerName = "MIRALIX-MS7"
         .UserName = txtUserID.Text
         .Password = txtPassword.Text
      End With
      ' The header must be assigned before the call so that it goes out with this request.
      rptRem.AuthenticateValue = authentRem
      ' Each LF in the returned document is replaced with CR LF before it is placed in txtDoc.
      txtDoc.Text = Replace(rptRem.TimeSeriesReport(strXML), vbLf, strCrLf)
   Else
      With authent
         .ServerName = "(local)"
         .UserName = txtUserID.Text
         .Password = txtPassword.Text
      End With
      rpt.AuthenticateValue = authent
      txtDoc.Text = Replace(rpt.TimeSeriesReport(strXML), vbLf, strCrLf)
   End If

End Sub
End Class
