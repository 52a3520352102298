Imports System.Data.SqlClient
Imports SoftexEngine

Public Module MCDeleteCode
    ''' <summary>
    ''' Deletes the expmoves row and the expenses rows linked to it in one transaction, so either
    ''' both deletes commit or, on any exception, neither does, and False is returned after logging.
    ''' True is returned even when no row matched the serial.
    ''' </summary>
    Public Function DeleteExpMove(ByVal ExpMoveSerial As Integer) As Boolean
        Using mycnn As New SqlConnection(DB.ExposeDbCnString(1234))
            Dim Tr As SqlTransaction = Nothing
            Try
                mycnn.Open()
                Tr = mycnn.BeginTransaction
                Using Mycmd As New SqlCommand("Delete from expmoves where serial=@serial", mycnn, Tr)
                    With Mycmd.Parameters
                        .AddWithValue("@serial", ExpMoveSerial)
                    End With
                    Mycmd.ExecuteNonQuery()
                    ' Reusing the command keeps the @serial parameter and the transaction for the
                    ' second delete.
                    Mycmd.CommandText = "delete from expenses where expmove=@serial"
                    Mycmd.ExecuteNonQuery()
                End Using
                Tr.Commit()
                mycnn.Close()
                Return True
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Using
    End Function

End Module
