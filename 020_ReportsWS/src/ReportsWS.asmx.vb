' Exposes two SOAP web methods that turn an XML crosstab request into an XML time-series report of
' order amounts, with rows by state or by SKU prefix. Each web method reads the request's fixed
' sequence of elements into instance fields and returns an empty string if the request cannot be
' read. TimeSeriesValidated first checks the request against a schema collection built in the
' constructor. WriteOrdersQuery then turns those fields into a T-SQL grouping query and sets
' datStartDate, which GenerateReport reads afterwards, so the calls must run in that order.
' GenerateReport fills a 14-row string grid from the query results, adds totals, formats the
' numbers and writes the grid out as the response document.
Option Explicit On 
Option Strict On

Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Schema
Imports System.IO

''' <summary>
''' ASP.NET creates a new instance of this class for each request, so the fields below carry one
''' request's parameters from the parse, through query building, to the response. Both web methods
''' assign every report parameter before calling the report code, so the field defaults are never
''' what a report is built from.
''' </summary>
<WebService(Namespace:="http://crosstab-samples.example/services/crosstabs/", _
 Description:="<p><b>ReportsWS</b> is an XML Web service that provides methods to return a variety of crosstab(ular) financial reports from the Fabrikam Home Entertainment Orders, Invoices, and Products tables of the " & _
 "GalviTra SQL Server 2000 sample database. The tables currently store data for about 15,000 orders and 45,000 line items. The service uses XML documents for SOAP request and response messages. Only the " & _
 "<font size='2', face='lucida console, courier new'>TimeSeriesReport</font> and <font size='2', face='lucida console, courier new'>TimeSeriesValidated</font> methods are implemented at this time.</p>" & _
 "<p>The <a href='http://www.crosstab-samples.example/CTReports/CTReport.aspx'>CTReports.aspx</a> ASP.NET client application lets you specify report parameters, such as starting date, interval (quarterly, monthly, weekly or daily), the number " & _
 "of columns, row and column totals, and currency formatting.</p>" & _
 "<p><b>Background: </b>ReportsWS is one of a series of data-driven XML Web service examples from <i>Visual Basic .NET XML Web Services Developer's Guide</i> (McGraw-Hill/Osborne, ISBN 0-07-222369-3, Spring 2002). Click " & _
 "<a href='http://www.crosstab-samples.example/CTReports/AboutCTR.aspx'>here</a> for a detailed description of the ReportsWS XML Web service and its source code.</p>" & _
 "<p>Click <a href='http://www.crosstab-samples.example/CROrdersCT/OrdersReport.aspx'>here</a> for an example of a Crystal Reports for Visual Studio .NET crosstab report and chart generated from a Web service based on the same data.</p>" & _
 "<p><center>XML Web service, documentation, and source code Copyright &#169; 2002 by Sample Works Inc. and Jane Doe.<br />All rights reserved.</center></p>")> _
Public Class ReportsWS
    Inherits System.Web.Services.WebService

