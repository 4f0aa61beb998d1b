' Exposes a COM-creatable class that answers stock and order requests against a SQL Server
' products database, returning either XML or semicolon-separated text as chosen by blnXML.
' CheckStock reads one Products row by SKU, formats its columns by ordinal position, and looks up
' allowance and discount names in AllowancesDiscounts. PlaceOrder parses a purchase-order document
' with MSXML and decrements stock for each line inside one transaction. It then commits or rolls
' back depending on whether every line was filled or partial shipment is allowed, and annotates
' the document or builds a text summary. Both open connections through BuildConnectionString and
' report failures as returned strings, relying on On Error Resume Next rather than exceptions.
Imports System.Data.SqlClient
Imports System.Xml
Imports MSXML2

''' <summary>
''' COM-facing contract; connection details are passed on every call, so the class holds no state
''' between calls.
''' </summary>
Public Interface _clsGarveVan
    Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As String
    Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As String
End Interface


''' <summary>
''' The ProgId is the name COM clients use to create this class.
''' </summary>
<System.Runtime.InteropServices.ProgId("clsGarveVan_NET.clsGarveVan")> _
Public Class clsGarveVan
    Implements _clsGarveVan

''' <summary>
''' Columns 0 to 12 of the first matching row are read by ordinal, so the Products column order must
''' match the positions the formatting below assumes.
''' </summary>
Public Function CheckStock(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strSKU As String, ByVal blnXML As Boolean) As String Implements _clsGarveVan.CheckStock

    Dim oCon As New SqlConnection
    Dim sConnection As String, sSQL As String, strXMLresponse As String, oCmd As SqlCommand, rs As SqlDataReader
    Dim cntrItem As Short, strFields() As String
    Dim vItems() As Object

    ' Thirteen slots, indexes 0 to 12, one per column read from the row.
    vItems = New Object(12) {}
    strFields = New String(12) {}

    ' Failing statements are skipped rather than thrown; Err.Number is checked after Open and
    ' again at CleanUp to turn any error into an "ERROR:" result.
    On Error Resume Next

    sConnection = BuildConnectionString(strServer, strDatabase, strUser, strPassword)
    oCon.ConnectionString = sConnection
    oCon.Open()

    If Err.Number = 0 Then
    
        sSQL = "SELECT * FROM Products WHERE SKU = @SKU"
        oCmd = oCon.CreateCommand
        With oCmd
            .CommandType = CommandType.Text
            .CommandText = sSQL
            ' If() substitutes an empty string for a Nothing SKU, so the parameter always has a
            ' value.
            .Parameters.AddWithValue("@SKU", If(strSKU, ""))
            rs = .ExecuteReader
        End With

        With rs
            If .Read() Then
                ' GetValues fills vItems in column order; GetName records the matching column
                ' names, which become the XML element names.
                .GetValues(vItems)
                For cntrItem = 0 To 12
                    strFields(cntrItem) = .GetName(cntrItem)
                Next
                ' The reader is closed before oCmd is reused for ExecuteScalar lookups, because a
                ' connection allows only one open reader by default.
                .Close()
            Else
                CheckStock = "Error: " & strDatabase & " doesn't recognize SKU " & strSKU
                GoTo CleanUp
            End If
        End With

        If blnXML Then
            
            'Testing: need response in XML.
        
            strXMLresponse = "<" & strDatabase & "Inventory>" & vbCrLf
            ' SecurityElement.Escape replaces &, <, > and quotes, so text columns cannot break the
            ' XML markup.
            For cntrItem = 0 To 4
                strXMLresponse &= "   <" & strFields(cntrItem) & ">" & System.Security.SecurityElement.Escape(vItems(cntrItem).ToString) & "</" & strFields(cntrItem) & ">" & vbCrLf
            Next
            
            ' Columns 5 and 6 are shown as dollars (1234.5 becomes "$1,234.50") and column 7 gets
            ' " lbs"; a DBNull value jumps to NextCntr, leaving the element empty but still
            ' closed.
            For cntrItem = 5 To 7
                strXMLresponse &= "   <" & strFields(cntrItem) & ">"
                If IsDBNull(vItems(cntrItem)) Then GoTo NextCntr
                If cntrItem = 7 Then 'ship weight has to be appended to "lbs"
                    strXMLresponse &= vItems(cntrItem).ToString & " lbs"
                Else
                    strXMLresponse &= Format(CDec(vItems(cntrItem)), "$#,##0.00")
                End If
NextCntr:       strXMLresponse &= "</" & strFields(cntrItem) & ">" & vbCrLf
            Next
            
            ' Columns 9–12 form two ID/value pairs, 9 with 10 and 11 with 12. Each pair's elements
            ' are filled only when its ID is above zero and are otherwise written empty; a
            ' discount of 0.125 formats as "12.5%".
            For cntrItem = 9 To 12
                strXMLresponse &= "   <" & strFields(cntrItem) & ">"
                If CDec(vItems(9)) > 0 Then
                    If cntrItem = 9 Then
                        strXMLresponse &= vItems(9).ToString
                    ElseIf cntrItem = 10 Then
                        strXMLresponse &= Format(CDec(vItems(10)), "$#,##0.00")
                    End If
                End If
                If CByte(vItems(11)) > 0 Then
                    If cntrItem = 11 Then
                        strXMLresponse &= vItems(11).ToString
                    ElseIf cntrItem = 12 Then
                        strXMLresponse &= Format(CSng(vItems(12)), "#0.0%")
                    End If
                End If
                strXMLresponse &= "</" & strFields(cntrItem) & ">" & vbCrLf
                ' After the value element of each pair (10 or 12), an extra type element is
                ' written, holding the name looked up with that pair's ID at cntrItem - 1.
                If (cntrItem = 10 Or cntrItem = 12) Then
                    If cntrItem = 10 Then
                        strXMLresponse &= "   <AllowanceType>"
                    Else
                        strXMLresponse &= "   <DiscountType>"
                    End If
                    If (CByte(vItems(9)) > 0 And cntrItem = 10) Or (CByte(vItems(11)) > 0 And cntrItem = 12) Then
                        ' ExecuteScalar returns the first column of the first row, here the
                        ' allowance or discount name.
                        sSQL = "SELECT AllowanceDiscount FROM AllowancesDiscounts WHERE AllowDiscID = " & vItems(cntrItem - 1).ToString
                        With oCmd
                            .CommandText = sSQL
                            strXMLresponse &= CStr(.ExecuteScalar)
                        End With
                    End If
                    If cntrItem = 10 Then
                        strXMLresponse &= "</AllowanceType>"
                    Else
                        strXMLresponse &= "</DiscountType>"
                    End If
                    strXMLresponse &= vbCrLf
                End If
            Next
            
            ' Column 8 is written last, under its column name with "InStock" appended.
            cntrItem = 8
            strXMLresponse &= "   <" & strFields(cntrItem) & "InStock>" & vItems(cntrItem).ToString & "</" & strFields(cntrItem) & "InStock>" & vbCrLf
            
            ' Now is rendered with the current culture's date and time format.
            strXMLresponse &= "   <DateTime>" & Now & "</DateTime>" & vbCrLf
            
            strXMLresponse &= "</" & strDatabase & "Inventory>" & vbCrLf
            CheckStock = strXMLresponse
            GoTo CleanUp

        Else
        
            ' Text form: key=value segments joined by semicolons, prefixed by the database name
            ' and SKU; MSRP is added only when column 5 is not null.
            CheckStock = strDatabase & " CheckStock for SKU=" & strSKU & ";Category=" & vItems(1).ToString & ";Brand=" & vItems(2).ToString & ";Model=" & vItems(3).ToString & ";Description=" & vItems(4).ToString & ";"
            If Not IsDBNull(vItems(5)) Then CheckStock = CheckStock & "MSRP=" & Format$(CDec(vItems(5)), "$#,##0.00") & ";"
            CheckStock = CheckStock & "NetPrice=" & Format$(CDec(vItems(6)), "$#,##0.00") & ";ShipWeight=" & vItems(7).ToString & " lbs"
            ' The allowance and discount segments appear only when their ID is above zero, each
            ' with the looked-up name and its formatted amount or percent.
            If CByte(vItems(9)) > 0 Then
                sSQL = "SELECT AllowanceDiscount FROM AllowancesDiscounts WHERE AllowDiscID = " & vItems(9).ToString
                With oCmd
                    .CommandText = sSQL
                    CheckStock = CheckStock & ";AllowanceFor=" & CStr(.ExecuteScalar) & ";Amount=" & Format$(CDec(vItems(10)), "$#,##0.00")
                End With
            End If
            If CByte(vItems(11)) > 0 Then
                sSQL = "SELECT AllowanceDiscount FROM AllowancesDiscounts WHERE AllowDiscID = " & vItems(11).ToString
                With oCmd
                    .CommandText = sSQL
                    CheckStock = CheckStock & ";DiscountFor=" & CStr(.ExecuteScalar) & ";Percent=" & Format$(CSng(vItems(12)), "#0.0%")
                End With
            End If
            CheckStock = CheckStock & ";InStock=" & vItems(8).ToString

        End If

    Else
        ' Reached only when the connection failed to open.
        CheckStock = "ERROR: " & Err.Description
    End If

' Reached by falling through from the text path and by GoTo from the other paths; any error still
' pending replaces the result with "ERROR:" and the description.
CleanUp:
    If Err.Number <> 0 Then CheckStock = "ERROR: " & Err.Description
    rs.Close()
    oCon.Close()

End Function

''' <summary>
''' Expects single PurchID, OrderDate and PartialShipOK elements, plus SKU and Quantity elements in
''' matching order: order line i pairs the i-th SKU with the i-th Quantity.
''' </summary>
Public Function PlaceOrder(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String, ByVal strXML As String, ByVal blnXML As Boolean) As String Implements _clsGarveVan.PlaceOrder

    Dim oCon As New SqlConnection, oDoc As New MSXML2.DOMDocument40
    Dim sConnection As String, sSQL As String, custPurchOrder As String, custOrderDate As String, vOrder(,) As String, nLines As Integer, cntrLine As Integer
    Dim oCmd As SqlCommand, Response As String, rsQty As Short, oTrans As SqlTransaction
    Dim allItemsFilled As Boolean, custLineNo As String, custInvoice As String, custPartialShipOK As String
    Dim arrOut As MSXML2.IXMLDOMNodeList, oNode As MSXML2.IXMLDOMNode, oNode2 As MSXML2.IXMLDOMNode, oResult As MSXML2.IXMLDOMNode

    ' Column 0 of each row holds the SKU text and column 1 the quantity text, which is set to "0"
    ' when a line cannot be filled; ReDim later resizes it to the SKU count.
    vOrder = New String(10, 2) {}

    On Error Resume Next

    ' The first parse checks the whole input, including any CustomerInvoice part, before a
    ' connection is opened.
    With oDoc
        .loadXML(strXML)
        If .parseError.errorCode <> 0 Then
            PlaceOrder = "Error: Parse error '" & .parseError.reason & "' in order document"
            GoTo CleanUp
        End If
    End With

    sConnection = BuildConnectionString(strServer, strDatabase, strUser, strPassword)
    oCon.ConnectionString = sConnection
    oCon.Open()
    If Err.Number <> 0 Then
        PlaceOrder = "Error: Can't connect to " & strServer & " database."
        GoTo CleanUp
    End If
    ' Every stock update runs in this transaction, so a rolled-back order leaves Products
    ' unchanged.
    oTrans = oCon.BeginTransaction()
    
    'Test for received Invoice as well as order
    If InStr(strXML, "<CustomerInvoice>") > 0 Then
        ' custInvoice keeps everything from the CustomerInvoice opening tag through its closing
        ' tag; +17 reaches the final ">" of the 18-character closing tag. strXML is then cut
        ' before the invoice and closed with a PurchaseOrder end tag, so it can be reparsed
        ' without it.
        custInvoice = "   " & Mid(strXML, InStr(strXML, "<CustomerInvoice>"))
        custInvoice = Left(custInvoice, InStr(custInvoice, "</CustomerInvoice>") + 17)
        strXML = Trim(Left(strXML, InStr(strXML, "<CustomerInvoice>") - 1))
        strXML = strXML & "</PurchaseOrder>"
    End If
    With oDoc
        ' The document is reparsed only when an invoice part was removed.
        If Len(custInvoice) > 0 Then
            .loadXML(strXML)
            If .parseError.errorCode <> 0 Then
                PlaceOrder = "Error: Parse error '" & .parseError.reason & "' in order document"
                GoTo CleanUp
            End If
        End If

        arrOut = .getElementsByTagName("PurchID")
        oNode = arrOut.item(0)
        custPurchOrder = oNode.text
        arrOut = .getElementsByTagName("OrderDate")
        oNode = arrOut.item(0)
        custOrderDate = oNode.text
        ' Only the text before the first space is kept, dropping anything such as a time part.
        If InStr(custOrderDate, " ") > 0 Then
            custOrderDate = Left(custOrderDate, InStr(custOrderDate, " ") - 1)
        End If
        arrOut = .getElementsByTagName("PartialShipOK")
        oNode = arrOut.item(0)
        custPartialShipOK = oNode.text
        arrOut = .getElementsByTagName("SKU")
        ' nLines is the last index, so with no SKU elements it is -1 and the line loops run zero
        ' times.
        nLines = arrOut.length - 1
        ReDim vOrder(nLines, 2)
        For cntrLine = 0 To nLines
            oNode = arrOut.item(cntrLine)
            vOrder(cntrLine, 0) = oNode.text
        Next
        arrOut = .getElementsByTagName("Quantity")
        For cntrLine = 0 To nLines
            oNode = arrOut.item(cntrLine)
            vOrder(cntrLine, 1) = oNode.text
        Next
    End With

    'Retrieve from Products the Quantity for each SKU and update if available
    allItemsFilled = True
    ' For each line the stock is read and an unknown SKU aborts the order. With stock 5, ordering
    ' 3 leaves 2; ordering 7 changes nothing, sets the line's quantity to "0" and clears
    ' allItemsFilled.
    For cntrLine = 0 To nLines
        'Retrieve Quantity fromn Products
        sSQL = "SELECT Quantity FROM Products WHERE SKU=@SKU"
        ' A new command for each line keeps parameters from piling up across lines; within a line,
        ' @SKU stays attached and is reused by the UPDATE.
        oCmd = oCon.CreateCommand

        With oCmd
            .Transaction = oTrans
            .CommandType = CommandType.Text
            .CommandText = sSQL
            .Parameters.AddWithValue("@SKU", vOrder(cntrLine, 0))
            ' ExecuteScalar returns Nothing when no row matches, and If() maps that to -1 as the
            ' unknown-SKU marker.
            rsQty = If(.ExecuteScalar(), -1)
            If rsQty = -1 Then
                PlaceOrder = "Error: " & strServer & " has no record of SKU '" & vOrder(cntrLine, 0) & "'"
                GoTo CleanUp
            Else
                Response = Response & "SKU=" & vOrder(cntrLine, 0) & ";"
                If rsQty >= CShort(vOrder(cntrLine, 1)) Then
                    sSQL = "UPDATE Products SET Quantity = Quantity - @Qty WHERE SKU=@SKU"
                    .CommandText = sSQL
                    .Parameters.AddWithValue("@Qty", CShort(vOrder(cntrLine, 1)))
                    .ExecuteNonQuery()
                Else
                    'Quantity ordered is greater than available: modify customer request
                    vOrder(cntrLine, 1) = "0"
                    allItemsFilled = False
                End If
            End If
        End With
        If Err.Number <> 0 Then
            PlaceOrder = "Error: " & Err.Description
            GoTo CleanUp
        End If
    Next

    ' The commit happens only when every line was filled or PartialShipOK is exactly "True". With
    ' partial shipment, the filled lines keep their decrements; otherwise every decrement is
    ' undone.
    If allItemsFilled Or custPartialShipOK = "True" Then oTrans.Commit() Else oTrans.Rollback()
    oCon.Close()

    If blnXML Then
        
        ' The parsed document is edited in place. Each Item's child at position 1 receives the
        ' shipped quantity (its old text is saved as custLineNo) and the child at position 8 a
        ' status code, so these fixed child positions must hold.
        arrOut = oDoc.getElementsByTagName("Item")
        For cntrLine = 0 To arrOut.length - 1
            
            oNode = arrOut.item(cntrLine)
            oNode2 = oNode.childNodes.item(1)
            custLineNo = oNode2.text
            oNode2.text = vOrder(cntrLine, 1)

            oNode2 = oNode.childNodes.item(8)
            ' All lines filled gives 59 on every Item. In a partial shipment, an unfilled line
            ' gets 51 and a filled line falls to 88, as does every line of a canceled order.
            If allItemsFilled Then
                oNode2.text = "59"
            ElseIf vOrder(cntrLine, 1) = "0" And custPartialShipOK = "True" Then
                oNode2.text = "51"
            Else
                oNode2.text = "88"
            End If
            ' Backordered carries the original line number only for unfilled lines in a partial
            ' shipment; otherwise it is "0".
            oResult = oDoc.createElement("Backordered")
            If allItemsFilled = True Then
                oResult.text = "0"
            ElseIf custPartialShipOK = "True" And vOrder(cntrLine, 1) = "0" Then
                oResult.text = custLineNo
            Else
                oResult.text = "0"
            End If
            oNode.appendChild(oResult)

        Next

        ' The status text pairs each code with its meaning and is appended to the first Header
        ' element.
        oResult = oDoc.createElement("OrderStatus")
        If allItemsFilled Then
            oResult.text = "Shipment Complete (59)"
        ElseIf custPartialShipOK = "True" Then
            oResult.text = "Partial Shipment 1 (51)"
        Else
            oResult.text = "Canceled (88)"
        End If
        arrOut = oDoc.getElementsByTagName("Header")
        oNode = arrOut.item(0)
        oNode.appendChild(oResult)

        ' Both invoice elements are inserted at the start of Header: InvoiceDate first, then
        ' InvoiceID before it, so InvoiceID ends up first.
        If allItemsFilled Or custPartialShipOK = "True" Then
            oResult = oDoc.createElement("InvoiceDate")
            oResult.text = Today
            arrOut = oDoc.getElementsByTagName("Header")
            oNode = arrOut.item(0)
            oNode2 = arrOut.item(0).firstChild
            oNode.insertBefore(oResult, oNode2)
            oResult = oDoc.createElement("InvoiceID")
            Randomize()
            ' Produces a value from 1000000 to 1099999; Randomize seeds Rnd from the system timer.
            oResult.text = 1000000! + Int(100000! * Rnd)
            arrOut = oDoc.getElementsByTagName("Header")
            oNode = arrOut.item(0)
            oNode2 = arrOut.item(0).firstChild
            oNode.insertBefore(oResult, oNode2)
        End If
        
        ' The Replace calls add line breaks and indentation after the inserted elements. Renaming
        ' "PurchaseOrder>" changes both the opening and closing root tags.
        strXML = oDoc.xml
        strXML = Replace(strXML, "</InvoiceID>", "</InvoiceID>" & vbCrLf & Space(6))
        strXML = Replace(strXML, "</InvoiceDate>", "</InvoiceDate>" & vbCrLf & Space(6))
        strXML = Replace(strXML, "</Backordered>", "</Backordered>" & vbCrLf & Space(6))
        strXML = Replace(strXML, "</OrderStatus>", "</OrderStatus>" & vbCrLf & Space(3))
        If (allItemsFilled Or custPartialShipOK = "True") Then strXML = Replace(strXML, "PurchaseOrder>", "Invoice>")
        PlaceOrder = strXML
    
    Else

        ' One Item segment per order line, numbered from 1.
        Response = "OrderID=" & custPurchOrder & ";Date=" & custOrderDate & ";"
        For cntrLine = 0 To nLines
            Response = Response & "Item=" & cntrLine + 1 & ";SKU=" & vOrder(cntrLine, 0)
            If allItemsFilled Then
                Response = Response & ";Shipped=" & vOrder(cntrLine, 1)
            Else
                If custPartialShipOK = "True" And vOrder(cntrLine, 1) = "0" Then
                    Response = Response & ";Backordered=" & vOrder(cntrLine, 1)
                Else
                    Response = Response & ";Shipped=0"
                End If
            End If
        Next
        If allItemsFilled Then
            Response = Response & ";Status=Complete"
        Else
            If custPartialShipOK = "True" Then
                Response = Response & ";Status=PartialShipment"
            Else
                Response = Response & ";Status=Canceled"
            End If
        End If
        PlaceOrder = Response

    End If

' Reached by fall-through and by every error jump. A transaction whose Connection is still set was
' neither committed nor rolled back, so it is rolled back here.
CleanUp:
    If Not oTrans Is Nothing AndAlso Not oTrans.Connection Is Nothing Then oTrans.Rollback()
    oCon.Close()

End Function

''' <summary>
''' SqlConnectionStringBuilder quotes values that contain special characters, and If() turns Nothing
''' arguments into empty strings; the login uses SQL Server user ID and password.
''' </summary>
Private Function BuildConnectionString(ByVal strServer As String, ByVal strDatabase As String, ByVal strUser As String, ByVal strPassword As String) As String
    Dim oBuilder As New SqlConnectionStringBuilder
    oBuilder.DataSource = If(strServer, "")
    oBuilder.InitialCatalog = If(strDatabase, "")
    oBuilder.UserID = If(strUser, "")
    oBuilder.Password = If(strPassword, "")
    Return oBuilder.ConnectionString
End Function

End Class
