''' <summary>
''' Builds a crosstab time-series report request from the form's date, interval, row grouping and
''' formatting choices, sends it as XML to a report web service and renders the XML answer into a
''' server-side table. Changing the interval first sets a matching column count in ddlDataCols. The
''' button handler then assembles the request text, picks the local or remote service proxy by the
''' checkbox, attaches the credentials typed into the text boxes and passes the returned string to
''' FillTable. The page object is recreated on every request, so the fields below start from their
''' initial values each time and a value set in one handler does not carry into a later postback.
''' </summary>
Public Class frmOrders2
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents chkRemoteWS As System.Web.UI.WebControls.CheckBox
    Protected WithEvents ddlInterval As System.Web.UI.WebControls.DropDownList
    Protected WithEvents tblReport2 As System.Web.UI.WebControls.Table
    Protected WithEvents lblTitle As System.Web.UI.WebControls.Label
    Protected WithEvents rblRowsBy As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents lblStartDate As System.Web.UI.WebControls.Label
    Protected WithEvents lblInterval As System.Web.UI.WebControls.Label
    Protected WithEvents lblDataCols As System.Web.UI.WebControls.Label
    Protected WithEvents lblRowsBy As System.Web.UI.WebControls.Label
    Protected WithEvents lblFormat As System.Web.UI.WebControls.Label
    Protected WithEvents txtUserID As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUserID As System.Web.UI.WebControls.Label
    Protected WithEvents lblPassword As System.Web.UI.WebControls.Label
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdResponse As System.Web.UI.WebControls.Button

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Holds the request document assembled in cmdResponse_Click; it is only read in that same
    ''' handler.
    ''' </summary>
    Dim strXML As String

    ''' <summary>
    ''' Carriage return and line feed pair that puts each request element on its own line.
    ''' </summary>
    Dim strCrLf As String = Chr(13) & Chr(10)
    Dim strTitle As String = "2001 Quarterly Orders by State"
    Dim strRowTotals As String = "Yes"
    Dim strColTotals As String = "Yes"
    Dim strNullToZero As String = "Yes"
    Dim dblTimer As Double
    Public ServerName As String = "(local)"
    Public UserName As String = "CustUser"
    Public Password As String = "YOUR_PASSWORD"
    Dim strStartDate As String = "1/1/2001"
    Dim datStartDate As Date = #1/1/2001#
    Dim strStartTime As String = "00:00:00 AM"
    Dim strInterval As String = "Quarter"
    Dim strTitleInt As String = "Quarterly"
    Dim strDataCols As String = "4"
    Dim strQuery As String
    Dim blnStates As Boolean = True

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Filling the credentials only on the first load keeps whatever the user typed from being
        ' overwritten on postbacks.
        If Not IsPostBack Then
            txtUserID.Text = "CustUser"
            txtPassword.Text = "YOUR_PASSWORD"
        End If

    End Sub
    Protected WithEvents ddlYear As System.Web.UI.WebControls.DropDownList

    Protected WithEvents ddlDataCols As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlMonth As System.Web.UI.WebControls.DropDownList

    ''' <summary>
    ''' Maps the interval position to a column count position. For example, index 1 selects
    ''' ddlDataCols index 11 and index 3 selects index 6. Any index above 3 leaves ddlDataCols and
    ''' strTitleInt unchanged. The mapping relies on the item order in both dropdowns.
    ''' </summary>
    Private Sub ddlInterval_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlInterval.SelectedIndexChanged
        With ddlInterval
            strInterval = .SelectedItem.ToString
            If .SelectedIndex = 0 Then
                ddlDataCols.SelectedIndex = 3
                strTitleInt = "Quarterly"
            ElseIf .SelectedIndex = 1 Then
                ddlDataCols.SelectedIndex = 11 'Months Columns
                strTitleInt = "Monthly"
            ElseIf .SelectedIndex = 2 Then
                ddlDataCols.SelectedIndex = 12 'weekly Col
                strTitleInt = "Weekly"
            ElseIf .SelectedIndex = 3 Then
                strTitleInt = "Daily"
                ddlDataCols.SelectedIndex = 6
            End If
        End With
    End Sub
    Protected WithEvents ddlDay As System.Web.UI.WebControls.DropDownList


    Protected WithEvents cblFormat As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents tblReport As System.Web.UI.WebControls.Table

    Private Sub cmdResponse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResponse.Click
        Dim ws As New IXVERAReports.ReportsWS
        Dim au As New IXVERAReports.Authenticate
        Dim wsRem As New RemReports.ReportsWS
        Dim auRem As New RemReports.Authenticate


        ' The title takes the selected item Values in the form "<year> <interval> Orders by
        ' <rows>".
        strTitle = ddlYear.SelectedItem.Value & " " & ddlInterval.SelectedItem.Value & _
            " Orders by " & rblRowsBy.SelectedItem.Value

        ' Joins the parts in month/day/year order, so month 1, day 1 and year 2001 give
        ' "1/1/2001". The parts are not checked, so an impossible day such as 2/31 is passed on
        ' unchanged.
        strStartDate = ddlMonth.SelectedItem.Value & "/" & _
            ddlDay.SelectedItem.Value & "/" & _
            ddlYear.SelectedItem.Value


        ' Items 0, 1 and 2 of cblFormat are read by position as row totals, column totals and
        ' null-to-zero. The list must therefore hold at least three items in that order.
        If cblFormat.Items(0).Selected Then
            strRowTotals = "Yes"
        Else
            strRowTotals = "No"
        End If
        If cblFormat.Items(1).Selected Then
            strColTotals = "Yes"
        Else
            strColTotals = "No"
        End If
        If cblFormat.Items(2).Selected Then
            strNullToZero = "Yes"
        Else
            strNullToZero = "No"
        End If

        ' User selections are pasted in as they are. Interval and datacolumns use the item text,
        ' while rowsby uses the item Value. Count and average are always off, and the format is
        ' always XML, which is what FillTable parses.
        strXML = "<crosstab xmlns='http://miralix.ws/services/crosstabs/request' >" & _
            strCrLf & "   <title>" & strTitle & "</title>" & strCrLf & _
            "   <timeseries> " & strCrLf & _
            "      <datatable>Orders</datatable>" & strCrLf & _
            "      <rowsby>" & rblRowsBy.SelectedItem.Value & "</rowsby>" & _
            strCrLf & _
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

        ' Both branches send the same request and credentials. They differ only in the proxy class
        ' and the fixed server name given to it.
        If (chkRemoteWS.Checked) Then
            With auRem
                .ServerName = "MIRALIX-MS7"
                .UserName = txtUserID.Text
                .Password = txtPassword.Text
            End With

            ' The authentication object must be assigned before TimeSeriesReport is called, so
            ' that the call carries the credentials.
            wsRem.AuthenticateValue = auRem

            Call FillTable(wsRem.TimeSeriesReport(strXML))

        Else

            With au
                .ServerName = "(local)"
                .UserName = txtUserID.Text
                .Password = txtPassword.Text
            End With
            ws.AuthenticateValue = au

            Call FillTable(ws.TimeSeriesReport(strXML))

        End If

    End Sub

    ''' <summary>
    ''' After two Read calls, ReadElementString("title") expects the next content element to be
    ''' title. A response with a different opening layout makes it throw instead of filling the
    ''' table.
    ''' </summary>
    Private Sub FillTable(ByVal strResponse As String)
        Dim objReader As System.IO.StringReader = Nothing
        Dim objXMLReader As Xml.XmlTextReader = Nothing
        Dim strTitle As String
        Dim trwTableRow As TableRow
        Dim tclCell As TableCell

        objReader = New System.IO.StringReader(strResponse)
        objXMLReader = New Xml.XmlTextReader(objReader)

        With objXMLReader
            .Read()
            .Read()
            strTitle = .ReadElementString("title")
            ' Any node that carries attributes starts a new row. Each following node that also has
            ' attributes becomes one cell, and the row closes at the first node without
            ' attributes.
            While .Read


                If .HasAttributes Then
                    trwTableRow = New TableRow
                    While .HasAttributes
                        tclCell = New TableCell
                        ' ReadElementString takes the element's text and moves past its end tag.
                        ' HtmlEncode keeps that text from being rendered as markup.
                        tclCell.Text = Server.HtmlEncode(.ReadElementString())
                        trwTableRow.Cells.Add(tclCell)
                        ' Advances one more node before the attribute test. A node without
                        ' attributes at that point ends the current row.
                        .Read()
                    End While
                    ' Rows are appended to tblReport2, and tblReport is never filled here.
                    tblReport2.Rows.Add(trwTableRow)

                End If

            End While
        End With
    End Sub

End Class