#Region " Web Services Designer Generated Code "

    ' Variables set by the TimeSeriesReport method
    Private strXML As String
    ''' <summary>
    ''' Line separator used both between the SQL clauses and between the elements of the response
    ''' XML.
    ''' </summary>
    Private strCrLf As String = ControlChars.CrLf
    Private strTitle As String = "2001 Quarterly Orders by State"
    Private blnNullToZero As Boolean = True
    Private blnRowTotals As Boolean = True
    Private blnColTotals As Boolean = True
    ''' <summary>
    ''' Built in the constructor and added to each validating reader in TimeSeriesValidated.
    ''' </summary>
    Private xscCrosstabs As XmlSchemaCollection
    ''' <summary>
    ''' Set to True just before validation and cleared by ValidationError on any validation event,
    ''' so it reads False after a pass that raised even one event.
    ''' </summary>
    Private blnValid As Boolean
    Private strStartDate As String = "1/1/2001"
    ''' <summary>
    ''' Parsed from strStartDate by WriteOrdersQuery with CDate and then read by GenerateReport to
    ''' build the column headers, which is why the query must be written first.
    ''' </summary>
    Private datStartDate As Date = #1/1/2001#
    Private strStartTime As String = "00:00:00 AM"
    ''' <summary>
    ''' Only Quarter, Month, Week and Day are matched by the Select Case blocks, which compare text
    ''' exactly.
    ''' </summary>
    Private strInterval As String = "Quarter"
    Private strTitleInt As String = "Quarterly"
    ''' <summary>
    ''' Number of data columns as text; converted with CInt to size the grid and to set the date
    ''' range, so non-numeric text throws.
    ''' </summary>
    Private strDataCols As String = "4"
    Private strQuery As String
    ''' <summary>
    ''' True when rowsby is State; any other rowsby text groups rows by the first four SKU
    ''' characters.
    ''' </summary>
    Private blnStates As Boolean = True

    'Add Authenticate SOAP Header receiver to web service 
    Public hdrAuthent As Authenticate

    ''' <summary>
    ''' Runs on every instantiation, so the schema collection is rebuilt for each request rather
    ''' than shared.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.

        InitializeComponent()

        'Add your own initialization code after the InitializeComponent() call

        ' Cache XML Request schema(s) for use by all instances of this class.
        System.Diagnostics.Trace.Write("Start XSD schema caching")
        xscCrosstabs = New XmlSchemaCollection
        With xscCrosstabs
            ' Add loads and compiles the schema from the given location under the typed-request
            ' namespace; if it cannot be loaded or compiled, the exception leaves the constructor
            ' and the request fails.
            .Add("http://crosstab-samples.example/services/crosstabs/request", "http://www.crosstab-samples.example/ReportsWS/CTReqTyped.xsd")
        End With
        System.Diagnostics.Trace.Write("End XSD schema caching")
    End Sub

    'Required by the Web Services Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Services Designer
    'It can be modified using the Web Services Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' Disposes the designer container only when called from Dispose, not from finalization, then
    ''' lets the base class release its own resources.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'CODEGEN: This procedure is required by the Web Services Designer
        'Do not modify it using the code editor.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    ''' <summary>
    ''' Reads the request text twice: first through a validating reader that only records whether
    ''' the schema accepted it, then through a plain reader that extracts the values. The boolean
    ''' elements are compared with the literal text true, matching the typed schema's boolean
    ''' values, where TimeSeriesReport also accepts Yes.
    ''' </summary>
    <SoapHeader("hdrAuthent", Required:=False)> _
    <WebMethod(Description:="<br /><p>The <font size='2', face='lucida console, courier new'>TimeSeriesValidated</font> method is nearly identical to the <font size='2', face='lucida console, courier new'>TimeSeriesReport</font> method. " & _
    "This alternative method uses the <font size='2', face='lucida console, courier new'>XmlValidatingReader</font> object to validate the structure and datatypes of a strongly-typed request message against an XSD schema document generated by Visual Studio .NET's XML Designer " & _
    "from the XML request document shown below. The schema specifies appropriate XSD datatypes for each element: <font size='2', face='lucida console, courier new'>xsd:string</font>, " & _
    "<font size='2', face='lucida console, courier new'>xsd:date</font>, <font size='2', face='lucida console, courier new'>xsd:time</font>, <font size='2', face='lucida console, courier new'>xsd:nonNegativeInteger</font>, or <font size='2', face='lucida console, courier new'>xsd:boolean</font>. </p>" & _
    "<p>Following is an example of a typical SOAP request document. Element value changes required " & _
    "to conform to ISO 8601 CCYY-MM-DD date and HH:MM:SS time formats, and Boolean values " & _
    "appear in boldface.</p>" & _
    "<pre><font size='2', face='lucida console, courier new'>&lt;crosstab xmlns='http://crosstab-samples.example/services/crosstabs/request' &gt;<br />" & _
    "   &lt;title&gt;2001 Quarterly Orders by State&lt;/title&gt;<br />" & _
    "   &lt;timeseries&gt;<br />" & _
    "      &lt;datatable&gt;Orders&lt;/datatable&gt;<br />" & _
    "      &lt;rowsby&gt;State&lt;/rowsby&gt;<br />" & _
    "      &lt;startdate&gt;<b>2001-01-01</b>&lt;/startdate&gt;<br />" & _
    "      &lt;starttime&gt;<b>00:00:00</b>&lt;/starttime&gt;<br />" & _
    "      &lt;interval&gt;Quarter&lt;/interval&gt;<br />" & _
    "      &lt;datacolumns&gt;4&lt;/datacolumns&gt;<br />" & _
    "      &lt;count&gt;<b>false</b>&lt;/count&gt;<br />" & _
    "      &lt;avgvalue&gt;<b>false</b>&lt;/avgvalue&gt;<br />" & _
    "      &lt;rowtotals&gt;<b>true</b>&lt;/rowtotals&gt;<br />" & _
    "      &lt;coltotals&gt;<b>true</b>&lt;/coltotals&gt;<br />" & _
    "      &lt;nulltozero&gt;<b>true</b>&lt;/nulltozero&gt;<br />" & _
    "      &lt;format&gt;XML&lt;/format&gt;<br />" & _
    "   &lt;/timeseries&gt;<br />" & _
    "&lt;/crosstab&gt;<br />" & _
    "</font></pre>" & _
    "<p><b>Schema:</b> Click <a href='http://www.crosstab-samples.example/ReportsWS/CTReqTyped.xsd'>here</a> to open the XML Schema (XSD) validation file for the request message.</p>" & _
    "<p>Chapter 10, ""Applying Advanced XML Web Service Techniques,"" of <i>Visual Basic .NET XML Web Services Developer's Guide</i> describes the ASP.NET client for this method, which also validates the request document, </p>", _
        CacheDuration:=60)> Public Function TimeSeriesValidated(ByVal RequestDoc As String) As String

        ' Parse the XML client request into variables
        Dim objStrReq As StringReader
        Dim objXMLReq As XmlTextReader
        Dim strReport As String
        Dim strSQL As String
        Dim strTable As String

        Try
            ' Validate request XML against strongly-typed schema in cache
            System.Diagnostics.Trace.Write("Start validate request message")
            ' This first reader pair is used up by the validation pass and cannot be rewound,
            ' which is why a second pair is created for the parse.
            objStrReq = New StringReader(RequestDoc)
            objXMLReq = New XmlTextReader(objStrReq)
            With (New XmlValidatingReader(objXMLReq))
                ' Reset here because ValidationError can only clear the flag, never set it.
                blnValid = True
                With .Schemas
                    ' The validating reader can only check the request against schemas that have
                    ' been added to its Schemas collection before the first Read.
                    .Add(xscCrosstabs)
                End With
                ' With a handler attached, schema problems are reported to ValidationError instead
                ' of thrown, so the loop below reads to the end of the document.
                AddHandler .ValidationEventHandler, AddressOf ValidationError
                ' The loop body is empty on purpose: reading every node is what drives validation.
                While .Read
                End While
                .Close()
            End With
            System.Diagnostics.Trace.Write("End validate request message")

            ' If not valid then exit and return empty string (XML schema causes error message)
            If Not blnValid Then Return ""

            ' Begin read XML from BCL XmlTextReader object
            System.Diagnostics.Trace.Write("Begin read request document")
            ' Fresh readers over the same request text for the value pass.
            objStrReq = New StringReader(RequestDoc)
            objXMLReq = New XmlTextReader(objStrReq)
            With objXMLReq
                ' With no resolver, external DTDs and entities referenced by the request are not
                ' fetched.
                .XmlResolver = Nothing
                ' Positions on the root crosstab element so the next Read moves into its children.
                .MoveToContent()
                .Read()
                ' ReadElementString skips whitespace, requires the next element to have exactly
                ' this name and returns its text; a missing or reordered element throws
                ' XmlException, which the Catch turns into an empty response.
                strTitle = .ReadElementString("title")
                ' These two Reads step past the end of the title and into the timeseries element
                ' that holds the remaining parameters.
                .Read()
                .Read()
                strTable = .ReadElementString("datatable")
                If (.ReadElementString("rowsby")) = "State" Then
                    blnStates = True
                Else
                    blnStates = False
                End If
                strStartDate = .ReadElementString("startdate")
                strStartTime = .ReadElementString("starttime")
                strInterval = .ReadElementString("interval")
                strDataCols = .ReadElementString("datacolumns")
                ' The count and avgvalue elements are read only so the reader moves past them in
                ' the required order; their values play no part in the report.
                strTable = .ReadElementString("count")
                strTable = .ReadElementString("avgvalue")
                ' Only the exact text true sets a flag; any other text clears it.
                If (.ReadElementString("rowtotals")) = "true" Then
                    blnRowTotals = True
                Else
                    blnRowTotals = False
                End If
                If (.ReadElementString("coltotals")) = "true" Then
                    blnColTotals = True
                Else
                    blnColTotals = False
                End If
                If (.ReadElementString("nulltozero")) = "true" Then
                    blnNullToZero = True
                Else
                    blnNullToZero = False
                End If
            End With
        Catch
            ' A request that doesn't parse gets no report, as one that fails the schema.
            Return ""
        Finally
            ' Closes the readers from the value pass.
            If Not objStrReq Is Nothing Then objStrReq.Close()
            If Not objXMLReq Is Nothing Then objXMLReq.Close()
        End Try

        ' Write the T-SQL query and response header array from request parameters
        strSQL = WriteOrdersQuery()

        ' Generate the report
        strReport = GenerateReport(strSQL)

        Return strReport
    End Function

    ''' <summary>
    ''' Handler for every event the validating reader raises, warning or error alike; it ignores the
    ''' details and only marks the request invalid.
    ''' </summary>
    Private Sub ValidationError(ByVal sender As Object, _
                ByVal args As ValidationEventArgs)

        blnValid = False

    End Sub

    ''' <summary>
    ''' Same flow as TimeSeriesValidated without the schema pass, so element order and names are
    ''' enforced only by ReadElementString. Each boolean element counts as set when its text is Yes
    ''' or true and as cleared for anything else.
    ''' </summary>
    <SoapHeader("hdrAuthent", Required:=False)> _
    <WebMethod(Description:="<br /><p>The <font size='2', face='lucida console, courier new'>TimeSeriesReport</font> method accepts an element-centric XML document that specifies the data " & _
    "source and layout of a time-series crosstab report for orders received by state or product category. The method returns an element-centric " & _
    "XML document with headers and formatted row and column values. You can't use the test form to execute the ReportsWS methods because they require " & _
    "SOAP header element values for SQL Server authentication.</p>" & _
    "<p>Following is an example of a typical SOAP request document:</p>" & _
    "<pre><font size='2', face='lucida console, courier new'>" & _
    "&lt;crosstab xmlns='http://crosstab-samples.example/services/crosstabs/request' &gt;<br />" & _
    "   &lt;title&gt;2001 Quarterly Orders by State&lt;/title&gt;<br />" & _
    "   &lt;timeseries&gt;<br />" & _
    "      &lt;datatable&gt;Orders&lt;/datatable&gt;<br />" & _
    "      &lt;rowsby&gt;State&lt;/rowsby&gt;<br />" & _
    "      &lt;startdate&gt;1/1/2001&lt;/startdate&gt;<br />" & _
    "      &lt;starttime&gt;00:00:00AM&lt;/starttime&gt;<br />" & _
    "      &lt;interval&gt;Quarter&lt;/interval&gt;<br />" & _
    "      &lt;datacolumns&gt;4&lt;/datacolumns&gt;<br />" & _
    "      &lt;count&gt;No&lt;/count&gt;<br />" & _
    "      &lt;avgvalue&gt;No&lt;/avgvalue&gt;<br />" & _
    "      &lt;rowtotals&gt;Yes&lt;/rowtotals&gt;<br />" & _
    "      &lt;coltotals&gt;Yes&lt;/coltotals&gt;<br />" & _
    "      &lt;nulltozero&gt;Yes&lt;/nulltozero&gt;<br />" & _
    "      &lt;format&gt;XML&lt;/format&gt;<br />" & _
    "   &lt;/timeseries&gt;<br />" & _
    "&lt;/crosstab&gt;<br />" & _
    "</font></pre>" & _
    "<p><b>Schema:</b> Click <a href='http://www.crosstab-samples.example/CTReports/CTRequest.xsd'>here</a> to open the XML Schema (XSD) file for the request message.</p>" & _
    "<p>The preceding request document returns the following SOAP response document:</p>" & _
    "<pre><font size='2', face='lucida console, courier new'>" & _
    "&lt;crosstab xmlns='http://crosstab-samples.example/services/crosstabs/response' &gt;<br />" & _
    "&lt;title&gt;2001 Quarterly Orders by State&lt;/title&gt;<br />" & _
    "&lt;header&gt;<br />" & _
    "   &lt;hdrcols&gt;<br />" & _
    "      &lt;hdrcol id='hdr_col_State' cell='R1C1'&gt;State&lt;/hdrcol&gt;<br />" & _
    "      &lt;hdrcol id='hdr_col_2001Q1' cell='R1C2'&gt;2001Q1&lt;/hdrcol&gt;<br />" & _
    "      &lt;hdrcol id='hdr_col_2001Q2' cell='R1C3'&gt;2001Q2&lt;/hdrcol&gt;<br />" & _
    "      &lt;hdrcol id='hdr_col_2001Q3' cell='R1C4'&gt;2001Q3&lt;/hdrcol&gt;<br />" & _
    "      &lt;hdrcol id='hdr_col_2001Q4' cell='R1C5'&gt;2001Q4&lt;/hdrcol&gt;<br />" & _
    "      &lt;hdrcol id='hdr_col_Totals' cell='R1C6'&gt;Totals&lt;/hdrcol&gt;<br />" & _
    "   &lt;/hdrcols&gt;<br />" & _
    "&lt;/header&gt;<br />" & _
    "&lt;data&gt;<br />" & _
    "   &lt;row&gt;<br />" & _
    "      &lt;col id='hdr_row_CO' cell='R2C1'&gt;CO&lt;/col&gt;<br />" & _
    "      &lt;col id='st_CO_2001Q1' cell='R2C2'&gt;$166,419&lt;/col&gt;<br />" & _
    "      &lt;col id='st_CO_2001Q2' cell='R2C3'&gt;$343,470&lt;/col&gt;<br />" & _
    "      &lt;col id='st_CO_2001Q3' cell='R2C4'&gt;$584,724&lt;/col&gt;<br />" & _
    "      &lt;col id='st_CO_2001Q4' cell='R2C5'&gt;$802,211&lt;/col&gt;<br />" & _
    "      &lt;col id='total_row2' cell='R2C6'&gt;$1,896,824&lt;/col&gt;<br />" & _
    "   &lt;/row&gt;<br />" & _
    "   ...<br />" & _
    "   &lt;row&gt;<br />" & _
    "      &lt;col id='hdr_row_WY' cell='R13C1'&gt;WY&lt;/col&gt;<br />" & _
    "      &lt;col id='st_WY_2001Q1' cell='R13C2'&gt;11,449&lt;/col&gt;<br />" & _
    "      &lt;col id='st_WY_2001Q2' cell='R13C3'&gt;29,451&lt;/col&gt;<br />" & _
    "      &lt;col id='st_WY_2001Q3' cell='R13C4'&gt;88,883&lt;/col&gt;<br />" & _
    "      &lt;col id='st_WY_2001Q4' cell='R13C5'&gt;99,493&lt;/col&gt;<br />" & _
    "      &lt;col id='total_row13' cell='R13C6'&gt;$229,276&lt;/col&gt;<br />" & _
    "   &lt;/row&gt;<br />" & _
    "   &lt;row&gt;<br />" & _
    "      &lt;col id='total_col1' cell='R14C1'&gt;Totals&lt;/col&gt;<br />" & _
    "      &lt;col id='total_col2' cell='R14C2'&gt;$1,553,373&lt;/col&gt;<br />" & _
    "      &lt;col id='total_col3' cell='R14C3'&gt;$5,178,609&lt;/col&gt;<br />" & _
    "      &lt;col id='total_col4' cell='R14C4'&gt;$10,902,432&lt;/col&gt;<br />" & _
    "      &lt;col id='total_col5' cell='R14C5'&gt;$18,813,088&lt;/col&gt;<br />" & _
    "      &lt;col id='total_col6' cell='R14C6'&gt;$37,396,900&lt;/col&gt;<br />" & _
    "   &lt;/row&gt;<br />" & _
    "&lt;/data&gt;<br />" & _
    "&lt;/crosstab&gt;</font></pre>" & _
    "<p><b>Note:</b> Rows 3 through 13 for Iowa through Texas have been deleted from the preceding example for brevity.</p>" & _
    "<p><b>Schema:</b> Click <a href='http://www.crosstab-samples.example/CTReports/CTResponse.xsd'>here</a> to open the XML " & _
    "Schema (XSD) file for the response message.</p>" & _
    "<p>If you want to write a consuming application, use the following SOAP hearder values:<br />" & _
    "<ul><li>ServerName = <b>REPORTSRV-01</b></li>" & _
    "<li>UserName = <b>CustUser</b></li>" & _
    "<li>Password = <b>YOUR_PASSWORD</b></li></ul>", _
        CacheDuration:=60)> _
    <LogMessages("\VBWS10\ReportsWS\TimeSeriesReport.log", 0)> Public Function TimeSeriesReport(ByVal RequestDoc As String) As String

        ' Parse the XML client request into variables
        Dim objStrReq As StringReader
        Dim objXMLReq As XmlTextReader
        Dim strReport As String
        Dim strSQL As String
        Dim strTable As String

        ' Any exception while reading the request ends the method here with an empty string,
        ' before any database work is done.
        Try
            ' Begin read XML from BCL XmlTextReader object
            System.Diagnostics.Trace.Write("Begin read request document")
            objStrReq = New StringReader(RequestDoc)
            objXMLReq = New XmlTextReader(objStrReq)
            With objXMLReq
                ' External DTDs and entities named in the request are not resolved.
                .XmlResolver = Nothing
                .MoveToContent()
                .Read()
                ' Each ReadElementString throws if the next element is not the named one, so the
                ' request must list its elements in exactly this order.
                strTitle = .ReadElementString("title")
                .Read()
                .Read()
                strTable = .ReadElementString("datatable")
                If (.ReadElementString("rowsby")) = "State" Then
                    blnStates = True
                Else
                    blnStates = False
                End If
                strStartDate = .ReadElementString("startdate")
                strStartTime = .ReadElementString("starttime")
                strInterval = .ReadElementString("interval")
                strDataCols = .ReadElementString("datacolumns")
                ' Read only to advance past these elements.
                strTable = .ReadElementString("count")
                strTable = .ReadElementString("avgvalue")
                strTable = .ReadElementString("rowtotals")
                ' Yes or true turns row totals on; any other text, including an empty element,
                ' turns them off.
                If strTable = "Yes" Or strTable = "true" Then
                    blnRowTotals = True
                Else
                    blnRowTotals = False
                End If
                strTable = .ReadElementString("coltotals")
                If strTable = "Yes" Or strTable = "true" Then
                    blnColTotals = True
                Else
                    blnColTotals = False
                End If
                strTable = .ReadElementString("nulltozero")
                If strTable = "Yes" Or strTable = "true" Then
                    blnNullToZero = True
                Else
                    blnNullToZero = False
                End If
            End With
        Catch
            ' A request that doesn't parse gets no report, as one that fails the schema.
            Return ""
        Finally
            If Not objStrReq Is Nothing Then objStrReq.Close()
            If Not objXMLReq Is Nothing Then objXMLReq.Close()
        End Try

        ' Write the T-SQL query and response header array from request parameters
        strSQL = WriteOrdersQuery()

        ' Generate the report
        strReport = GenerateReport(strSQL)

        Return strReport
    End Function

    ''' <summary>
    ''' Builds one grouped SELECT whose columns are, by position: the row key, the period header
    ''' text, the order count, the rounded amount, the period number and the year. GenerateReport
    ''' reads positions 0, 1 and 3. The period header text built here must equal the headers
    ''' GenerateReport writes into row 0 of its grid, or the values for that period are not placed
    ''' in any cell.
    ''' </summary>
    Private Function WriteOrdersQuery() As String

        System.Diagnostics.Trace.Write("Begin generate T-SQL query")
        ' CDate parses using the server's culture, so the same text can mean different dates on
        ' servers with different date orders.
        datStartDate = CDate(strStartDate)
        Dim strSelect As String
        Dim strFrom As String = "FROM Customers INNER JOIN Orders ON Customers.CustID = Orders.CustID " & _
                                    "INNER JOIN LineItems ON Orders.OrderID = LineItems.OrderID "
        Dim strGroup As String = "GROUP BY "
        Dim strOrder As String = "ORDER BY "
        Dim strRowGroup As String
        Dim strColGroup As String
        Dim strDateHdr As String
        Dim strWhere As String
        Dim datWorkDate As Date = datStartDate
        Dim datLastDate As Date

        ' Set row header/grouping string depending on the rowsby option value
        If blnStates Then
            ' Rows are keyed by state code; these codes must match the captions GenerateReport
            ' places in column 0.
            strRowGroup = "State"
            strSelect = "SELECT TOP 100 PERCENT " & strRowGroup & ", "
        Else
            ' Rows are keyed by the first four characters of the SKU, aliased as Category, which
            ' must match the category captions in GenerateReport.
            strRowGroup = "SUBSTRING(SKU, 1, 4)"
            strSelect = "SELECT TOP 100 PERCENT " & strRowGroup & " AS Category, "
        End If
        strGroup = strGroup & strRowGroup & ", "
        strOrder = strOrder & strRowGroup & ", "

        ' Complete the time-series column headers and column sort criteria
        Select Case strInterval
            ' Produces headers such as 2001Q1, matching the year, Q and quarter number built in
            ' GenerateReport.
            Case "Quarter"
                strDateHdr = "DATENAME(year, OrderDate) + 'Q' + DATENAME(quarter, OrderDate)"
                strColGroup = "DATEPART(quarter, OrderDate)"
                ' The query spans datacolumns quarters from the start date. For example, a start
                ' of 1/1/2001 with 4 columns gives 1/1/2002 here, before the second is removed
                ' below.
                datLastDate = datWorkDate.AddMonths(3 * CInt(strDataCols))
            ' Produces headers such as Jan 2001; GenerateReport builds the same text from the
            ' month's abbreviated name and the year.
            Case "Month"
                strDateHdr = "SUBSTRING(DATENAME(month, OrderDate), 1, 3) + ' ' + DATENAME(year, OrderDate)"
                strColGroup = "DATEPART(month, OrderDate)"
                datLastDate = datWorkDate.AddMonths(CInt(strDataCols))
            Case "Week"
                ' DATENAME(week) numbers weeks the way SQL Server does, while GenerateReport
                ' computes the week number from the day of the year; the two texts must agree for
                ' a week's values to be placed.
                strDateHdr = "DATENAME(year, OrderDate) + 'W' + DATENAME(week, OrderDate)"
                strColGroup = "DATEPART(week, OrderDate)"
                datLastDate = datWorkDate.AddDays(7 * CInt(strDataCols))
            Case "Day"
                ' Produces month/day/year without leading zeros, such as 1/5/2001, to match the
                ' M/d/yyyy header format in GenerateReport.
                strDateHdr = "CAST(DATEPART(mm, OrderDate) AS varchar) + '/' + " & _
                                "CAST(DATEPART(dd, OrderDate) AS varchar) + '/' + " & _
                                    "CAST(DATEPART(yy, OrderDate) AS varchar)"
                strColGroup = "DATEPART(dy, OrderDate)"
                datLastDate = datWorkDate.AddDays(CInt(strDataCols))
        End Select

        ' Backs the end off by one second so the inclusive BETWEEN stops before the first instant
        ' of the next period. For example, 1/1/2002 becomes 12/31/2001 11:59:59 PM. An interval
        ' outside the four cases leaves datLastDate at the minimum Date, and subtracting a second
        ' from that throws.
        datLastDate = datLastDate.AddSeconds(-1)

        ' Complete the multi-column row/column gouping and sort criteria
        strGroup = strGroup & strColGroup & ", DATEPART(year, OrderDate), " & strDateHdr & " "
        ' Ordering by the period number and then the year mirrors the grouping; the report does
        ' not depend on row order, because each row is placed by its key and header text.
        strOrder = strOrder & strColGroup & ", DATEPART(year, OrderDate), " & strDateHdr & " "
        ' The period number and year become trailing output columns that GenerateReport does not
        ' read.
        strColGroup = strColGroup & " AS Period, " & "DATEPART(year, OrderDate) AS Year "

        ' Complete the SELECT clause
        strSelect = strSelect & strDateHdr & " AS Header, " & _
                    "COUNT(Orders.OrderID) AS Orders, " & _
                    "ROUND(SUM(Quantity * UnitPrice), 0) AS Amount, " & strColGroup

        ' Write the WHERE clause and complete the query
        strWhere = "WHERE (OrderDate BETWEEN @StartDate AND '" & Format(datLastDate, "M/d/yyyy hh:mm:ss tt") & _
            "') AND LineItems.Deleted = 0 "

        ' The start date is passed as the @StartDate parameter that GenerateReport adds, while the
        ' end date is written into the query text in M/d/yyyy hh:mm:ss tt form. Only line items
        ' whose Deleted flag is 0 are counted.
        Return String.Concat(strSelect, strCrLf, strFrom, strCrLf, _
           strWhere, strCrLf, strGroup, strCrLf, strOrder)

    End Function

    ''' <summary>
    ''' The grid strHeaderRow uses row 0 for column headers, rows 1 to 12 for the fixed row keys and
    ''' row 13 for column totals. Column 0 holds the row captions, columns 1 to n hold the periods
    ''' and column n+1 holds the row totals. Every cell is kept as text: first the raw integer, then
    ''' the formatted value that is written into the response.
    ''' </summary>
    Private Function GenerateReport(ByVal strSQL As String) As String

        ' Declare array and counter variables
        Dim strHeaderRow(,) As String
        ' Sums are Integer, so a row or column total above the Integer range throws
        ' OverflowException.
        Dim i, j, Sum As Integer
        Dim strRow, strData, strXML As String

        ' Create a connection to the IXVERA_Cust database
        Dim objConWS As New SqlConnection

        ' Instantiate the SqlCommand object
        Dim objCmd As SqlCommand

        ' Instantiate the SqlDataReader object
        Dim objReader As SqlDataReader

        ' Use array dimensions of [row, col]
        ' DataCols + caption and totals columns, StateCount + caption and totals rows
        ' Dimension and initialize arrays for quarterly, monthly, weekly, or daily report
        System.Diagnostics.Trace.Write("Begin create array")
        Dim datWorkDate As Date = datStartDate
        If blnStates Then
            ' With 4 data columns this gives bounds (13, 5), a 14 by 6 grid: 12 row keys plus
            ' header and totals rows, 4 periods plus caption and totals columns.
            ReDim strHeaderRow(13, CInt(strDataCols) + 1)
            ' These captions are compared with the query's first column; a state not listed here
            ' is not placed in any cell.
            strHeaderRow(0, 0) = "State"
            strHeaderRow(1, 0) = "CO"
            strHeaderRow(2, 0) = "IA"
            strHeaderRow(3, 0) = "KS"
            strHeaderRow(4, 0) = "MO"
            strHeaderRow(5, 0) = "MT"
            strHeaderRow(6, 0) = "ND"
            strHeaderRow(7, 0) = "NE"
            strHeaderRow(8, 0) = "NM"
            strHeaderRow(9, 0) = "OK"
            strHeaderRow(10, 0) = "SD"
            strHeaderRow(11, 0) = "TX"
            strHeaderRow(12, 0) = "WY"
            strHeaderRow(13, 0) = "Totals"
        Else
            ReDim strHeaderRow(13, CInt(strDataCols) + 1)
            ' These captions must equal the first four SKU characters returned by the query; any
            ' other category is not placed.
            strHeaderRow(0, 0) = "Category"
            strHeaderRow(1, 0) = "AMPL"
            strHeaderRow(2, 0) = "CAMC"
            strHeaderRow(3, 0) = "CASD"
            strHeaderRow(4, 0) = "CDPL"
            strHeaderRow(5, 0) = "DVDP"
            strHeaderRow(6, 0) = "RCVA"
            strHeaderRow(7, 0) = "RCVH"
            strHeaderRow(8, 0) = "SPKA"
            strHeaderRow(9, 0) = "SPKB"
            strHeaderRow(10, 0) = "SPKF"
            strHeaderRow(11, 0) = "SPKS"
            strHeaderRow(12, 0) = "TVRC"
            strHeaderRow(13, 0) = "Totals"
        End If

        ' Writes the header for period i by offsetting the start date i-1 intervals, so it uses
        ' the same arithmetic as the date range in WriteOrdersQuery.
        For i = 1 To CInt(strDataCols)
            Select Case strInterval
                Case "Quarter"
                    datWorkDate = datStartDate.AddMonths(3 * (i - 1))
                    ' The quarter number is (month - 1) \ 3 + 1. For example, a work date in April
                    ' gives 3 \ 3 + 1 = 2, so the header is 2001Q2.
                    strHeaderRow(0, i) = CStr(datWorkDate.Year) & "Q" & CStr(((datWorkDate.Month - 1) \ 3) + 1)
                Case "Month"
                    datWorkDate = datStartDate.AddMonths(i - 1)
                    ' Format with MMM uses the server's culture for the month abbreviation, which
                    ' must match the first three letters of SQL Server's month name.
                    strHeaderRow(0, i) = Format(datWorkDate, "MMM") & " " & CStr(datWorkDate.Year)
                Case "Week"
                    datWorkDate = datStartDate.AddDays(7 * (i - 1))
                    ' Without this branch, a start of 12/31/2000 would give day of year 366, and
                    ' 366 \ 7 + 1 = 53, so the header would be 2000W53 rather than 2001W1.
                    If datStartDate = #12/31/2000# And i = 1 Then ' Special case for week 1 problem
                        strHeaderRow(0, i) = "2001W1"
                    Else
                        ' The week number is the day of the year \ 7 + 1. For example, 1/7/2001
                        ' has day of year 7, so the header is 2001W2.
                        strHeaderRow(0, i) = datWorkDate.Year & "W" & CStr((datWorkDate.DayOfYear \ 7) + 1)
                    End If
                Case "Day"
                    datWorkDate = datStartDate.AddDays(i - 1)
                    strHeaderRow(0, i) = Format(datWorkDate, "M/d/yyyy")
            End Select
        Next i
        ' The last header column carries the Totals caption for the row totals.
        strHeaderRow(0, CInt(strDataCols) + 1) = "Totals"

        ' Starts every data and totals cell at 0, so a key or period with no rows still sums and
        ' prints as zero.
        For i = 1 To UBound(strHeaderRow, 1)
            For j = 1 To UBound(strHeaderRow, 2)
                strHeaderRow(i, j) = "0"
            Next
        Next

        ' Connect to the local SQL Server 2000 instance
        System.Diagnostics.Trace.Write("Begin connect to server")
        With objConWS
            ' When the client sends no authentication header, a built-in connection string for the
            ' local server is used.
            If hdrAuthent Is Nothing Then
                .ConnectionString = "Data Source=(local); " & _
                    "Initial Catalog=IXVERA_Cust;" & _
                    "UID=CustUser;PWD=YOUR_PASSWORD"
            Else
                ' The builder quotes each value as needed, so separators inside a header value
                ' cannot add extra connection keywords.
                Dim cnsAuthent As New SqlConnectionStringBuilder
                ' A header element the client left out arrives as Nothing and becomes an empty
                ' string.
                cnsAuthent.DataSource = If(hdrAuthent.ServerName, "")
                cnsAuthent.InitialCatalog = "IXVERA_Cust"
                cnsAuthent.UserID = If(hdrAuthent.UserName, "")
                cnsAuthent.Password = If(hdrAuthent.Password, "")
                .ConnectionString = cnsAuthent.ConnectionString
            End If
            ' Open runs before the Try, so a connection failure throws straight out of the web
            ' method with nothing to close.
            .Open()
        End With
        objCmd = objConWS.CreateCommand

        ' Initialize the SqlCommand object
        With objCmd
            .CommandType = CommandType.Text
            .CommandText = strSQL
            ' The request's date text and time text are joined, so the start of the range includes
            ' the requested start time; SQL Server converts the text when it compares it with
            ' OrderDate.
            .Parameters.AddWithValue("@StartDate", strStartDate & " " & strStartTime)
        End With

        Try
        objReader = objCmd.ExecuteReader

        ' Read data from the SqlDataReader object
        System.Diagnostics.Trace.Write("Begin fill array with data")
        With objReader
            Do While .Read
                ' Add data from the database
                ' Fields = state code, year plus quarter, total orders per state/quarter
                For i = 1 To UBound(strHeaderRow, 1)
                    If objReader.GetString(0) = strHeaderRow(i, 0) Then
                        Exit For
                    End If
                Next
                For j = 1 To UBound(strHeaderRow, 2)
                    If objReader.GetString(1) = strHeaderRow(0, j) Then
                        Exit For
                    End If
                Next
                ' Accepts only a matched key row (1 to 12) and a matched period column (1 to n). A
                ' lookup with no match ends above the bound, and the Totals row and column sit
                ' exactly at the bound, so neither can receive a value.
                If i < UBound(strHeaderRow, 1) And j < UBound(strHeaderRow, 2) Then
                    ' Stores the rounded amount from query column 3 as integer text; if a later
                    ' result row maps to the same cell, its value replaces the earlier one.
                    strHeaderRow(i, j) = CStr(CInt(objReader.GetDecimal(3)))
                Else
                    ' Format the values of a row that matches no cell
                    strData = objReader.GetString(0) & ", " & _
                        objReader.GetString(1) & ", " & _
                        CType(objReader.GetDecimal(3), String)
                End If
            Loop
        End With

        Finally
            ' Close the objects
            If Not objReader Is Nothing Then objReader.Close()
            ' Closed in the Finally block, so the connection is released even when reading the
            ' results throws.
            objConWS.Close()
        End Try

        ' Totals are computed before formatting, while the cells still hold plain integer text.
        System.Diagnostics.Trace.Write("Begin row/column totals")
        ' Row totals add columns 1 to n of each key row into column n+1.
        For i = 1 To UBound(strHeaderRow, 1) - 1
            Sum = 0
            For j = 1 To UBound(strHeaderRow, 2) - 1
                Sum = Sum + CInt(strHeaderRow(i, j))
            Next
            strHeaderRow(i, UBound(strHeaderRow, 2)) = CStr(Sum)
        Next

        ' Column totals run through the totals column as well, so the bottom-right cell receives
        ' the grand total.
        For j = 1 To UBound(strHeaderRow, 2)
            Sum = 0
            For i = 1 To UBound(strHeaderRow, 1) - 1
                Sum = Sum + CInt(strHeaderRow(i, j))
            Next
            strHeaderRow(UBound(strHeaderRow, 1), j) = CStr(Sum)
        Next

        For i = 1 To UBound(strHeaderRow, 1)
            For j = 1 To UBound(strHeaderRow, 2)
                ' The first key row, the totals row and the totals column get a dollar sign. For
                ' example, 1896824 becomes $1,896,824, and other cells become text such as 11,449.
                If i = 1 Or i = UBound(strHeaderRow, 1) Or j = UBound(strHeaderRow, 2) Then
                    strHeaderRow(i, j) = Format(CInt(strHeaderRow(i, j)), "$#,##0")
                Else
                    strHeaderRow(i, j) = Format(CInt(strHeaderRow(i, j)), "#,##0")
                End If
            Next
        Next

        ' Write strXML response from the header row and any additional rows
        System.Diagnostics.Trace.Write("Begin generate response")
        ' The response is built as plain text, so these element and attribute strings form the
        ' whole response document.
        strXML = "<crosstab xmlns='http://crosstab-samples.example/services/crosstabs/response' >" & strCrLf
        For i = 0 To UBound(strHeaderRow, 1)
            ' Leaving out the totals row is done here, at output time; the totals are still
            ' computed above.
            If i = UBound(strHeaderRow, 1) And blnColTotals = False Then Exit For
            If i = 0 Then ' Column headers
                ' Only the title is escaped; the other cell text comes from the grid.
                strXML &= "   <title>" & System.Security.SecurityElement.Escape(strTitle) & "</title>" & strCrLf
                strXML &= "   <header>" & strCrLf & Space(6) & "<hdrcols>" & strCrLf
                For j = 0 To UBound(strHeaderRow, 2)
                    ' Leaving out the totals column likewise happens only when writing.
                    If j = UBound(strHeaderRow, 2) And blnRowTotals = False Then Exit For
                    ' Header ids use the header text, and cell references are one-based. For
                    ' example, column 2 of a quarterly report becomes id hdr_col_2001Q2 with cell
                    ' R1C3.
                    strRow = "id='hdr_col_" & strHeaderRow(0, j) & "' cell='R1C" & CStr(j + 1) & "'"
                    strXML &= Space(9) & "<hdrcol " & strRow & ">" & strHeaderRow(i, j) & "</hdrcol>" & strCrLf
                Next j
                strXML &= Space(6) & "</hdrcols>" & strCrLf & "   </header>" & strCrLf
                strXML &= "   <data>" & strCrLf
            Else ' Add the row cells
                strXML &= Space(6) & "<row>" & strCrLf
                For j = 0 To UBound(strHeaderRow, 2)
                    If j = UBound(strHeaderRow, 2) And blnRowTotals = False Then Exit For
                    If i = UBound(strHeaderRow, 1) Then ' Total row
                        ' Cells in the totals row are identified by their column number, such as
                        ' total_col6.
                        strRow = "id='total_col" & CStr(j + 1) & "'" & " cell='R" & CStr(i + 1) & "C" & CStr(j + 1) & "'"
                    ElseIf j = UBound(strHeaderRow, 2) Then ' Total column
                        ' Cells in the totals column are identified by their row number, such as
                        ' total_row2.
                        strRow = "id='total_row" & CStr(i + 1) & "'" & " cell='R" & CStr(i + 1) & "C" & CStr(j + 1) & "'"
                    Else
                        If j > 0 Then ' No ids for category or state captions
                            If blnStates Then
                                strRow = "id='st_"
                            Else
                                strRow = "id='cat_"
                            End If
                            ' Data cell ids join the row key and the period header. For example,
                            ' row CO and period 2001Q1 give st_CO_2001Q1.
                            strRow &= strHeaderRow(i, 0) & "_" & strHeaderRow(0, j)
                        Else
                            strRow = "id='hdr_row_" & strHeaderRow(i, 0)
                        End If
                        strRow &= "' cell='R" & CStr(i + 1) & "C" & CStr(j + 1) & "'"
                    End If
                    ' Both the plain and the dollar form of zero are checked because formatting
                    ' depends on the cell's position; with nulltozero off, such cells are written
                    ' as empty elements.
                    If (strHeaderRow(i, j) = "0" Or strHeaderRow(i, j) = "$0") And blnNullToZero = False Then
                        strXML &= Space(9) & "<col " & strRow & "></col>" & strCrLf
                    Else
                        strXML &= Space(9) & "<col " & strRow & ">" & strHeaderRow(i, j) & "</col>" & strCrLf
                    End If
                Next j
                strXML &= Space(6) & "</row>" & strCrLf
            End If
        Next i
        strXML &= "   </data>" & strCrLf
        strXML &= "</crosstab>"
        System.Diagnostics.Trace.Write("End generate response")
        ' The finished document is returned as a string, and the web method passes it back to the
        ' client as is.
        Return strXML
    End Function

End Class
