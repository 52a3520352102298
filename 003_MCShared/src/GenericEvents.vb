Imports System.Data.SqlClient
Imports SoftexEngine
''' <summary>
''' Records an event row through a stored procedure on a background thread, so the caller does not
''' wait for the database.
''' </summary>
Public Class GenericEvents
    Implements IDisposable
    Dim FlagType As SystemEnums.EnumGenericEvents
    Dim _SideCode As Integer
    Dim _Description As String = ""

    ''' <summary>
    ''' The values are kept on this instance too, but the save runs on the separate copy built
    ''' below, so a later AddEvent call on the same object cannot change data that a running save is
    ''' still reading.
    ''' </summary>
    Sub AddEvent(SideCode As Integer, Flag As SystemEnums.EnumGenericEvents, Description As String)
        _SideCode = SideCode
        FlagType = Flag
        _Description = Description

        Dim Ev As New GenericEvents With {._SideCode = SideCode, .FlagType = Flag, ._Description = Description}
        Dim Nt As New Threading.Thread(AddressOf Ev.SaveData)
        Try
            Nt.Start()
        Catch ex As Exception
            ' Only a failure to start the thread lands here; database errors are caught and logged
            ' inside SaveData and never reach the caller.
            LogError(ex.ToString)

        End Try

    End Sub
    Private Sub SaveData()
        Using Cnn As New SqlConnection(DB.ExposeDbCnString(1234))
            Using Cmd As New SqlCommand("AddGenericEvent", Cnn)

                Cmd.CommandType = CommandType.StoredProcedure
                With Cmd.Parameters
                    .AddWithValue("@sidecode", _SideCode)
                    .AddWithValue("@flagtype", FlagType)
                    .AddWithValue("@description", _Description)
                    .AddWithValue("@scode", StartupRoutines.Scode)
                End With
                Try
                    Cnn.Open()
                    Cmd.ExecuteNonQuery()
                    Cnn.Close()
                Catch ex As Exception
                    LogError(ex.ToString)
                End Try
            End Using
        End Using
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
