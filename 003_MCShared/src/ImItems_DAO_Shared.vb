' Looks up the price stored for one item and side (type and code) through a short-lived DAO whose
' connection settings come from the startup routines.
Partial Public Class ImItems_DAO

    Shared Function GetItemPrice(_ItemCode As Integer, _SideType As SystemEnums.EnumEntityType, _SideCode As Integer) As Decimal
        Using dao As New ImItems_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName)
            Try
                Dim Cols As New List(Of EnumColumns)
                Cols.Add(EnumColumns.Price)

                Dim Filters As New List(Of [ImItems_DAO].Criteria)
                With Filters
                    ' With the default And_ condition, the three criteria become " and " clauses
                    ' after "Serial<>0", and each Int value is written into the SQL through CInt.
                    .Add(New ImItems_DAO.Criteria(EnumColumns.Itemcode, EnumDataType.Int, _ItemCode, EnumOperation.Equal))
                    .Add(New ImItems_DAO.Criteria(EnumColumns.Sidetype, EnumDataType.Int, _SideType, EnumOperation.Equal))
                    .Add(New ImItems_DAO.Criteria(EnumColumns.Sidecode, EnumDataType.Int, _SideCode, EnumOperation.Equal))
                End With

                Dim tbl = dao.GetDataTable(Cols, Filters).Tables(0)
                If tbl.Rows.Count > 0 Then
                    ' Only Price is selected, so column 0 is the price, and with several matches
                    ' the first row returned wins.
                    Return tbl.Rows(0)(0)
                Else
                    ' Nothing becomes 0 as a Decimal, so no match and any caught error both return
                    ' 0.
                    Return Nothing
                End If

            Catch ex As Exception
                LogError(ex, " :: ImItems_DAO_Partial.GetItemPrice")
                Return Nothing
            End Try
        End Using
    End Function

End Class
