' Reads posBalancesview rows with a nonzero balance, ordered by name, into a table named "D" with
' columns serial, name and b. A failure is logged and returns Nothing.
Imports System.Data
Imports System.Data.SqlClient


Partial Public Class POS_DAO
    Public Function GetPosBalanceReports_DataTable() As DataTable
        Using FinCon As New SqlConnection(ConStr)
            Dim FinComm As New SqlCommand("Select serial,name,balance as b from posBalancesview where balance<>0 order by name", FinCon)
            Try
                Dim Ds As New DataTable("D")
                Using adptr As New SqlDataAdapter(FinComm)
                    adptr.Fill(Ds)
                End Using
                Return Ds
            Catch ex As Exception
                LogError(ex.ToString & " :: @Pos_Dao_Partial.GetPosBalanceReports_DataTable")
                Return Nothing
            End Try
        End Using
    End Function
End Class
