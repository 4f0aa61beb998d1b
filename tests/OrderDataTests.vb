' Checks, through the live SQL Server databases, that orders written by late-bound order classes
' are stored as passed and that the distributor class answers stock queries from its database.
' Scalar opens a connection for a single query and returns the first column of the first row. The
' tests use it both to read back what a call stored and to change seed data before a call.
' CalvaZaObject creates a class by name from the same assembly as a known type, so callers hold an
' Object and invoke its members late-bound.
Imports System.Data.SqlClient

''' <summary>
''' Jobs that read and write the databases through SqlClient and the SQL Server stand-in.
''' </summary>
Module OrderDataTests

    Friend Function Scalar(ByVal strDatabase As String, ByVal strSQL As String) As Object
        ' A connection is opened and disposed on every call, so no connection state is shared
        ' between queries.
        Using cnn As New SqlConnection("Data Source=(local);Initial Catalog=" & strDatabase & ";UID=sa;PWD=")
            cnn.Open()
            Return New SqlCommand(strSQL, cnn).ExecuteScalar()
        End Using
    End Function

    ''' <summary>019's Friend classes (clsAddOrder, clsUpdateOrder), bound late as the forms' callers would.</summary>
    Friend Function CalvaZaObject(ByVal strClass As String) As Object
        ' An unknown class name makes Assembly.GetType return Nothing, which
        ' Activator.CreateInstance rejects with an exception.
        Return Activator.CreateInstance(GetType(CalvaZa.clsFulfillOrder).Assembly.GetType("CalvaZa." & strClass))
    End Function

    Public Sub TestAddOrderStoresTheOrderAndItsLineItems()
        Dim objAddOrder As Object = CalvaZaObject("clsAddOrder")
        Dim lngOrderID As Integer = objAddOrder.AddNewOrder("(local)", "sa", "", 1000002, Now, Date.FromOADate(1), True, 1, 1, 11, False)
        IsTrue(lngOrderID > 2000, "order ID " & lngOrderID)
        ' AddLineItem returns the line amount: quantity 2 at unit price 12.5 gives 25.
        AreEqual(25D, objAddOrder.AddLineItem("(local)", "sa", "", lngOrderID, 1, 2, "AMPL-0001", 0, 12.5D, 0, 0, 0))
        AreEqual(1000002, Scalar("IXVERA_Cust", "SELECT CustID FROM Orders WHERE OrderID = " & lngOrderID))
        AreEqual("AMPL-0001", Scalar("IXVERA_Cust", "SELECT SKU FROM LineItems WHERE StatusID = 11 AND OrderID = " & lngOrderID))
        ' Under a culture that writes dates day first and decimals with a comma.
        Dim objCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' The Finally block puts back the thread's original culture, so later tests run under it
        ' even when a call here throws.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            lngOrderID = objAddOrder.AddNewOrder("(local)", "sa", "", 1000002, #12/3/2026 10:00:00 AM#, #12/10/2026#, True, 1, 1, 11, False)
            AreEqual(12.5D, objAddOrder.AddLineItem("(local)", "sa", "", lngOrderID, 1, 1, "AMPL-0001", 0, 12.5D, 0, 0, 0))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = objCulture
        End Try
        ' The values are read back after the culture is restored, and the order date, required
        ' ship date and unit price must equal what was passed, so the day-first, comma-decimal
        ' formats did not change what was stored.
        AreEqual(#12/3/2026 10:00:00 AM#, Scalar("IXVERA_Cust", "SELECT OrderDate FROM Orders WHERE OrderID = " & lngOrderID))
        AreEqual(#12/10/2026#, Scalar("IXVERA_Cust", "SELECT RequiredShipDate FROM Orders WHERE OrderID = " & lngOrderID))
        AreEqual(12.5D, Scalar("IXVERA_Cust", "SELECT UnitPrice FROM LineItems WHERE OrderID = " & lngOrderID))
    End Sub

    Public Sub TestCheckStockReadsTheDistributorsDatabase()
        Dim strResult As String = New GarveVan.clsGarveVan().CheckStock("(local)", "AlphaDist", "sa", "", "DVDP-0005", True)
        IsTrue(strResult.Contains("<QuantityInStock>50</QuantityInStock>"), strResult)
        ' A description with an ampersand stays well-formed XML.
        Scalar("AlphaDist", "UPDATE Products SET Description = 'Tape & CD' WHERE SKU = 'DVDP-0005'")
        strResult = New GarveVan.clsGarveVan().CheckStock("(local)", "AlphaDist", "sa", "", "DVDP-0005", True)
        AreEqual("Tape & CD", New System.Xml.XPath.XPathDocument(New IO.StringReader(strResult)).CreateNavigator().SelectSingleNode("//Description").Value)
        strResult = New GarveVan.clsGarveVan().CheckStock("(local)", "BetaDist", "sa", "", "NONE-0000", False)
        ' An unknown SKU with False as the last argument yields a plain error string rather than
        ' XML.
        AreEqual("Error: BetaDist doesn't recognize SKU NONE-0000", strResult)
    End Sub

End Module
