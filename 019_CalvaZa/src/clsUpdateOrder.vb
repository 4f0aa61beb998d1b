Imports System.Data.SqlClient

Friend Class clsUpdateOrder

    ''' <summary>
    ''' Negative results are failure codes. On success this returns the number of Orders rows
    ''' updated plus one, so one matching order gives 2.
    ''' </summary>
    Public Function UpdateOrderStatus(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, _
                                      ByVal lngOrderID As Integer, ByVal bytStatus As Byte, ByVal strStatusMsg As String, _
                                      ByVal lngTransactID As Integer) As Short

        Dim adoCn As New SqlConnection, adoTx As SqlTransaction = Nothing, adoCmd As SqlCommand
        Dim lngRecords As Integer, strUpdateOrder As String, strConnect As String, strUpdateLineItems As String

        ' Failures do not throw here. Each step is checked through Err.Number instead.
        On Error Resume Next

        'Verify the strStatusMsg contains the correct OrderID
        If CInt(Val(strStatusMsg)) <> lngOrderID Then Return -4

        ' Drops the leading ID up to the first space. With no space, InStr gives 0 and the whole
        ' message is kept.
        strStatusMsg = Mid$(strStatusMsg, InStr(strStatusMsg, " ") + 1)

        strConnect = "Data Source=" & strServer & ";Initial Catalog=IXVERA_Cust;UID=" & strUser & ";PWD=" & strPwd

        ' A transaction ID of 0 leaves CCTransactionID unchanged.
        If lngTransactID = 0 Then
            strUpdateOrder = "UPDATE Orders SET StatusID = " & bytStatus & ", LastStatusMessage = @StatusMsg" & _
                             ", LastStatusUpdate = '" & Now & "' WHERE OrderID = " & lngOrderID
        Else
            strUpdateOrder = "UPDATE Orders SET StatusID = " & bytStatus & ", LastStatusMessage = @StatusMsg" & _
                             ", LastStatusUpdate = '" & Now & "', CCTransactionID = " & lngTransactID & _
                             " WHERE OrderID = " & lngOrderID
        End If
        strUpdateLineItems = "UPDATE LineItems SET StatusID = " & bytStatus & " WHERE OrderID = " & lngOrderID

        'Open the connection and Command objects
        With adoCn
            .ConnectionString = strConnect
            .Open()
            If Err.Number Then Return -1            '***Recoverable error - "Problem updating the database.  Please pick a different Credit Card to use."
            ' Both UPDATEs share this transaction, so Orders and LineItems change together or not
            ' at all.
            adoTx = adoCn.BeginTransaction()
            adoCmd = adoCn.CreateCommand
        End With

        'First try to update the Order table
        With adoCmd
            .CommandType = CommandType.Text
            .Transaction = adoTx
            .CommandText = strUpdateOrder
            .Parameters.Add("@StatusMsg", SqlDbType.VarChar).Value = strStatusMsg
            lngRecords = .ExecuteNonQuery
        End With

        ' Zero rows means no order with this ID. The transaction is rolled back and -2 is
        ' returned.
        If Err.Number Or lngRecords = 0 Then
            UpdateOrderStatus = -2
            adoTx.Rollback()
            adoCn.Close()

        Else
            'Now try to update the LineItem table - Note if this fails we still need to roll back the update to the Orders table
            With adoCmd
                .CommandText = strUpdateLineItems
                .ExecuteNonQuery()
            End With

            ' lngRecords still holds the Orders count, so an order with no line items still
            ' commits.
            If Err.Number Or lngRecords = 0 Then
                UpdateOrderStatus = -3
                adoTx.Rollback()
                adoCn.Close()
            Else
                'Everything is in order so commit the transaction and clean up
                adoTx.Commit()
                adoCn.Close()
                UpdateOrderStatus = lngRecords + 1
            End If
            adoCn = Nothing

        End If

    End Function

    'NOTE:  This function does NOT implement Transaction processing since it's a single table update with no dependencies
    Public Function DeleteLineItem(ByVal strServer As String, ByVal strUser As String, ByVal strPwd As String, _
                                      ByVal lngOrderID As Integer, ByVal bytItemID As Byte) As Short

        Dim adoCn As New SqlConnection, adoCmd As SqlCommand
        Dim lngRecords As Integer, strUpdateLineItems As String, strConnect As String

        ' Failures do not throw here. Each step is checked through Err.Number instead.
        On Error Resume Next

        strConnect = "Data Source=" & strServer & ";Initial Catalog=IXVERA_Cust;UID=" & strUser & ";PWD=" & strPwd

        'Setting the "Deleted" flag equal to "True" effectively deletes the item
        strUpdateLineItems = "UPDATE LineItems SET Deleted = 1 WHERE OrderID = " & lngOrderID
        ' An ItemID of 0 flags every line item of the order as deleted.
        If bytItemID > 0 Then
            strUpdateLineItems = strUpdateLineItems & " AND ItemID = " & bytItemID
        End If

        'Open the connection and Command objects
        With adoCn
            .ConnectionString = strConnect
            .Open()
            If Err.Number Then
                DeleteLineItem = -1 '***Recoverable error - "Problem updating the database.  Please try again."
                Exit Function
            End If
        End With

        adoCmd = adoCn.CreateCommand

        'Update the LineItem table
        With adoCmd
            .CommandType = CommandType.Text
            .CommandText = strUpdateLineItems
            lngRecords = .ExecuteNonQuery
        End With

        If Err.Number Then
            DeleteLineItem = -2
        Else
            ' Returns 0 when no row matched.
            DeleteLineItem = lngRecords
        End If

        adoCn.Close()
        adoCn = Nothing

    End Function


End Class
