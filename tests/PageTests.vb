''' <summary>
''' The report pages (017, 018) and 010's order test form, clicked through as a browser does on the running
''' application (./start.sh), with the fields as the pages show them.
''' </summary>
Module PageTests

    ' Clicks Get Report on the page as it stands and tells whether a report with a Totals row came back (as a table, or as XML in a text box).
    Private Function GetReport(ByVal objPage As WebForm) As Boolean
        Return objPage.Click("cmdResponse") AndAlso (objPage.Html.Contains(">Totals</td>") OrElse objPage.Html.Contains("&gt;Totals&lt;/col&gt;"))
    End Function

    Public Sub TestReportPagesAnswerGetReportAgainAndAgain()
        For Each strPage As String In New String() {"ctreports/webreport_vb.aspx", "ctreports/frmOrders1.aspx"}
            Dim objPage As New WebForm("http://127.0.0.1/" & strPage)
            IsTrue(GetReport(objPage) AndAlso GetReport(objPage), strPage & " answers Get Report twice")
        Next
    End Sub

    Public Sub TestSchemaReportPageAnswersGetReport()
        IsTrue(GetReport(New WebForm("http://127.0.0.1/CTSchema/frmCTReport.aspx")), "frmCTReport answers Get Report")
    End Sub

    Public Sub TestReportPagesKeepWhatTheUserChose()
        For Each strPage As String In New String() {"ctreports/webreport_vb.aspx", "ctreports/frmOrders1.aspx", "ctreports/frmOrders3.aspx", _
                "ctreports/Report-States-Detail-Querystring.aspx", "CTSchema/frmCTReport.aspx"}
            Dim objPage As New WebForm("http://127.0.0.1/" & strPage)
            objPage.Click("cmdResponse", "txtUserID", "ReportUser")
            AreEqual("ReportUser", objPage.Fields()("txtUserID"))
            ' The week of Thursday 1/3/2002 starts on Sunday 12/30/2001.
            If strPage.EndsWith("webreport_vb.aspx") Or strPage.EndsWith("frmCTReport.aspx") Then
                objPage.Click("cmdResponse", "ddlInterval", "Weekly", "ddlMonth", "1", "ddlDay", "3", "ddlYear", "2002")
                Dim colFields As System.Collections.Specialized.NameValueCollection = objPage.Fields()
                AreEqual("12/30/2001", colFields("ddlMonth") & "/" & colFields("ddlDay") & "/" & colFields("ddlYear"))
            End If
        Next
    End Sub

    ' Each order runs until a step's button stays disabled; it ends invoiced (whole or in part, when partial shipments are OK), declined by the bank or suspended for stock.
    Public Sub TestOrderTestFormRunsAnOrderToItsInvoiceOrItsReason()
        For intOrder As Integer = 1 To 3
            Dim objPage As New WebForm("http://127.0.0.1/GalviTra/testform.aspx")
            For Each strButton As String In New String() {"cmdNewOrder", "cmdVerifyCard", "cmdCheckStock", "cmdIssueHolds", "cmdShipOrder"}
                If Not objPage.Click(strButton) Then Exit For
            Next
            Dim colFields As System.Collections.Specialized.NameValueCollection = objPage.Fields()
            Dim strAction As String = colFields("txtAction")
            IsTrue(strAction Like "*card charged (order complete)*" OrElse strAction Like "*card charged (partial shipment)*" OrElse strAction Like "*(suspend order)" OrElse _
                (strAction Like "Send cancel e-mail to customer; # line items deleted." AndAlso _
                 (colFields("txtVerifyStatus") Like "*Declined*" OrElse colFields("txtVerifyStatus") Like "*Unable to process: Card expires in*")), strAction)
        Next
    End Sub

End Module
