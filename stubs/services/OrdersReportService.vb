' Report web service stand-in (not the report engine's service that 013's OrdersCTService proxy
' was made for): Refresh answers with the orders crosstab data of IXVERA_Cust (2001's order amounts
' by state and quarter), read through the SQL Server stand-in, as the ReturnedDataSet of a
' ResponseContext. Served at /stubs/CROrdersWS.asmx (the proxy's /crordersws/crordersws.asmx).
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports CROrdersCT.CROrdersWS

<WebService(Namespace:="http://crystaldecisions.com/reportwebservice/9.1/")> _
Public Class OrdersReportService
    Inherits WebService

    <WebMethod(), SoapDocumentMethod(ParameterStyle:=SoapParameterStyle.Wrapped)> _
    Public Function Refresh(<XmlElement(IsNullable:=True)> ByVal reqContext As RequestContext) As <XmlElement(IsNullable:=True)> ResponseContext
        Dim dstOrders As New DataSet("OrdersCT")
        Using cnn As New SqlConnection("Data Source=(local);Initial Catalog=IXVERA_Cust;UID=sa;PWD=")
            Dim dapOrders As New SqlDataAdapter("SELECT State, DATEPART(quarter, OrderDate) AS Quarter, COUNT(DISTINCT Orders.OrderID) AS Orders, " & _
                "ROUND(SUM(Quantity * UnitPrice), 0) AS Amount FROM Customers INNER JOIN Orders ON Customers.CustID = Orders.CustID " & _
                "INNER JOIN LineItems ON Orders.OrderID = LineItems.OrderID WHERE OrderDate >= @Start AND OrderDate < @End " & _
                "GROUP BY State, DATEPART(quarter, OrderDate) ORDER BY State, DATEPART(quarter, OrderDate)", cnn)
            dapOrders.SelectCommand.Parameters.AddWithValue("@Start", New Date(2001, 1, 1))
            dapOrders.SelectCommand.Parameters.AddWithValue("@End", New Date(2002, 1, 1))
            dapOrders.Fill(dstOrders, "OrdersByStateAndQuarter")
        End Using
        Return New ResponseContext With {.Item = dstOrders}
    End Function

End Class
