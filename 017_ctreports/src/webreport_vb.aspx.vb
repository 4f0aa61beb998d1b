' Builds a time-series crosstab request from the form's selections, sends it to one of two report
' web service proxies and renders the XML reply as an HTML table. When the interval dropdown
' changes, ddlInterval_SelectedIndexChanged sets a default data-column choice; ASP.NET raises that
' change event before the button's click event on the same postback. cmdResponse_Click then moves
' the chosen start date onto the interval's boundary, writes the moved date back into the
' dropdowns, turns the options into XML and hands the service's response string to FillTable.
' FillTable reads strColTotals, so it has to run after the click handler has set that field in the
' same request.
Imports System.IO
Imports System.Xml
Imports System.Web.UI.WebControls

Public Class frmCTReport

    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtUserID As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFormat As System.Web.UI.WebControls.Label
    Protected WithEvents lblRowsBy As System.Web.UI.WebControls.Label
    Protected WithEvents lblDataCols As System.Web.UI.WebControls.Label
    Protected WithEvents lblInterval As System.Web.UI.WebControls.Label
    Protected WithEvents lblStartDate As System.Web.UI.WebControls.Label
    Protected WithEvents rblRowsBy As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents lblTitle As System.Web.UI.WebControls.Label
    Protected WithEvents txtInterval As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPassword As System.Web.UI.WebControls.Label
    Protected WithEvents chkRemoteWS As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents tblReport As System.Web.UI.WebControls.Table
    Protected WithEvents ddlYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmdResponse As System.Web.UI.WebControls.Button
    Protected WithEvents ddlDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlInterval As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblUserID As System.Web.UI.WebControls.Label
    Protected WithEvents ddlDataCols As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cblFormat As System.Web.UI.WebControls.CheckBoxList
    ''' <summary>
    ''' Holds the request document assembled in cmdResponse_Click. A new page instance is created
    ''' for each request, so this and the fields below return to their initial values every time.
    ''' </summary>
    Private strXML As String
    ''' <summary>
    ''' Separates the request's elements onto their own lines, so the XML is easier to read in a
    ''' trace; it does not change what the XML means.
    ''' </summary>
    Private strCrLf As String = ControlChars.CrLf
    ''' <summary>
    ''' Replaced in cmdResponse_Click before it is read, so this initial text never reaches the
    ''' service.
    ''' </summary>
    Private strTitle As String = "2001 Quarterly Orders by State"
    ''' <summary>
    ''' These three Yes/No flags become the rowtotals, coltotals and nulltozero elements; the click
    ''' handler resets all three from the check boxes before the request is sent.
    ''' </summary>
    Private strRowTotals As String = "Yes"
    Private strColTotals As String = "Yes"
    Private strNullToZero As String = "Yes"
    Public ServerName As String = "(local)"
    Public UserName As String = "CustUser"
    Public Password As String = "<password>"
    Private strStartDate As String = "1/1/2001"
    Private datStartDate As Date = #1/1/2001#
    Private strStartTime As String = "00:00:00 AM"
    Private strTitleInt As String = "Quarterly"
    Private strDataCols As String = "4"
    Private strQuery As String
    Private blnStates As Boolean = True
