' Keeps father/son item relations, where one father unit counts as qty units of its son, and uses
' them to repair an in-memory inventory table. AddNew and AddNew_InTrans replace a father's
' relation with one new row. ProcessInventoryRelations breaks open father units for sons that show
' a negative balance. It finds the father and pack size through the two lookup helpers, and both
' helpers reset the Relations table's DefaultView filter.
Imports System.Data.SqlClient
Imports SoftexEngine
Imports StartupRoutines
Public Class ItemsRelationsAccount


    Public Shared Function AddNew_InTrans(ByVal Father As Integer, ByVal Son As Integer, ByVal Qty As Decimal, CN As SqlConnection, ByVal DBTrans As SqlTransaction) As Integer
        Dim NewID As Integer

        Using SQLCmd As New SqlCommand("delete from itemsrelations where father=@father; insert into itemsrelations (father,son,qty) values (@father,@son,@qty); select @@identity", CN, DBTrans)
            With SQLCmd.Parameters
                .AddWithValue("@father", Father)
                .AddWithValue("@son", Son)
                .AddWithValue("@qty", Qty)
            End With
            NewID = SQLCmd.ExecuteScalar
        End Using
        Return NewID


    End Function


    ''' <summary>
    ''' Runs the same replace-then-insert batch on its own connection. Success is True only when the
    ''' returned identity is above zero. An exception is logged and stored in Exception_Obj with
    ''' Success False, and the result object is returned either way.
    ''' </summary>
    Public Shared Function AddNew(ByVal Father As Integer, ByVal Son As Integer, ByVal Qty As Decimal) As DataStructures.ObjAddNewResult
        Dim AddNewResultObj As New DataStructures.ObjAddNewResult
        Using CN As New SqlConnection(DB.ExposeDbCnString(1234))
            Dim CMD As SqlCommand
            Try
                CN.Open()
                CMD = New SqlCommand("delete from itemsrelations where father=@father; insert into itemsrelations (father,son,qty) values (@father,@son,@qty); select @@identity", CN)
                Using CMD
                    With CMD.Parameters
                        .AddWithValue("@father", Father)
                        .AddWithValue("@son", Son)
                        .AddWithValue("@qty", Qty)
                    End With
                    AddNewResultObj.NewID = CMD.ExecuteScalar
                    If AddNewResultObj.NewID > 0 Then AddNewResultObj.Success = True : AddNew = AddNewResultObj
                End Using
                CN.Close()
            Catch ex As Exception
                LogError(ex.ToString & " @ :: ItemsRelationsAccount.AddNew")
                AddNewResultObj.Success = False
                AddNewResultObj.Exception_Obj = ex
            End Try
        End Using
        Return AddNewResultObj
    End Function


    ''' <summary>
    ''' The itemtype column is added before the blank check, so TBL must not already have a column
    ''' of that name. Rows are then changed in place.
    ''' </summary>
    Public Shared Sub ProcessInventoryRelations(ByVal TBL As DataTable, ByVal Items As DataTable, ByVal Relations As DataTable, ByVal ItemCodeFieldName As String, _
                                                ByVal BalanceFieldName As String, Optional ByVal MultipleStores As Boolean = False, Optional ByVal StoreField As String = "") 'MultipleStores & StoreField are introduced because in OrderAndReceival.vb, the table didnt contain info if serial-part. system must deduct from same store
        TBL.Columns.Add("itemtype", GetType(Integer)).DefaultValue = 0
        Dim dr As DataRow
        Dim FatherItem As Integer
        Dim PackSize As Decimal
        If BalanceFieldName.Trim.Length > 0 Then 'resale business case
            For Each dr In TBL.Rows
                dr("itemtype") = CInt(Val(GetDataBySerial(dr(ItemCodeFieldName), Items, "itemtype")))
                ' Only standard items with a negative balance are repaired. A row whose item has
                ' no father, or whose father has pack size 0, is left as it is.
                If dr("itemtype") = SystemEnums.ItemType.StandardItem And dr(BalanceFieldName) < 0 Then 'parts.system doesnt count parts in inventory,
                    'remember, in the funciton GetSQLBalance_InventoryItemsOnly, no allowance to product parts is applied, so the problem handled now is accidental differences

                    FatherItem = GetItemRelationFather(dr(ItemCodeFieldName), Relations)
                    If FatherItem > 0 Then
                        PackSize = GetItemRelationPackSize(FatherItem, Relations)
                        If PackSize > 0 Then

                            Using X As New DataView(TBL)
                                ' The first TBL row of the father item supplies the units, taken
                                ' from the same store when MultipleStores is set. Item codes go
                                ' into the filter unquoted as numbers.
                                X.RowFilter = ItemCodeFieldName & "=" & FatherItem
                                If MultipleStores Then X.RowFilter &= " and " & StoreField & "=" & dr(StoreField)
                                If X.Count > 0 Then
                                    Dim RealDelieveryRec As DataRow = X.Item(0).Row
                                    ' Each pass moves one father unit into PackSize son units. For
                                    ' example, son -30, pack 12 and father 2 give -18/1, then
                                    ' -6/0. The loop then stops with the son still negative.
                                    While dr(BalanceFieldName) < 0
                                        If RealDelieveryRec.Item(BalanceFieldName) >= 1 Then
                                            RealDelieveryRec.Item(BalanceFieldName) -= 1
                                            dr(BalanceFieldName) += PackSize
                                        Else
                                            Exit While
                                        End If
                                    End While
                                End If
                            End Using


                        End If
                    End If

                End If ' part of relations
            Next
            TBL.AcceptChanges() 'avoid any other change by upper or lower layer
        End If
    End Sub
    ''' <summary>
    ''' Leaves the DefaultView filter of Relations set after it returns. Returns 0 when the son has
    ''' no relation.
    ''' </summary>
    Public Shared Function GetItemRelationFather(ByVal SonItemCode As Integer, ByVal Relations As DataTable) As Integer
        Relations.DefaultView.RowFilter = "son=" & SonItemCode
        If Relations.DefaultView.Count > 0 Then Return Relations.DefaultView.Item(0).Item("father")
        Return 0
    End Function
    ''' <summary>
    ''' Returns the qty of the father's first relation row, or 0 when there is none.
    ''' </summary>
    Public Shared Function GetItemRelationPackSize(ByVal FatherItemCode As Integer, ByVal Relations As DataTable) As Integer
        Relations.DefaultView.RowFilter = "father=" & FatherItemCode
        If Relations.DefaultView.Count > 0 Then Return Relations.DefaultView.Item(0).Item("qty")
        Return 0
    End Function


End Class
