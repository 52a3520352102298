''' <summary>
''' Records a supervisor-approved removal of an item from a cashier's POS sale by running the
''' addposdeletelog database command. It returns Success or Error_ and does not throw.
''' </summary>
Public Module POSSharedCode
    Public Function SaveLog(ByVal supervisor As Integer, ByVal supervisorName As String, ByVal cashierUser As Integer, ByVal cashierUserName As String, ByVal item As Integer, ByVal qty As Double, ByVal price As Double) As SystemEnums.Result
        Dim res As SystemEnums.Result = Nothing
        Using cn As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Using cmd As SqlClient.SqlCommand = StartupRoutines.DB.GetCommand("addposdeletelog", cn, False, True, False, False)
                With cmd.Parameters
                    .AddWithValue("@supervisor", supervisor)
                    .AddWithValue("@supervisorName", supervisorName)
                    .AddWithValue("@cashierUser", cashierUser)
                    .AddWithValue("@cashierUserName", cashierUserName)
                    ' The machine name comes from the local computer rather than from a parameter,
                    ' so the log records the station that made the call.
                    .AddWithValue("@MachineName", My.Computer.Name)
                    .AddWithValue("@item", item)
                    .AddWithValue("@qty", qty)
                    .AddWithValue("@price", price)
                End With
                ' On any exception while opening or executing, the error text is logged and Error_
                ' is returned. The Using blocks dispose of the command and the connection on both
                ' paths.
                Try
                    cn.Open()
                    cmd.ExecuteNonQuery()
                    cn.Close()
                    res = SystemEnums.Result.Success
                Catch ex As Exception
                    SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString)
                    res = SystemEnums.Result.Error_
                End Try
            End Using
        End Using
        Return res
    End Function
End Module
