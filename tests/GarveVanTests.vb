Module GarveVanTests

    Public Sub TestPlaceOrderRejectsAnOrderThatDoesNotParse()
        Dim strResult As String = New GarveVan.clsGarveVan().PlaceOrder("(local)", "GarveVan", "sa", "", "<PurchaseOrder>", True)
        IsTrue(strResult.StartsWith("Error: Parse error '"), strResult)
    End Sub

End Module
