' Reads and writes expense data. An instance answers whether an expense type has child types by
' counting rows that name it as parent. Two shared methods insert expenses and expmoves rows on a
' connection and transaction supplied by the caller, so those rows commit or roll back with the
' caller's other work. AddExpMoveRecordinTrans returns the identity value of the new expmoves row.
' The instance opens its own short-lived connection for its query, while the shared methods never
' open, commit or close anything.
Imports SoftexEngine.Softex_Library_Variables_and_Routines

Public Class EtypeAccount

    Implements IDisposable

    Private ConnStr As String = StartupRoutines.DB.ExposeDbCnString(1234)
    Private Serial As Integer

    Public Sub New(ByVal _Etype As Integer)

        Serial = _Etype

    End Sub

    ''' <summary>
    ''' Counts etypes rows whose parent is this instance's serial: a count of 0 gives False and any
    ''' other count gives True. A query or connection failure is passed to LogError and also returns
    ''' False, so callers cannot tell a failure from a type with no children.
    ''' </summary>
    Public Overloads ReadOnly Property HasChildren() As Boolean
        Get

            Using cnn1 As New SqlClient.SqlConnection(Me.ConnStr)
                Try
                    Using cmd As New SqlClient.SqlCommand("select count(*) from etypes where parent=@parent", cnn1)
                        cmd.Parameters.AddWithValue("@parent", Serial)
                        cnn1.Open()
                        If cmd.ExecuteScalar = 0 Then
                            HasChildren = False
                        Else
                            HasChildren = True
                        End If
                        cnn1.Close()
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString + " :: @ EtypeAccount.haschildren Property")
                    Return False
                End Try
            End Using

        End Get
    End Property

    ''' <summary>
    ''' Inserts one expenses row with every argument stored as given. CN must be open and DBTrans
    ''' active on it, and any SQL error propagates so the caller can roll back the whole
    ''' transaction.
    ''' </summary>
    Public Shared Sub AddExpenseRecordinTrans(ByVal Etype As Integer, ByVal MoveDate As Integer, ByVal Amount As Decimal, ByVal Movetext As String, ByVal SafeMove As Integer, ByVal BankMove As Integer, ByVal Guard As Integer, ByVal ExpMove As Integer, ByVal CC As Integer, ByRef CN As SqlClient.SqlConnection, ByRef DBTrans As SqlClient.SqlTransaction, ByVal Coin As Integer, ByVal CoinRate As Decimal, ByVal activity As Integer, ByVal Adjustment As Integer, ByVal ProdOrder As Integer, ByVal _Document As Integer)

        Using cmd As New SqlClient.SqlCommand("insert into expenses (etype,movedate,amount,movetext,safemove,bankmove,guard,expmove,cc,coin,coinrate,activity,adjustment,prodorder,document) values (@etype,@movedate,@amount,@movetext,@safemove,@bankmove,@guard,@expmove,@cc,@coin,@coinrate,@activity,@adjustment,@prodorder,@document)", CN, DBTrans)

            With cmd.Parameters
                .AddWithValue("@etype", Etype)
                .AddWithValue("@movedate", MoveDate)
                .AddWithValue("@amount", Amount)
                .AddWithValue("@movetext", Movetext)
                .AddWithValue("@safemove", SafeMove)
                .AddWithValue("@bankmove", BankMove)
                .AddWithValue("@guard", Guard)
                .AddWithValue("@expmove", ExpMove)
                .AddWithValue("@cc", CC)
                .AddWithValue("@coin", Coin)
                .AddWithValue("@coinrate", CoinRate)
                .AddWithValue("@activity", activity)
                .AddWithValue("@adjustment", Adjustment)
                .AddWithValue("@prodorder", ProdOrder)
                .AddWithValue("@document", _Document)
            End With

            cmd.ExecuteNonQuery()

        End Using

    End Sub

    Public Shared Function AddExpMoveRecordinTrans(ByVal Movedate As Integer, ByVal ExpenseAmount As Decimal, ByVal MoveText As String, ByVal Etype As Integer, ByVal Payment As Decimal, ByVal Safemove As Integer, ByVal Guard As Integer, ByRef CN As SqlClient.SqlConnection, ByRef DBTrans As SqlClient.SqlTransaction) As Integer

        Dim ExpMoveSerial As Integer

        ' The insert and the select run as one batch in the caller's transaction. The insert
        ' returns no result set, so ExecuteScalar reads the identity value produced by the select,
        ' which is converted to Integer on assignment.
        Using cmd As New SqlClient.SqlCommand("insert into expmoves (movedate,amount,payment,movetext,etype,safemove,guard) values (@movedate,@amount,@payment,@movetext,@etype,@safemove,@guard); select @@identity", CN, DBTrans)
            With cmd.Parameters
                .AddWithValue("@movedate", Movedate)
                .AddWithValue("@amount", ExpenseAmount)
                .AddWithValue("@payment", Payment)
                .AddWithValue("@movetext", MoveText)
                .AddWithValue("@etype", Etype)
                .AddWithValue("@safemove", Safemove)
                .AddWithValue("@guard", Guard)
            End With

            ExpMoveSerial = cmd.ExecuteScalar

        End Using

        Return ExpMoveSerial

    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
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
