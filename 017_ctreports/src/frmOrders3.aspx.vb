' Turns the user's report choices into an XML crosstab request, sends it to one of two report web
' service proxies, and draws the XML reply as an HTML table. cmdResponse_Click reads the
' dropdowns, checkbox list and radio list, sets the Yes/No format fields, builds the request and
' passes the service's reply string to FillTable. FillTable reads strColTotals, so the click
' handler must set it first. ddlInterval_SelectedIndexChanged keeps txtInterval in step with the
' chosen interval and picks a default entry in ddlDataCols. Page fields get their initial values
' again on every request, so a value set during one postback does not carry into the next.
Imports System.Web.UI.WebControls

Public Class frmOrders3
    Inherits System.Web.UI.Page
    Dim strXML As String
    ''' <summary>
    ''' Carriage return plus line feed, placed after each line of the request XML so that it reads
    ''' as separate lines.
    ''' </summary>
    Dim strCrLf As String = Chr(13) & Chr(10)
    Dim strTitle As String = "2001 Quarterly Orders by State"
    ''' <summary>
    ''' The three format flags hold "Yes" or "No" and go straight into the request. FillTable also
    ''' reads strColTotals to size the title cell.
    ''' </summary>
    Dim strRowTotals As String = "Yes"
    Dim strColTotals As String = "Yes"
    Dim strNullToZero As String = "Yes"
    Public ServerName As String = "(local)"
    Public UserName As String = "CustUser"
    Public Password As String = "YOUR_PASSWORD"
    Dim strStartDate As String = "1/1/2001"
    Dim datStartDate As Date = #1/1/2001#
    Dim strStartTime As String = "00:00:00 AM"
    Dim strTitleInt As String = "Quarterly"
    Dim strDataCols As String = "4"
    Dim strQuery As String
    Dim blnStates As Boolean = True
    Protected WithEvents ddlYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents chkRemoteWS As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtInterval As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlDataCols As System.Web.UI.WebControls.DropDownList
    Protected WithEvents tblReport As System.Web.UI.WebControls.Table
    Protected WithEvents cblFormat As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents ddlDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblTitle As System.Web.UI.WebControls.Label
    Protected WithEvents cmdResponse As System.Web.UI.WebControls.Button
    Protected WithEvents rblRowsBy As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents lblStartDate As System.Web.UI.WebControls.Label
    Protected WithEvents lblInterval As System.Web.UI.WebControls.Label
    Protected WithEvents lblDataCols As System.Web.UI.WebControls.Label
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblRowsBy As System.Web.UI.WebControls.Label
    Protected WithEvents lblFormat As System.Web.UI.WebControls.Label
    Protected WithEvents txtUserID As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUserID As System.Web.UI.WebControls.Label
    Protected WithEvents ddlInterval As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblPassword As System.Web.UI.WebControls.Label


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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not IsPostBack Then
            ' Default credentials are filled in only on the first load, so a postback keeps
            ' whatever the user typed.
            txtUserID.Text = "CustUser"
            txtPassword.Text = "YOUR_PASSWORD"
        End If
    End Sub

    Private Sub cmdResponse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResponse.Click

        Dim proxy As New IXVERAReports.ReportsWS
        Dim appAuthenticate As New IXVERAReports.Authenticate

        Dim remProxy As New RemReports.ReportsWS
        Dim remAppAuthenticate As New RemReports.Authenticate


        ' With year "2001", interval "Quarterly" and rows "State", this gives "2001 Quarterly
        ' Orders by State".
        strTitle = ddlYear.SelectedItem.Value + " " + ddlInterval.SelectedItem.Value + " Orders by " + rblRowsBy.SelectedItem.Value
        ' Builds month/day/year text, for example "1/1/2001", from the three date dropdowns.
        strStartDate = ddlMonth.SelectedItem.Value + "/" + ddlDay.SelectedItem.Value + "/" + ddlYear.SelectedItem.Value

        ' Checkbox items are matched by position: 0 is row totals, 1 is column totals and 2 is
        ' null-to-zero. Reordering the list changes which flag each box sets.
        If cblFormat.Items(0).Selected = True Then
            strRowTotals = "Yes"
        Else
            strRowTotals = "No"
        End If

        If cblFormat.Items(1).Selected = True Then
            strColTotals = "Yes"
        Else
            strColTotals = "No"
        End If

        If cblFormat.Items(2).Selected = True Then
            strNullToZero = "Yes"
        Else
            strNullToZero = "No"
        End If

        ' The rowsby element takes the radio item's Value, while interval and datacolumns take the
        ' item's text through ListItem.ToString. Count and average are always turned off, and the
        ' format is always XML, which is the form FillTable parses.
        strXML = "<crosstab xmlns='http://reports.example/services/crosstabs/request' >" + strCrLf + _
                "   <title>" + strTitle + "</title>" + strCrLf + _
                "   <timeseries> " + strCrLf + _
                "      <datatable>Orders</datatable>" + strCrLf + _
                "      <rowsby>" + rblRowsBy.SelectedItem.Value + "</rowsby>" + strCrLf + _
                "      <startdate>" + strStartDate + "</startdate>" + strCrLf + _
                "      <starttime>00:00:00AM</starttime>" + strCrLf + _
                "      <interval>" + ddlInterval.SelectedItem.ToString + "</interval>" + strCrLf + _
                "      <datacolumns>" + ddlDataCols.SelectedItem.ToString + "</datacolumns>" + strCrLf + _
                "      <count>No</count>" + strCrLf + _
                "      <avgvalue>No</avgvalue>" + strCrLf + _
                "      <rowtotals>" + strRowTotals + "</rowtotals>" + strCrLf + _
                "      <coltotals>" + strColTotals + "</coltotals>" + strCrLf + _
                "      <nulltozero>" + strNullToZero + "</nulltozero>" + strCrLf + _
                "      <format>XML</format>" + strCrLf + _
                "   </timeseries>" + strCrLf + _
                "</crosstab>"

        ' The two branches differ only in the proxy class and the server name. Both take the user
        ' name and password from the text boxes.
        If chkRemoteWS.Checked = True Then

            With remAppAuthenticate
                .ServerName = "REPORTS-SRV7"
                .UserName = txtUserID.Text
                .Password = txtPassword.Text
            End With

            ' The credentials object is attached to the proxy before TimeSeriesReport is called
            ' with the request XML.
            remProxy.AuthenticateValue = remAppAuthenticate
            FillTable(remProxy.TimeSeriesReport(strXML))
        Else
            With appAuthenticate
                .ServerName = "(local)"
                .UserName = txtUserID.Text
                .Password = txtPassword.Text
            End With

            proxy.AuthenticateValue = appAuthenticate
            FillTable(proxy.TimeSeriesReport(strXML))
        End If
    End Sub

    ''' <summary>
    ''' Expects a reply whose root's first child is a title element, followed by data elements that
    ''' carry attributes. ReadElementString throws XmlException if the title is not where the code
    ''' expects it.
    ''' </summary>
    Private Sub FillTable(ByVal strResponse As String)

        Dim sreWS As System.IO.StringReader = Nothing
        Dim strReportTitle As String
        Dim xReader As System.Xml.XmlTextReader = Nothing
        Dim cell As TableCell = Nothing
        Dim blnColHead As Boolean
        Dim blnFirst As Boolean


        'Load up the source string into a stream
        sreWS = New System.IO.StringReader(strResponse)

        'Create a new reader to pick up the XML 
        xReader = New System.Xml.XmlTextReader(sreWS)

        With xReader
            'Move to the root node
            .Read()

            'Move to the first child node; read the root
            .Read()

            'Get the value of the title element
            strReportTitle = "MiraLix Consumer Electronics " + xReader.ReadElementString("title")

            'Write the root node element into the table
            Dim trFirstRow As New System.Web.UI.WebControls.TableRow
            ' The title cell spans every column of the table. For example, with ddlDataCols at
            ' index 3 it spans 6 columns when column totals are on and 5 when they are off, giving
            ' room for the extra totals column.
            Dim tchTitle As New TableHeaderCell
            With tchTitle
                .HorizontalAlign = HorizontalAlign.Center
                .BackColor = System.Drawing.Color.FromArgb(50, 110, 160)
                .ForeColor = System.Drawing.Color.White
                .ID = "title"
                If strColTotals = "Yes" Then
                    .ColumnSpan = ddlDataCols.SelectedIndex + 3
                Else
                    .ColumnSpan = ddlDataCols.SelectedIndex + 2
                End If
                .Text = strReportTitle
                trFirstRow.Cells.Add(tchTitle)
                tblReport.Rows.Add(trFirstRow)
            End With
            'And get the column data
            blnFirst = True
            ' Walks the rest of the reply node by node. Only nodes that carry attributes start a
            ' table row, so end tags and other nodes without attributes are passed over.
            While (.Read())
                Dim trRow As TableRow
                If xReader.HasAttributes Then
                    blnColHead = True
                    trRow = New TableRow
                    trRow.HorizontalAlign = HorizontalAlign.Right
                    ' Consecutive nodes with attributes become the cells of one row.
                    ' ReadElementString leaves the reader just past the element's end tag, and the
                    ' Read below steps one node further. The row ends at the first node reached
                    ' that has no attributes.
                    While (xReader.HasAttributes())
                        ' Only the first row built gets coloured header cells; it serves as the
                        ' column heading row.
                        If blnFirst Then
                            Dim tchHead As New TableHeaderCell
                            With tchHead
                                .BackColor = System.Drawing.Color.FromArgb(50, 110, 160)
                                .ForeColor = System.Drawing.Color.White
                            End With
                            cell = tchHead
                        Else
                            cell = New TableCell
                        End If
                        With cell
                            ' blnColHead is true only for the first cell of each row, so that cell
                            ' is centred. The other cells keep the row's right alignment.
                            If blnColHead Then
                                .HorizontalAlign = HorizontalAlign.Center
                            End If
                            ' The cell ID comes from the element's first attribute, and its text
                            ' comes from the element's content.
                            .ID = xReader.GetAttribute(0)
                            .Text = xReader.ReadElementString()
                        End With
                        trRow.Cells.Add(cell)
                        .Read()
                        blnColHead = False
                    End While
                    tblReport.Rows.Add(trRow)
                    blnFirst = False
                End If
            End While
        End With
    End Sub

    Private Sub ddlInterval_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlInterval.SelectedIndexChanged
        With Me.ddlInterval
            'Prevent flicker by suppressing 
            'code if the value hasn't changed
            If .SelectedItem.ToString() = txtInterval.Text Then
                Exit Sub
            End If
            'Set the textbox equal to the selected interval
            txtInterval.Text = .SelectedItem.ToString()
            ' Each interval index picks a default data-column entry: 0 selects index 3, 1 selects
            ' 11, 2 selects 12, and 3 selects 6. Any other index leaves ddlDataCols unchanged.
            ' ddlDataCols needs at least 13 items, because setting SelectedIndex past the end of
            ' the list throws ArgumentOutOfRangeException.
            If .SelectedIndex = 0 Then
                Me.ddlDataCols.SelectedIndex = 3
                strTitleInt = "Quarterly"
            ElseIf .SelectedIndex = 1 Then
                Me.ddlDataCols.SelectedIndex = 11
                strTitleInt = "Monthly"
            ElseIf .SelectedIndex = 2 Then
                Me.ddlDataCols.SelectedIndex = 12
                strTitleInt = "Weekly"
            ElseIf .SelectedIndex = 3 Then
                strTitleInt = "Daily"
                Me.ddlDataCols.SelectedIndex = 6
            End If
        End With
    End Sub

End Class
