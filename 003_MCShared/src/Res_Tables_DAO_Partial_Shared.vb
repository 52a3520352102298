' Restaurant table state is tracked through the document column of Res_TableMoves: 0 marks ordered
' items, a negated sales document serial marks items under collection, and the positive serial
' marks collected items. The status query derives each active table's state from these counts. The
' two transactional updates move a table's items from 0 to the negated serial and then to the
' positive serial. The last function reads that negated serial back as a positive number.
Imports System.Data.SqlClient
Partial Public Class Res_Tables_DAO


    ''' <summary>
    ''' Passing 0 for _Outlet or _TableID drops that filter. For example, outlet 3 and table 0 gives
    ''' "where t.status=1 and t.outlet=3".
    ''' </summary>
    Public Shared Function GetAllActiveTablesOperationStatus_NoExceptionHandling(ByVal _Outlet As Integer, ByVal _TableID As Integer) As DataTable
        Dim res As DataTable = Nothing

        Using cn As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(EnumHardCoded_Databases.MC_Live))
            Try
                ' The two subqueries count each table's pending rows (document=0) and
                ' under-collection rows (document<0). The opstatus loop below reads these counts
                ' by alias.
                Using cmd As New SqlClient.SqlDataAdapter("select t.serial,t.name,t.outlet,t.section,(select COUNT(*) from Res_TableMoves tm where tm.document=0 and tm.restable=t.serial) as OrderedItems,(select COUNT(*) from Res_TableMoves tm where tm.document<0 and tm.restable=t.serial) as UnderCollectionItems " & _
                                                          " from Res_Tables t" & _
                                                          " where t.status=1" & IIf(_Outlet = 0, "", " and t.outlet=" & _Outlet) & IIf(_TableID = 0, "", " and t.serial=" & _TableID), cn)
                    Dim dt As New DataTable("d")
                    cmd.Fill(dt)
                    With dt.Columns
                        .Add("opstatus", GetType(Integer))
                    End With
                    For Each drow As DataRow In dt.Rows
                        ' Any under-collection rows make the table CashPending, even if pending
                        ' orders also exist. For example, counts 2 and 1 fall to the Else branch.
                        If drow("ordereditems") = 0 And drow("undercollectionitems") = 0 Then
                            drow("opstatus") = SystemEnums.EnumRestaurantTableOperationStatus.Available
                        ElseIf drow("ordereditems") <> 0 AndAlso drow("undercollectionitems") = 0 Then
                            drow("opstatus") = SystemEnums.EnumRestaurantTableOperationStatus.Working
                        Else
                            drow("opstatus") = SystemEnums.EnumRestaurantTableOperationStatus.CashPending
                        End If
                    Next
                    res = dt
                    ' Only the default view is sorted by name; the rows in res keep the query's
                    ' order.
                    dt.DefaultView.Sort = "name"
                End Using
            Catch ex As Exception
                SoftexDAO.LogError(ex, " :: @Res_Tables_DAO.GetAllActiveTablesOperationStatus_NoExceptionHandling")
                ' The error is logged, then rethrown, so callers still receive the exception.
                Throw
            End Try
        End Using
        Return res
    End Function

    ''' <summary>
    ''' The connection and transaction come from _DBTrans, so it must be open and the caller commits
    ''' or rolls back.
    ''' </summary>
    Public Shared Sub UpdateAllTableItemsFromPendingToUnderCollection_NoExceptionHandling(ByVal _TableID As Integer, ByVal _SalesDocSerial As Integer, ByVal _DBTrans As SqlClient.SqlTransaction,
                                                                                          ByVal _OrdersItemsCountToValidate As Integer)
        Using cmd As New SqlClient.SqlCommand("update Res_TableMoves set document=@docserial where document=0 and restable=@tableid", _DBTrans.Connection)
            cmd.Transaction = _DBTrans
            With cmd.Parameters
                ' The sign marks the under-collection state; sales document 57 is stored as -57.
                .AddWithValue("@docserial", _SalesDocSerial * -1)
                .AddWithValue("@tableid", _TableID)
            End With
            ' ExecuteNonQuery returns the rows changed. Any difference from the expected item
            ' count throws inside the caller's transaction.
            If _OrdersItemsCountToValidate <> cmd.ExecuteNonQuery Then
                Throw New Exception("Bad System Data at Res_Tables_Dao Partial.UpdateAllTableItemsFromPendingToUnderCollection_NoExceptionHandling , No. of items within Orders are not Correct, Order Details Changed")
            End If
        End Using
    End Sub

    Public Shared Sub CollectPaymentAndClearTable(ByVal _TableID As Integer, ByVal _SalesDocSerial As Integer, ByVal _DBTrans As SqlClient.SqlTransaction)
        ' Only rows carrying the negated serial move. Document -57 becomes 57, and the number of
        ' rows changed is not checked.
        Using cmd As New SqlClient.SqlCommand("update Res_TableMoves set document=@docserial where document=@CurrentDocSerial and restable=@tableid", _DBTrans.Connection)
            cmd.Transaction = _DBTrans
            With cmd.Parameters
                .AddWithValue("@docserial", _SalesDocSerial)
                .AddWithValue("@CurrentDocSerial", _SalesDocSerial * -1)
                .AddWithValue("@tableid", _TableID)
            End With
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function GetTableUnderCollectionDocSerial_NoException(ByVal _TableID As Integer) As Integer
        Dim docserial As Integer = 0
        Using cn As New Data.SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(EnumHardCoded_Databases.MC_Live))
            Try
                ' Ascending order puts the most negative document first, which is the largest
                ' serial under collection.
                Using cm As New Data.SqlClient.SqlCommand("select top 1 document from Res_TableMoves where document<0 and restable=@TableID order by document", cn)
                    cm.Parameters.AddWithValue("@tableid", _TableID)
                    cn.Open()
                    docserial = cm.ExecuteScalar * -1
                    cn.Close()
                End Using
            Catch ex As Exception
                SoftexDAO.LogError(ex, " :: @Res_Tables_DAO.GetTableUnderCollectionDocSerial_NoException Partial File")
                ' On any error the function returns 0 instead of throwing.
                docserial = Nothing
            End Try
        End Using
        Return docserial
    End Function

End Class