#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills in the login boxes only on the first request, so values the user typed survive later
    ''' postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            txtUserID.Text = "CustUser"
            txtPassword.Text = "<password>"
        End If
    End Sub

    Private Sub cmdResponse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResponse.Click

        ' Proxy and credential objects for both services are created, but the chkRemoteWS check
        ' below configures and calls only one pair.
        Dim rpt As New IXVERAReports.ReportsWS
        Dim authent As New IXVERAReports.Authenticate
        Dim rptRem As New RemReports.ReportsWS
        Dim authentRem As New RemReports.Authenticate

        If Trace.IsEnabled Then
            Trace.Write("Start prepare request")
        End If


        ' built report title for timeseries reports
        strTitle = ddlYear.SelectedItem.Value & " " & _
                   ddlInterval.SelectedItem.Value & _
                  " Orders by " & rblRowsBy.SelectedItem.Value

        ' check for non-existent value and adjust to nearest valid day for month
        Dim itmMonth As ListItem
        itmMonth = ddlMonth.SelectedItem
        ' A day index above 27 means the 29th, 30th or 31st (index = day − 1, as used further
        ' down). It is pulled back to the 28th whatever the year.
        If itmMonth.ToString() = "Feb" And ddlDay.SelectedIndex > 27 Then
            ddlDay.SelectedIndex = 27
        End If
        ' ToString gives the month's text here, while the code below reads the numeric Value;
        ' index 30, the 31st, becomes the 30th.
        If InStr("Apr Jun Sep Nov", itmMonth.ToString()) > 0 And ddlDay.SelectedIndex = 30 Then
            ddlDay.SelectedIndex = 29
        End If
        itmMonth = Nothing

        ' set start date based on interval selected
        Dim strInterval As String
        Dim dblMonthNum As Double
        ' The comparisons below use the item's display text (ListItem.ToString), not its Value.
        strInterval = ddlInterval.SelectedItem.ToString
        ' Quarters start on day 1 of month 1, 4, 7 or 10; other months fall back to the nearest
        ' earlier one in that set, for example 11 to index 9 and 5 to index 3.
        If strInterval = "Quarter" Then
            ' Quarterly and monthly reports start on day 1, so the day selection is reset first.
            ddlDay.SelectedIndex = 0
            ' The month Value is matched as a substring of "14710": "1", "4", "7" and "10" are
            ' found and stay as they are. Every other month drops to its quarter's first month.
            If InStr("14710", ddlMonth.SelectedItem.Value) = 0 Then
                dblMonthNum = Val(ddlMonth.SelectedItem.Value)
                If dblMonthNum > 9 Then
                    ddlMonth.SelectedIndex = 9
                Else
                    If dblMonthNum > 6 Then
                        ddlMonth.SelectedIndex = 6
                    Else
                        If dblMonthNum > 3 Then
                            ddlMonth.SelectedIndex = 3
                        Else
                            ddlMonth.SelectedIndex = 0
                        End If
                    End If
                End If
            End If
        ElseIf strInterval = "Month" Then
            ddlDay.SelectedIndex = 0
        ElseIf strInterval = "Week" Then
            ' The current selection is assembled as M/D/Y so CDate can work out its weekday.
            strStartDate = ddlMonth.SelectedItem.Value & "/" & _
                           ddlDay.SelectedItem.Value & "/" & _
                           ddlYear.SelectedItem.Value
            Dim datTest As Date
            datTest = CDate(strStartDate)
            ' Weekly reports start on a Sunday. DayOfWeek counts from Sunday = 0, so subtracting
            ' it steps back to the previous Sunday. For example, Wednesday 3/14/2001 (DayOfWeek 3)
            ' becomes Sunday 3/11/2001. The single date 1/1/2001 is left alone.
            If datTest.DayOfWeek <> DayOfWeek.Sunday And datTest <> #1/1/2001# Then
                datTest = datTest.AddDays(-datTest.DayOfWeek)
                ' Days from 1/2 to 1/6/2001 step back to 12/31/2000. These are set to 1/1/2001
                ' instead; year index 1 agrees with the Year − 2000 mapping used below.
                If datTest = #12/31/2000# Then
                    ddlMonth.SelectedIndex = 0
                    ddlDay.SelectedIndex = 0
                    ddlYear.SelectedIndex = 1
                Else
                    ' Writing the adjusted date back to the dropdowns shows the user the start
                    ' date that was actually requested.
                    ddlMonth.SelectedIndex = datTest.Month - 1
                    ddlDay.SelectedIndex = datTest.Day - 1
                    ' The step back may cross into the year before, e.g. Thursday 1/3/2002 to 12/30/2001.
                    ddlYear.SelectedIndex = datTest.Year - 2000
                End If
            End If
        End If

        ' Built again from the dropdowns as they now stand, so the adjustments above reach the
        ' request.
        strStartDate = ddlMonth.SelectedItem.Value & "/" & _
                       ddlDay.SelectedItem.Value & "/" & _
                       ddlYear.SelectedItem.Value

        ' translate check box selections to XML-compatible Yes/No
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

        ' build XML query string from user selections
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

        If Trace.IsEnabled Then
            Trace.Write("Start send request")
        End If

        ' set credentials
        If chkRemoteWS.Checked Then
            With authentRem
                .ServerName = "MIRALIX-MS7"
                .UserName = txtUserID.Text
                .Password = txtPassword.Text
            End With
            rptRem.AuthenticateValue = authentRem
        Else
            With authent
                .ServerName = "(local)"
                .UserName = txtUserID.Text
                .Password = txtPassword.Text
            End With
            rpt.AuthenticateValue = authent
        End If

        If Trace.IsEnabled Then
            Trace.Write("End receive response")
            Trace.Write("Start fill table")
        End If

        ' execute query
        If chkRemoteWS.Checked Then
            FillTable(rptRem.TimeSeriesReport(strXML))
        Else
            FillTable(rpt.TimeSeriesReport(strXML))
        End If

        If Trace.IsEnabled Then
            Trace.Write("End fill table")
        End If

    End Sub

    ''' <summary>
    ''' Appends rows to tblReport: a title row first, then one row for each element that has
    ''' attributes, with one cell for each attribute-bearing child.
    ''' </summary>
    Private Sub FillTable(ByVal strResponse As String)
        Dim blnColumnHeader As Boolean
        Dim blnRowHeader As Boolean
        Dim tclProductCell As TableCell
        Dim srdXML As StringReader = Nothing
        Dim strReportTitle As String
        Dim xtrXML As XmlTextReader = Nothing

        srdXML = New StringReader(strResponse)
        xtrXML = New XmlTextReader(srdXML)

        With xtrXML
            ' The two reads step past the opening nodes. ReadElementString("title") then moves to
            ' the next content node and throws an XmlException if it is not a title element.
            .Read()
            .Read()

            ' Add title
            strReportTitle = "MiraLix Consumer Electronics " & .ReadElementString("title")
            Dim thcTitle As New TableHeaderCell()
            Dim trwTitleRow As New TableRow()
            thcTitle.HorizontalAlign = HorizontalAlign.Center
            thcTitle.BackColor = Drawing.Color.FromArgb(50, 110, 160)
            thcTitle.ForeColor = Drawing.Color.White
            thcTitle.ID = "title"
            ' The title spans the data columns plus a row-header cell, with one cell more when
            ' column totals are on. For example, data-column index 3 gives a span of 6 with totals
            ' and 5 without.
            If strColTotals = "Yes" Then
                thcTitle.ColumnSpan = ddlDataCols.SelectedIndex + 3
            Else
                thcTitle.ColumnSpan = ddlDataCols.SelectedIndex + 2
            End If
            thcTitle.Text = strReportTitle
            trwTitleRow.Cells.Add(thcTitle)
            tblReport.Rows.Add(trwTitleRow)

            ' Only the first data row is drawn with styled header cells; blnColumnHeader is
            ' cleared once that row has been added.
            blnColumnHeader = True
            ' Loop to read all 'elements'
            While .Read()

                ' Read Element Value
                If .HasAttributes Then

                    blnRowHeader = True
                    ' Create row
                    Dim trwTableRow As New TableRow()
                    trwTableRow.HorizontalAlign = HorizontalAlign.Right
                    ' A row keeps taking cells while the node reached has attributes, so it ends
                    ' at the first node that has none.
                    While .HasAttributes

                        If blnColumnHeader Then
                            Dim thcTableCell As New TableHeaderCell()
                            thcTableCell.BackColor = Drawing.Color.FromArgb(50, 110, 160)
                            thcTableCell.ForeColor = Drawing.Color.White
                            tclProductCell = thcTableCell
                        Else
                            tclProductCell = New TableCell()
                        End If

                        ' The first cell of each row acts as its label and is centred; the rest
                        ' keep the row's right alignment.
                        If blnRowHeader Then tclProductCell.HorizontalAlign = HorizontalAlign.Center
                        ' The cell ID is taken from the element's first attribute.
                        ' ReadElementString then reads the text and moves the reader past the
                        ' element.
                        tclProductCell.ID = xtrXML.GetAttribute(0)
                        tclProductCell.Text = xtrXML.ReadElementString

                        trwTableRow.Cells.Add(tclProductCell)

                        .Read()
                        blnRowHeader = False

                    End While
                    tblReport.Rows.Add(trwTableRow)
                    blnColumnHeader = False

                End If


            End While

        End With

    End Sub

    ''' <summary>
    ''' txtInterval holds the last interval that was handled. If the selected text already matches
    ''' it, the method returns without overwriting a data-column count the user chose by hand.
    ''' </summary>
    Private Sub ddlInterval_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlInterval.SelectedIndexChanged
        With ddlInterval
            If .SelectedItem.ToString = txtInterval.Text Then Exit Sub

            txtInterval.Text = .SelectedItem.ToString
            ' Each interval position gets a default data-column index: 0 → 3, 1 → 11, 2 → 12, 3 →
            ' 6. Any other index leaves ddlDataCols as it is.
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

End Class
