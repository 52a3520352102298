''' <summary>
''' Records cash drawer movements by inserting one row into the drawings table inside a transaction
''' that the caller opens and owns, so the insert commits or rolls back together with the caller's
''' other writes. An instance keeps a drawer number and a connection string, while the insert itself
''' is a shared method that needs no instance. The disposal members hold no resources and only mark
''' the object as disposed.
''' </summary>
Public Class DrawerAccount

    Implements IDisposable

    Private Shadows Serial As Integer = 0
    Private ConnStr As String = ""

    Public Sub New(ByVal _DrawerAccount As Integer)

        Serial = _DrawerAccount
        ConnStr = StartupRoutines.DB.ExposeDbCnString(1234)

    End Sub


    ''' <summary>
    ''' CN must already be open and DBTrans must belong to it. A failing insert throws to the
    ''' caller, which decides whether to roll back. MoveCode is passed as its enum value.
    ''' </summary>
    Public Shared Sub AddDrawingsinTrans(ByVal Drawer As Integer, ByVal MoveDate As Integer, ByVal Movetext As String, ByVal SafeMove As Integer, ByVal Guard As Integer, ByVal BankMove As Integer, ByVal Check As Integer, ByVal Deposits As Decimal, ByVal Withdrawals As Decimal, ByVal MoveCode As SystemEnums.EnumDrawingsMoveCodes, ByVal Adjustment As Integer, ByVal Coin As Integer, ByVal CoinRate As Decimal, ByVal CN As SqlClient.SqlConnection, ByVal DBTrans As SqlClient.SqlTransaction)


        Using cmd As New SqlClient.SqlCommand("insert into drawings (drawer,movedate,movetext,safemove,guard,bankmove,[check],deposits,withdrawals,movecode,adjustment,coin,coinrate) values (@drawer,@movedate,@movetext,@safemove,@guard,@bankmove,@check,@deposits,@withdrawals,@movecode,@adjustment,@coin,@coinrate)", CN, DBTrans)

            With cmd.Parameters
                .AddWithValue("@drawer", Drawer)
                .AddWithValue("@movedate", MoveDate)
                .AddWithValue("@movetext", Movetext)
                .AddWithValue("@safemove", SafeMove)
                .AddWithValue("@guard", Guard)
                .AddWithValue("@bankmove", BankMove)
                .AddWithValue("@check", Check)
                .AddWithValue("@deposits", Deposits)
                .AddWithValue("@withdrawals", Withdrawals)
                .AddWithValue("@movecode", MoveCode)
                .AddWithValue("@adjustment", Adjustment)
                .AddWithValue("@coin", Coin)
                .AddWithValue("@coinrate", CoinRate)
            End With

            cmd.ExecuteNonQuery()
        End Using

    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Nothing is released here, so the flag only keeps repeated Dispose calls harmless.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
