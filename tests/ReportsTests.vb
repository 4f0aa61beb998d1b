' Requests crosstab reports from the reports web service and checks their cells and totals against
' sums computed directly from the customer database. RequestDoc writes the request XML, Report
' sends it through the local proxy and parses the reply, and Cell picks a value by its id
' attribute. SeedSum and Amount give the expected figure for a filter and date range, formatted
' the way the report prints it. Each assertion therefore pairs one report cell with the database
' sum for the same period and group.
Imports System.Xml

''' <summary>
''' 020's crosstab service through 007's proxy, on the started program: each interval's columns,
''' the cells against the seed's orders, the totals and null-to-zero.
''' </summary>
Module ReportsTests

    ' A request as the clients write it, one element a line (typed requests take ISO dates and times).
    Private Function RequestDoc(ByVal strRowsBy As String, ByVal strStart As String, ByVal strStartTime As String, ByVal strInterval As String, _
                                ByVal intCols As Integer, ByVal strNullToZero As String) As String
        ' Elements are written in a fixed order, one per line; the validated tests depend on that
        ' order, because dropping or misplacing an element is what makes a request fail.
        Return "<crosstab xmlns='http://crosstab-samples.example/services/crosstabs/request' >" & vbCrLf & _
            "<title>Test</title>" & vbCrLf & "<timeseries>" & vbCrLf & "<datatable>Orders</datatable>" & vbCrLf & _
            "<rowsby>" & strRowsBy & "</rowsby>" & vbCrLf & "<startdate>" & strStart & "</startdate>" & vbCrLf & _
            "<starttime>" & strStartTime & "</starttime>" & vbCrLf & "<interval>" & strInterval & "</interval>" & vbCrLf & _
            "<datacolumns>" & intCols & "</datacolumns>" & vbCrLf & "<count>false</count>" & vbCrLf & "<avgvalue>false</avgvalue>" & vbCrLf & _
            "<rowtotals>true</rowtotals>" & vbCrLf & "<coltotals>true</coltotals>" & vbCrLf & "<nulltozero>" & strNullToZero & "</nulltozero>" & vbCrLf & _
            "<format>XML</format>" & vbCrLf & "</timeseries>" & vbCrLf & "</crosstab>"
    End Function

    Private Function Report(ByVal strRowsBy As String, ByVal strStart As String, ByVal strInterval As String, ByVal intCols As Integer, _
                            Optional ByVal strNullToZero As String = "Yes") As XmlDocument
        Dim objWS As New CT_Harness.ReportsWS.ReportsWS
        objWS.AuthenticateValue = New CT_Harness.ReportsWS.Authenticate
        objWS.AuthenticateValue.ServerName = "(local)"
        Dim objDoc As New XmlDocument
        ' The start time is always midnight in the untyped form with an AM suffix; only the row
        ' grouping, start, interval, column count and null-to-zero flag vary.
        objDoc.LoadXml(objWS.TimeSeriesReport(RequestDoc(strRowsBy, strStart, "00:00:00AM", strInterval, intCols, strNullToZero)))
        Return objDoc
    End Function

    Private Function Cell(ByVal objDoc As XmlDocument, ByVal strId As String) As String
        ' This matches the first element of any name whose id attribute equals strId; ids join a
        ' row prefix, the row key and the column label, such as a state code and a quarter label.
        Return objDoc.SelectSingleNode("//*[@id='" & strId & "']").InnerText
    End Function

    ' The seed's orders summed as the reports sum them (rounded), from strStart up to but not including strEnd.
    Friend Function SeedSum(ByVal strJoinWhere As String, ByVal strStart As String, ByVal strEnd As String) As Object
        ' The date range is half-open, start included and end excluded, so adjoining periods never
        ' count an order twice; strJoinWhere is pasted in as SQL and may use any column of the
        ' three joined tables.
        Return Scalar("IXVERA_Cust", "SELECT ROUND(SUM(Quantity * UnitPrice), 0) FROM Customers INNER JOIN Orders ON Customers.CustID = Orders.CustID " & _
            "INNER JOIN LineItems ON Orders.OrderID = LineItems.OrderID WHERE " & strJoinWhere & " AND OrderDate >= '" & strStart & "' AND OrderDate < '" & strEnd & "'")
    End Function

    ' SeedSum as the crosstab shows it.
    Private Function Amount(ByVal strJoinWhere As String, ByVal strStart As String, ByVal strEnd As String) As String
        Dim objSum As Object = SeedSum(strJoinWhere, strStart, strEnd)
        ' SUM over no rows is NULL, which becomes "0"; otherwise the rounded sum gets thousands
        ' separators and no decimals, so 12345 prints as 12,345.
        Return If(IsDBNull(objSum), "0", Format(CDec(objSum), "#,##0"))
    End Function

    Public Sub TestEachIntervalSumsTheSeedsOrders()
        ' Each report is paired with the database range of one of its cells: three months for a
        ' quarter, one calendar month, seven days for a week, and a single day, with the cell id
        ' carrying that interval's label.
        Dim objDoc As XmlDocument = Report("State", "1/1/2001", "Quarter", 4)
        AreEqual(Amount("State = 'IA'", "2001-04-01", "2001-07-01"), Cell(objDoc, "st_IA_2001Q2"))
        objDoc = Report("Category", "1/1/2001", "Month", 12)
        AreEqual(Amount("SUBSTRING(SKU, 1, 4) = 'DVDP'", "2001-03-01", "2001-04-01"), Cell(objDoc, "cat_DVDP_Mar 2001"))
        objDoc = Report("State", "1/1/2001", "Week", 5)
        AreEqual(Amount("State = 'KS'", "2001-01-14", "2001-01-21"), Cell(objDoc, "st_KS_2001W3"))
        objDoc = Report("Category", "3/4/2001", "Day", 7)
        AreEqual(Amount("SUBSTRING(SKU, 1, 4) = 'SPKB'", "2001-03-05", "2001-03-06"), Cell(objDoc, "cat_SPKB_3/5/2001"))
    End Sub

    Public Sub TestTotalsAddUpRowsAndColumns()
        Dim objDoc As XmlDocument = Report("State", "1/1/2001", "Quarter", 4)
        Dim intRow, intColumn, intAll As Integer
        For Each strQuarter As String In New String() {"2001Q1", "2001Q2", "2001Q3", "2001Q4"}
            ' Cells may carry a dollar sign, which is stripped before converting to a number.
            intRow += CInt(Cell(objDoc, "st_KS_" & strQuarter).Replace("$", ""))
        Next
        ' KS's four quarters must add up to total_row4, so KS is the fourth row.
        AreEqual(intRow, CInt(Cell(objDoc, "total_row4").Replace("$", "")))
        Dim astrStates() As String = {"CO", "IA", "KS", "MO", "MT", "ND", "NE", "NM", "OK", "SD", "TX", "WY"}
        For i As Integer = 0 To astrStates.Length - 1
            intColumn += CInt(Cell(objDoc, "st_" & astrStates(i) & "_2001Q3").Replace("$", ""))
            ' States are listed in row order, so entry i of the list matches total_row(i + 2), and
            ' the twelve row totals summed give the grand total.
            intAll += CInt(Cell(objDoc, "total_row" & (i + 2)).Replace("$", ""))
        Next
        ' Column totals are numbered one past their quarter, so the third quarter is total_col4,
        ' and total_col6 holds the grand total.
        AreEqual(intColumn, CInt(Cell(objDoc, "total_col4").Replace("$", "")))
        AreEqual(intAll, CInt(Cell(objDoc, "total_col6").Replace("$", "")))
    End Sub

    Public Sub TestEmptyCellsStayEmptyWithoutNullToZero()
        ' No seed order falls on 1/2/2001 in Missouri.
        AreEqual("", Cell(Report("State", "1/2/2001", "Day", 1, "No"), "st_MO_1/2/2001"))
        ' The same empty cell reads 0 once null-to-zero is on.
        AreEqual("0", Cell(Report("State", "1/2/2001", "Day", 1, "Yes"), "st_MO_1/2/2001"))
    End Sub

    ' 018's remote proxy (https on the remote host): the typed request is checked against CTReqTyped.xsd first.
    Public Sub TestValidatedReportAnswersOnlyRequestsThatPassTheTypedSchema()
        Dim objWS As New CTSchema.RemReports.ReportsWS
        objWS.AuthenticateValue = New CTSchema.RemReports.Authenticate
        objWS.AuthenticateValue.ServerName = "MIRALIX-MS7"
        Dim objDoc As New XmlDocument
        ' The typed schema accepts an ISO start date and a time without AM/PM; the next call sends
        ' the same request with a month/day/year date and gets an empty string instead of a
        ' report.
        objDoc.LoadXml(objWS.TimeSeriesValidated(RequestDoc("State", "2001-01-01", "00:00:00", "Quarter", 4, "true")))
        AreEqual(Amount("State = 'IA'", "2001-04-01", "2001-07-01"), Cell(objDoc, "st_IA_2001Q2"))
        AreEqual("", objWS.TimeSeriesValidated(RequestDoc("State", "1/1/2001", "00:00:00", "Quarter", 4, "true")))
        ' A request that is not well-formed, or whose elements are out of order, gets no report either.
        AreEqual("", objWS.TimeSeriesValidated(RequestDoc("State", "2001-01-01", "00:00:00", "Quarter", 4, "true").Replace("</title>", "")))
        ' The untyped service also answers with an empty string when the title element is missing.
        AreEqual("", objWS.TimeSeriesReport(RequestDoc("State", "1/1/2001", "00:00:00AM", "Quarter", 4, "true").Replace("<title>Test</title>", "")))
    End Sub

End Module
