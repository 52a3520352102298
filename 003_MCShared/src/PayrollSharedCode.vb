Imports System.Data.SqlClient
Imports System.Data.DataTable
Imports SoftexEngine
Imports SoftexEngine2013
Imports TelerikData

Public Module PayrollSharedCode

    'this function return stock balance of a worker
    'its name was FN_CB_WORKER_start from data_c in MC 2 
    'its return type was float 

    Public Function GetWorkerHolidayStockBalance(ByVal Worker As Integer) As Integer

        Dim HolidayStockBalance As Integer

        Using Cn As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            ' Total stock minus vacancies. isnull returns 0 when either function gives null for
            ' the worker.
            Using Cmd As New SqlCommand("select isnull(dbo.getallstock(@worker)-dbo.getvacancies(@worker),0)", Cn)
                Cmd.Parameters.AddWithValue("@worker", Worker)
                Try
                    Cn.Open()
                    ' CInt rounds a fractional result to the nearest whole number, with halves
                    ' going to even.
                    HolidayStockBalance = CInt(Cmd.ExecuteScalar())
                    Cn.Close()

                Catch ex As Exception
                    ' A failure is logged and 0 is returned, the same as a real zero balance.
                    Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @ Mcshared.PayrollSharedCode.GetWorkerHolidayStockBalance")
                End Try
            End Using
        End Using

        Return HolidayStockBalance

    End Function

End Module
