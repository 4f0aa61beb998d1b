' Changes order state in the customer database. UpdateOrderStatus sets a new status on an order
' and on all of its line items inside one transaction. DeleteLineItem flags either one item or
' every item of an order as deleted. Each call builds, opens and closes its own connection from
' the server and login it is given, and reports row counts or negative codes.
Option Strict On
Imports System.Data.SqlClient


Friend Class clsUpdateOrder

    ''' <summary>Updates OrderStatus and LastStatusMessage fields for an order</summary>
    ''' <param name="strServer">Server name</param>
    ''' <param name="strUser">SQL Login</param>
    ''' <param name="strPwd">SQL Login Password</param>
    ''' <param name="lngOrderID">ID of order to update</param>
    ''' <param name="bytStatus">New Status</param>
    ''' <param name="strStatusMsg">New Status Message</param>
    ''' <returns>Rows updated + 1 if Success, -1 if connection error, -2 if order error, -3 if line item error, -4 if OrderID.Detail mismatch</returns>
    Public Function UpdateOrderStatus(ByVal strServer As String, ByVal strUser As String, _
                                      ByVal strPwd As String, ByVal lngOrderID As Integer, _
                                      ByVal bytStatus As Byte, ByVal strStatusMsg As String, _
                                      ByVal lngTransactID As Integer) As Short


        Dim cnnUpdate As New SqlConnection
        Dim intRows As Integer
        Dim strSQL As String
        Dim strDetailSQL As String
        Dim strConn As String
        Dim trnUpdate As SqlTransaction = Nothing

        ' Failures do not throw here. Each step is checked through Err.Number instead.
        On Error Resume Next

        ' strStatusMsg must start with the order ID followed by a space. Val reads that leading
        ' number, so "1234 Shipped" passes for order 1234 and is then cut to "Shipped". A mismatch
        ' returns -4 before any connection is made.
        If CInt(Val(strStatusMsg)) <> lngOrderID Then Return -4
        ' With no space in the message, InStr gives 0 and the whole message is kept.
        strStatusMsg = Mid(strStatusMsg, InStr(strStatusMsg, " ") + 1)

        strConn = "Data Source=" & strServer & ";Initial Catalog=IXVERA_Cust;UID=" & _
                        strUser & ";PWD=" & strPwd

        'Create SQL
        If lngTransactID = 0 Then
            ' LastStatusUpdate receives this machine's local Now as quoted text, not the database
            ' clock.
            strSQL = "UPDATE Orders SET StatusID = " & bytStatus & ", " & _
                "LastStatusMessage = @StatusMsg, " & _
                "LastStatusUpdate = '" & Now & "' WHERE OrderID = " & lngOrderID
        Else
            strSQL = "UPDATE Orders SET StatusID = " & bytStatus & ", " & _
                "LastStatusMessage = @StatusMsg, " & _
                "LastStatusUpdate = '" & Now & "', CCTransactionID = " & lngTransactID & _
                " WHERE OrderID = " & lngOrderID
        End If

        strDetailSQL = "UPDATE LineItems SET StatusID = " & bytStatus & " WHERE OrderID = " & lngOrderID

        With cnnUpdate
            .ConnectionString = strConn
            .Open()
        End With

        If Err.Number = 0 Then
            'Update Order
            trnUpdate = cnnUpdate.BeginTransaction
            Dim cmdUpdate As SqlCommand = cnnUpdate.CreateCommand

            With cmdUpdate
                .CommandType = CommandType.Text
                .Transaction = trnUpdate
                .CommandText = strSQL
                .Parameters.AddWithValue("@StatusMsg", If(strStatusMsg, ""))
                intRows = .ExecuteNonQuery
            End With

            ' An order ID that matches no row counts as a failure: the transaction is rolled back
            ' and -2 is returned.
            If Err.Number <> 0 Or intRows = 0 Then
                UpdateOrderStatus = -2          'Error: updating Order details
                trnUpdate.Rollback()
                cnnUpdate.Close()
                Exit Function
            End If

            'Update Order LineItems
            With cmdUpdate
                .CommandText = strDetailSQL
                ' The line-item row count is discarded, so the check below tests Err and the
                ' earlier order count. An order with no line items still commits.
                .ExecuteNonQuery()
            End With

            If Err.Number <> 0 Or intRows = 0 Then
                UpdateOrderStatus = -3          'Error: updating Lineitems
                trnUpdate.Rollback()
                cnnUpdate.Close()
                Exit Function
            End If

            'Wrap it up
            trnUpdate.Commit()
            ' Returns the order rows updated plus one, so a single updated order gives 2.
            UpdateOrderStatus = CShort(intRows + 1)
            cnnUpdate.Close()
            cnnUpdate = Nothing

        Else
            UpdateOrderStatus = -1          'Error: connecting to database
        End If

    End Function

    ''' <summary>Removes a lineitem or order from the database</summary>
    ''' <param name="strServer">Server name</param>
    ''' <param name="strUser">SQL Login</param>
    ''' <param name="strPwd">SQL Login Password</param>
    ''' <param name="lngOrderID">ID of order to affect</param>
    ''' <param name="bytItemID">ID of line item to remove, 0 for all line items of the order</param>
    ''' <returns>Rows updated if Success, -1 if connection error, -2 if update error</returns>
    Public Function DeleteLineItem(ByVal strServer As String, ByVal strUser As String, _
                                      ByVal strPwd As String, ByVal lngOrderID As Integer, _
                                      ByVal bytItemID As Byte) As Short

        Dim cnn As New SqlClient.SqlConnection

        On Error Resume Next

        Dim cmd As SqlClient.SqlCommand
        Dim strConnect As String, strSql As String
        Dim intRows As Integer

        strConnect = "Data Source=" & strServer & ";Initial Catalog=IXVERA_Cust;UID=" & _
                    strUser & ";PWD=" & strPwd
        ' Rows are only flagged with Deleted = 1, never removed. An item ID of 0 drops the ItemID
        ' filter, so every item of the order is flagged; order 50 with item 3 adds " AND ItemID =
        ' 3".
        strSql = "UPDATE LineItems SET Deleted = 1 WHERE OrderID = " & lngOrderID
        If bytItemID > 0 Then strSql &= " AND ItemID = " & bytItemID

        'open the database and create the command object
        With cnn
            .ConnectionString = strConnect
            .Open()
        End With
        ' Under On Error Resume Next, a failed Open shows up only as Err.Number here, and the
        ' method returns -1 without creating a command.
        If Err.Number = 0 Then
            cmd = cnn.CreateCommand
        Else
            DeleteLineItem = -1         'SQL Connection Error
            Exit Function
        End If

        With cmd
            .CommandType = CommandType.Text
            .CommandText = strSql
            intRows = .ExecuteNonQuery
        End With
        If Err.Number <> 0 Then
            DeleteLineItem = -2         'SQL Execute Error
        Else
            ' Zero means no row matched the filter, not that an error occurred.
            DeleteLineItem = CShort(intRows)        'Rows Updated
        End If

        cnn.Close()
        cnn = Nothing

    End Function

End Class
