Imports System.Web.UI
Imports System.Web.Services
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Xml.Schema
Imports System.Timers
Imports System.Data
Imports System.Data.SqlTypes
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Net
Imports System.Drawing

Public Class frmCTReport
    Inherits System.Web.UI.Page

    Protected WithEvents timDelay As System.Timers.Timer
    Dim strXML As String
    Dim strCrLf As String = ControlChars.CrLf
    Dim strTitle As String = "2001 Quarterly Orders by State"
    Dim strRowTotals As String = "Yes"
    Dim strColTotals As String = "Yes"
    Dim strNullToZero As String = "Yes"
    Dim intLocalTimeout As Integer = 15000
    Dim intRemoteTimeout As Integer = 15000
    Public ServerName As String = "(local)"
    Public UserName As String = "CustUser"
    Public Password As String = "<password>"  ' Security risk but avoids impersonation and ASPNET login for this simple app
    Dim strStartDate As String = "1/1/2001"
    Dim datStartDate As Date = #1/1/2001#
    Dim strStartTime As String = "00:00:00AM"
    Dim strTitleInt As String = "Quarterly"
    Dim strDataCols As String = "4"
    Dim strQuery As String
    Dim blnStates As Boolean = False
    Dim xscCrosstabs As XmlSchemaCollection
    Dim blnValid As Boolean
    Dim blnTyped As Boolean = True
    Protected WithEvents txtUserID As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFormat As System.Web.UI.WebControls.Label
    Protected WithEvents lblUserID As System.Web.UI.WebControls.Label
    Protected WithEvents lblPassword As System.Web.UI.WebControls.Label
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblRowsBy As System.Web.UI.WebControls.Label
    Protected WithEvents cmdResponse As System.Web.UI.WebControls.Button
    Protected WithEvents cblFormat As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents tblReport As System.Web.UI.WebControls.Table
    Protected WithEvents lblDataCols As System.Web.UI.WebControls.Label
    Protected WithEvents ddlDataCols As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlMonth As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblInterval As System.Web.UI.WebControls.Label
    Protected WithEvents ddlDay As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlInterval As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtInterval As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblStartDate As System.Web.UI.WebControls.Label
    Protected WithEvents chkRemoteWS As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lblError As System.Web.UI.WebControls.Label

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.timDelay = New System.Timers.Timer()
            CType(Me.timDelay, System.ComponentModel.ISupportInitialize).BeginInit()
            '
            'timDelay
            '
            Me.timDelay.Enabled = True
            Me.timDelay.Interval = 15000
            CType(Me.timDelay, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Protected WithEvents rblRowsBy As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents txtTimedOut As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlYear As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblTitle As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Initialize schema collection 
        If Trace.IsEnabled Then
            Trace.Write("Start XSD schema caching")
        End If
        ' Page fields do not survive between requests, so the schema collection is rebuilt on
        ' every load. The namespace URIs must match the xmlns written into the request string. The
        ' request schema is chosen by blnTyped.
        xscCrosstabs = New XmlSchemaCollection
        With xscCrosstabs
            If blnTyped Then
                .Add("http://crosstab-samples.example/services/crosstabs/request", "http://localhost/CTSchema/CTReqTyped.xsd")
            Else
                .Add("http://crosstab-samples.example/services/crosstabs/request", "http://localhost/CTSchema/CTRequest1.xsd")
            End If
            .Add("http://crosstab-samples.example/services/crosstabs/response", "http://localhost/CTSchema/CTResponse1.xsd")
        End With
        If Trace.IsEnabled Then
            Trace.Write("End XSD schema caching")
        End If
        If Not IsPostBack Then
            txtUserID.Text = "CustUser"     ' Should be from Web.config
            txtPassword.Text = "<password>"
        End If
        timDelay.Start()
        ' A "True" left in txtTimedOut by the previous post shows the timeout message once and is
        ' then cleared.
        If txtTimedOut.Text = "True" Then
            lblError.Text = "Web service failed to respond in a timely fashion."
            lblError.Visible = True
            tblReport.Visible = False
            txtTimedOut.Text = "False"
        Else
            ' ValidationError appends each schema message after this prefix.
            lblError.Text = "Schema Validation Error: "
        End If
    End Sub

    Private Sub cmdResponse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResponse.Click
        Dim ws As New IXVERAReports.ReportsWS
        ws.Timeout = intLocalTimeout
        Dim wsauth As New IXVERAReports.Authenticate
        Dim RemoteWS As New RemReports.ReportsWS
        RemoteWS.Timeout = intRemoteTimeout
        Dim RemoteAuth As New RemReports.Authenticate
        Dim dtTemp As Date
        Dim strInterval As String
        Dim dblMonthNum As Double

        ' Prepare Request and Request Message
        If Trace.IsEnabled Then
            Trace.Write("Start prepare request")
        End If
        strTitle = ddlYear.SelectedItem.Value & " " & ddlInterval.SelectedItem.Value & " Orders by " & rblRowsBy.SelectedItem.Value
        Dim itmMonth As ListItem = ddlMonth.SelectedItem
        ' Monthly adjust for days
        If itmMonth.ToString = "Feb" And ddlDay.SelectedIndex > 27 Then
            ddlDay.SelectedIndex = 27
        End If
        ' Disallow 31st for Apr, Jun, Sep and Nov
        If InStr("Apr Jun Sep Nov", itmMonth.ToString) > 0 And ddlDay.SelectedIndex = 30 Then
            ddlDay.SelectedIndex = 29
        End If
        itmMonth = Nothing
        ' Adjust for sanity
        strInterval = ddlInterval.SelectedItem.ToString
        ' The interval is compared by its display text, so the list texts must stay "Quarter",
        ' "Month" and "Week".
        If strInterval = "Quarter" Then
            ' Default to first day of the quarter
            ddlDay.SelectedIndex = 0
            ' If month isn't 1, 4, 7 or 10, select nearest quarter start
            If InStr("14710", ddlMonth.SelectedItem.Value) = 0 Then
                dblMonthNum = Val(ddlMonth.SelectedItem.Value)
                If dblMonthNum > 9 Then
                    ddlMonth.SelectedIndex = 9
                ElseIf dblMonthNum > 6 Then
                    ddlMonth.SelectedIndex = 6
                ElseIf dblMonthNum > 3 Then
                    ddlMonth.SelectedIndex = 3
                Else
                    ddlMonth.SelectedIndex = 0
                End If
            End If
        ElseIf strInterval = "Month" Then
            ' Default to first day of the month
            ddlDay.SelectedIndex = 0
        ElseIf strInterval = "Week" Then
            ' If day doesn't start on Sunday, select nearest week start
            strStartDate = ddlMonth.SelectedItem.Value & "/" & ddlDay.SelectedItem.Value & "/" & ddlYear.SelectedItem.Value
            dtTemp = CDate(strStartDate)
            ' Moves back to the preceding Sunday by subtracting the day-of-week number: Thursday
            ' 3/15/2001 has DayOfWeek 4, giving Sunday 3/11/2001. 1/1/2001 is excluded, so it is
            ' kept even though it is not a Sunday.
            If dtTemp.DayOfWeek <> DayOfWeek.Sunday And dtTemp <> #1/1/2001# Then
                dtTemp = dtTemp.AddDays(-CInt(dtTemp.DayOfWeek))
                ' Any 2001 date before the first Sunday steps back to 12/31/2000, e.g. Thursday
                ' 1/4/2001 minus 4 days. The selection is then reset to the first month and day
                ' and year index 1 instead of the computed date.
                If dtTemp = #12/31/2000# Then
                    ddlMonth.SelectedIndex = 0
                    ddlDay.SelectedIndex = 0
                    ddlYear.SelectedIndex = 1
                Else
                    ' This relies on the month list holding January to December at indexes 0 to
                    ' 11. It also relies on the day list holding day N at index N - 1.
                    ddlMonth.SelectedIndex = dtTemp.Month - 1
                    ddlDay.SelectedIndex = dtTemp.Day - 1
                    ' The step back may cross into the year before, e.g. Thursday 1/3/2002 to 12/30/2001.
                    ddlYear.SelectedIndex = dtTemp.Year - 2000
                End If
            End If
        End If
        If blnTyped Then
            ' The typed request needs a zero-padded year-month-day date: year 2001, month 3 and
            ' day 5 give "2001-03-05".
            strStartDate = ddlYear.SelectedItem.Value & "-"
            Dim strMonth As String = ddlMonth.SelectedItem.Value
            If Val(strMonth) < 10 Then
                strStartDate = strStartDate & "0" & strMonth
            Else
                strStartDate = strStartDate & strMonth
            End If
            strStartDate = strStartDate & "-"
            Dim strDay As String = ddlDay.SelectedItem.Value
            If Val(strDay) < 10 Then
                strStartDate = strStartDate & "0" & strDay
            Else
                strStartDate = strStartDate & strDay
            End If
            ' Adjust style of request header for differing schemas
            If cblFormat.Items(0).Selected Then
                strRowTotals = "true"   ' Typed boolean data type
            Else
                strRowTotals = "false"
            End If
            If cblFormat.Items(1).Selected Then
                strColTotals = "true"
            Else
                strColTotals = "false"
            End If
            If cblFormat.Items(2).Selected Then
                strNullToZero = "true"
            Else
                strNullToZero = "false"
            End If
            ' Creat XML request stream
            With Me
                .strXML = "<crosstab xmlns='http://crosstab-samples.example/services/crosstabs/request' >" & strCrLf _
                            & "   <title>" & strTitle & "</title>" & strCrLf _
                            & "   <timeseries> " & strCrLf _
                            & "      <datatable>Orders</datatable>" & strCrLf _
                            & "      <rowsby>" & rblRowsBy.SelectedItem.Value & "</rowsby>" & strCrLf _
                            & "      <startdate>" & strStartDate & "</startdate>" & strCrLf _
                            & "      <starttime>00:00:00</starttime>" & strCrLf _
                            & "      <interval>" & ddlInterval.SelectedItem.ToString & "</interval>" & strCrLf _
                            & "      <datacolumns>" & ddlDataCols.SelectedItem.ToString & "</datacolumns>" & strCrLf _
                            & "      <count>false</count>" & strCrLf _
                            & "      <avgvalue>false</avgvalue>" & strCrLf _
                            & "      <rowtotals>" & strRowTotals & "</rowtotals>" & strCrLf _
                            & "      <coltotals>" & strColTotals & "</coltotals>" & strCrLf _
                            & "      <nulltozero>" & strNullToZero & "</nulltozero>" & strCrLf _
                            & "      <format>XML</format>" & strCrLf _
                            & "   </timeseries>" & strCrLf _
                            & "</crosstab>"
            End With
            ' Strongly typed
            ' Feed to Typed Class Timeseries 
            Dim clsCTS As New clsTS_Typed
            With clsCTS
                .datatable = "Orders"
                .rowsby = rblRowsBy.SelectedItem.Value
                .startdate = strStartDate
                .starttime = "00:00:00"
                .interval = ddlInterval.SelectedItem.ToString
                ' The selected data-column text must be numeric, or CInt throws.
                .datacolumns = CInt(ddlDataCols.SelectedItem.ToString)
                .count = False
                .avgvalue = False
                If strRowTotals = "true" Then
                    .rowtotals = True
                Else
                    .rowtotals = False
                End If
                If strColTotals = "true" Then
                    .coltotals = True
                Else
                    .coltotals = False
                End If
                If strNullToZero = "true" Then
                    .nulltozero = True
                Else
                    .nulltozero = False
                End If
                .format = "XML"
            End With
            ' Feed to Typed Class Crosstab
            Dim clsCT As New clsCT_Typed
            With clsCT
                .title = strTitle
                .timeseries = clsCTS
            End With
            ' Store the CT Request object in XML format
            ' Serialize objects to XML files
            Dim xmlser As New XmlSerializer(GetType(clsCT_Typed))

            ' Write the CT Request file
            Dim writer As New StreamWriter(Path.Combine(Path.GetTempPath(), "CT_Typed.xml"), False)
            ' Writing to StreamWriter object
            xmlser.Serialize(writer, clsCT)
            ' Close the object stream
            writer.Close()

            ' Read the CT Request file
            Dim reader As New System.IO.StreamReader(Path.Combine(Path.GetTempPath(), "CT_Typed.xml"))
            reader.Close()
        Else
            ' Untyped crosstab request handling
            strStartDate = ddlMonth.SelectedItem.Value & "/" & ddlDay.SelectedItem.Value & "/" & ddlYear.SelectedItem.Value
            ' Adjust style of request header for differing schemas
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
            ' Create the XML request stream
            With Me
                .strXML = "<crosstab xmlns='http://crosstab-samples.example/services/crosstabs/request' >" & strCrLf _
                            & "   <title>" & strTitle & "</title>" & strCrLf _
                            & "   <timeseries> " & strCrLf _
                            & "      <datatable>Orders</datatable>" & strCrLf _
                            & "      <rowsby>" & rblRowsBy.SelectedItem.Value & "</rowsby>" & strCrLf _
                            & "      <startdate>" & strStartDate & "</startdate>" & strCrLf _
                            & "      <starttime>00:00:00AM</starttime>" & strCrLf _
                            & "      <interval>" & ddlInterval.SelectedItem.ToString & "</interval>" & strCrLf _
                            & "      <datacolumns>" & ddlDataCols.SelectedItem.ToString & "</datacolumns>" & strCrLf _
                            & "      <count>No</count>" & strCrLf _
                            & "      <avgvalue>No</avgvalue>" & strCrLf _
                            & "      <rowtotals>" & strRowTotals & "</rowtotals>" & strCrLf _
                            & "      <coltotals>" & strColTotals & "</coltotals>" & strCrLf _
                            & "      <nulltozero>" & strNullToZero & "</nulltozero>" & strCrLf _
                            & "      <format>XML</format>" & strCrLf _
                            & "   </timeseries>" & strCrLf _
                            & "</crosstab>"
            End With
            ' Untyped
            ' Feed to Untyped Class Timeseries
            Dim clsCTSU As New clsTS_Untyped
            With clsCTSU
                .datatable = "Orders"
                .rowsby = rblRowsBy.SelectedItem.Value
                .startdate = strStartDate
                .starttime = "00:00:00AM"
                .interval = ddlInterval.SelectedItem.ToString
                .datacolumns = ddlDataCols.SelectedItem.ToString
                .count = "No"
                .avgvalue = "No"
                .rowtotals = strRowTotals
                .coltotals = strColTotals
                .nulltozero = strNullToZero
                .format = "XML"
            End With
            ' Feed to Untyped Class Crosstab
            Dim clsCTU As New clsCT_Untyped
            With clsCTU
                .title = strTitle
                .timeseries = clsCTSU
            End With
            ' Store the CT Request object in XML format
            ' Serialize objects to XML files
            Dim xmlser As New XmlSerializer(GetType(clsCT_Untyped))

            ' Write the CT Request file - untyped
            Dim writer As New StreamWriter(Path.Combine(Path.GetTempPath(), "CT_Untyped.xml"), False)
            ' Writing to StreamWriter object
            xmlser.Serialize(writer, clsCTU)
            ' Close the object stream
            writer.Close()

            ' Read the CT Request file - untyped
            Dim reader As New System.IO.StreamReader(Path.Combine(Path.GetTempPath(), "CT_Untyped.xml"))
            reader.Close()
        End If

        ' Validate request message against the request XSD schema
        If Trace.IsEnabled Then
            Trace.Write("Start validate request message")
        End If
        ' strXML is validated, not the serialized file. Values are concatenated without escaping,
        ' so a markup character in any of them makes Read throw XmlException. That exception is
        ' not routed to ValidationError.
        Dim sr As New StringReader(strXML)
        Dim xtr As New XmlTextReader(sr)
        Dim xvr As New XmlValidatingReader(xtr)
        ' This is reset before each pass. ValidationError clears it, and the Read loop runs to the
        ' end so that every error message is appended to lblError.
        blnValid = True
        ' Initialize and invoke the XmlValidatingReader
        With xvr
            .Schemas.Add(xscCrosstabs)
            AddHandler .ValidationEventHandler, AddressOf ValidationError
            Do While .Read
            Loop
            .Close()
        End With
        If Trace.IsEnabled Then
            Trace.Write("End validate request message")
        End If
        ' The service is called only when the request passed validation.
        If Not blnValid Then
            Exit Sub
        End If

        ' Send it using either wsauth, which builds the authentication string from strings
        ' defined at the top of the module or from web form controls. Note that a user
        ' should not know the SQL Server name and cannot override the predefined TS 
        ' database name.
        If Trace.IsEnabled Then
            Trace.Write("Start send request")
        End If
        ' Only the proxy being called receives an authentication header, taken from the text
        ' boxes.
        If chkRemoteWS.Checked Then
            With RemoteAuth
                .ServerName = "MIRALIX-MS7"     ' Sample remote server
                .UserName = txtUserID.Text      ' in web form
                .Password = txtPassword.Text
            End With
            RemoteWS.AuthenticateValue = RemoteAuth
        Else
            With wsauth
                .ServerName = "(local)"     ' Could be changed to parameter read from WebForm
                .UserName = txtUserID.Text  ' in web form
                .Password = txtPassword.Text
            End With
            ws.AuthenticateValue = wsauth
        End If
        If Trace.IsEnabled Then
            Trace.Write("End receive response")
        End If
            ' Send it and feed the response to Response/Trace
        Try
            ' Read local or remote web service based on checkbox setting
            If chkRemoteWS.Checked = True Then
                If blnTyped Then
                    FillTable(RemoteWS.TimeSeriesValidated(strXML))
                Else
                    FillTable(RemoteWS.TimeSeriesReport(strXML))
                End If
            Else
                FillTable(ws.TimeSeriesReport(strXML))
            End If
        Catch ex As WebException
            lblError.Text = "Web service didn't respond within "
            If chkRemoteWS.Checked = True Then
                ' The timeout is in milliseconds, so 15000 is shown as 15 seconds.
                lblError.Text = lblError.Text & intRemoteTimeout / 1000
            Else
                lblError.Text = lblError.Text & intLocalTimeout / 1000
            End If
            lblError.Text = lblError.Text & " seconds. Try again or increase the service's Timeout property value."
            lblError.Visible = True
            tblReport.Visible = False
            blnValid = False
        End Try

    End Sub

    ''' <summary>
    ''' This handles both request and response validation. It appends the message, hides the table
    ''' and marks the current pass invalid.
    ''' </summary>
    Private Sub ValidationError(ByVal sender As Object, ByVal args As System.Xml.Schema.ValidationEventArgs)
        lblError.Text = lblError.Text & args.Message
        lblError.Visible = True
        tblReport.Visible = False
        blnValid = False
    End Sub

    ' The timer started at each load is released with the page.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        timDelay.Dispose()
    End Sub

    ' Time out web service response reader
    Private Sub timDelay_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timDelay.Elapsed
        txtTimedOut.Text = "True"
        blnValid = False
        lblError.Text = "Web service failed to respond in a timely fashion."
        lblError.Visible = True
        tblReport.Visible = False
        txtTimedOut.Text = "False"
    End Sub

    Private Sub FillTable(ByVal strResponse As String)
        Dim blnFirst, blnFirstCell As Boolean
        Dim tcell As TableCell = Nothing
        Dim sr As StringReader = Nothing
        Dim xtr As XmlTextReader = Nothing
        Dim strTitle As String

        ' Fill search results table
        ' Prepare Response and validate against XSD

        ' Validate the response stream against the crosstab response schema
        If Trace.IsEnabled Then
            Trace.Write("Start validate response message")
        End If
        sr = New StringReader(strResponse)
        xtr = New XmlTextReader(sr)
        Dim xvr As New XmlValidatingReader(xtr)
        ' The response is checked against the same collection, which also holds the response
        ' schema. It is then parsed a second time from a fresh reader, because the validating pass
        ' consumed the first one.
        blnValid = True
        ' Initialize and invoke the XmlValidatingReader
        With xvr
            .Schemas.Add(xscCrosstabs)
            AddHandler .ValidationEventHandler, AddressOf ValidationError
            Do While .Read
            Loop
            .Close()
        End With
        If Trace.IsEnabled Then
            Trace.Write("End validate response message")
        End If
        If Not blnValid Then
            Exit Sub
        End If
        If Trace.IsEnabled Then
            Trace.Write("Start fill table operation")
        End If
        sr = New StringReader(strResponse)
        xtr = New XmlTextReader(sr)
        With xtr
            ' These two reads must leave the reader on the title element. Otherwise
            ' ReadElementString throws.
            .Read()
            .Read()
            strTitle = "MiraLix Consumer Electronics " & .ReadElementString("title")
            ' Dynamic column creation
            ' Add header row with title and column headings
            Dim tr1 As New TableRow
            ' Add column heading cells
            ' Add the heading cell
            Dim th As New TableHeaderCell
            With th
                .HorizontalAlign = HorizontalAlign.Center
                .BackColor = Color.FromArgb(50, 110, 160)
                .ForeColor = Color.White
                .ID = "title"
                ' Either branch of cmdResponse_Click may have set strRowTotals, so both the
                ' untyped "Yes" and the typed "true" forms count as on.
                If strRowTotals = "Yes" Or strRowTotals = "true" Then
                    ' The span is the selected data-column index plus 2, plus 1 more when row
                    ' totals are on. For index 3 that is 6 with totals and 5 without. This assumes
                    ' the item at index i stands for i + 1 columns.
                    .ColumnSpan = ddlDataCols.SelectedIndex + 3
                Else
                    .ColumnSpan = ddlDataCols.SelectedIndex + 2
                End If
                .Text = strTitle
            End With
            tr1.Cells.Add(th)
            tblReport.Rows.Add(tr1)
            th = Nothing
            ' Add data row(s) with names and search counts
            ' Add the data cells and read the search name and counts from the response stream
            ' Check if first column and first row and change to TableHeaderCell object
            blnFirst = True
            While .Read
                ' See if the element has attributes, which mark the data row cells
                If .HasAttributes Then
                    blnFirstCell = True
                    Dim tr2 As New TableRow
                    tr2.HorizontalAlign = HorizontalAlign.Right
                    ' Read name and search count from response stream
                    Do While .HasAttributes
                        ' Cells of the first data row become header cells, so the column headings
                        ' come from the first attributed row.
                        If blnFirst Then
                            Dim th1 As New TableHeaderCell
                            With th1
                                .BackColor = Color.FromArgb(50, 110, 160)
                                .ForeColor = Color.White
                            End With
                            tcell = th1
                        Else
                            tcell = New TableCell
                        End If
                        With tcell
                            If blnFirstCell Then
                                .HorizontalAlign = HorizontalAlign.Center
                            End If
                            ' The cell ID comes from the element's first attribute.
                            .ID = xtr.GetAttribute(0)
                            .Text = xtr.ReadElementString()
                        End With
                            tr2.Cells.Add(tcell)
                            .Read()
                            blnFirstCell = False
                    Loop
                    tblReport.Rows.Add(tr2)
                    blnFirst = False
                End If
            End While
        End With
        If Trace.IsEnabled Then
            Trace.Write("End fill table operation")
        End If
    End Sub

    Private Sub ddlInterval_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlInterval.SelectedIndexChanged

        ' Set default data column and title when interval changed


        ' txtInterval remembers the last applied interval, so reselecting the same one keeps any
        ' data-column choice the user made.
        If ddlInterval.SelectedItem.ToString = txtInterval.Text Then
            Exit Sub
        End If
        txtInterval.Text = ddlInterval.SelectedItem.ToString

        ' Find associated index for positioning DDL

        If ddlInterval.SelectedIndex = 0 Then
            ddlDataCols.SelectedIndex = 3
            strTitleInt = "Quarterly"
        ElseIf ddlInterval.SelectedIndex = 1 Then
            ddlDataCols.SelectedIndex = 11
            strTitleInt = "Monthly"
        ElseIf ddlInterval.SelectedIndex = 2 Then
            ddlDataCols.SelectedIndex = 12
            strTitleInt = "Weekly"
        ElseIf ddlInterval.SelectedIndex = 3 Then
            strTitleInt = "Daily"
            ddlDataCols.SelectedIndex = 6
        End If
    End Sub
End Class
