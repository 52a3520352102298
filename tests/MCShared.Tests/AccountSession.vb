Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports MC_Shared

''' <summary>
''' What the host program does before it posts through the accounts: the session database on the
''' SQL Server stand-in (from App.config), the signed-in user, and the setup keys it loaded from
''' softexsetup (here a table the test fills: the inventory pricing policy and any flags). The
''' rows a test posts are its own (new clients, items, stores and safes numbered by NewKey).
''' </summary>
Friend Module AccountSession

    ''' <summary>The user every posting is stamped with.</summary>
    Friend Const User As Integer = 7

    ''' <summary>A setting of this test assembly's own config file (a web context in another test hides AppSettings).</summary>
    Private Function Setting(ByVal Key As String) As String
        Return ConfigurationManager.OpenExeConfiguration(GetType(AccountLedgerTests).Assembly.Location).AppSettings.Settings(Key).Value
    End Function

    ''' <summary>Sets the session: database, user, setup keys (name, value, name, value ...).</summary>
    Friend Sub Start(ByVal ParamArray KeysAndValues() As String)
        Dim Db As New SoftexEngine.SoftexSQLDB
        With Db
            .ServerName = Setting("SqlServer")
            .DatabaseName = Setting("Database")
            .Login = Setting("Login")
            .Password = Setting("Password")
        End With
        StartupRoutines.DB = Db
        StartupRoutines.Scode = User
        Dim Keys As New DataTable("softexsetup")
        Keys.Columns.Add("keyname", GetType(String))
        Keys.Columns.Add("keyvalue", GetType(String))
        For i As Integer = 0 To KeysAndValues.Length - 1 Step 2
            Keys.Rows.Add(KeysAndValues(i), KeysAndValues(i + 1))
        Next
        SoftexSetupCode.SetSoftexSetupDataTable(Keys)
    End Sub

    ''' <summary>Runs a posting on one connection and transaction, and commits it.</summary>
    Friend Function Posted(Of T)(ByVal Work As Func(Of SqlConnection, SqlTransaction, T)) As T
        Using Cn As New SqlConnection(ConStr())
            Cn.Open()
            Dim Tr As SqlTransaction = Cn.BeginTransaction
            Dim Res As T = Work(Cn, Tr)
            Tr.Commit()
            Return Res
        End Using
    End Function

    ''' <summary>A decimal the stand-in gives back for a SQL text.</summary>
    Friend Function Amount(ByVal Sql As String, ByVal ParamArray Params() As SqlParameter) As Decimal
        Return CDec(Scalar(Sql, Params))
    End Function

    Friend Function P(ByVal Name As String, ByVal Value As Object) As SqlParameter
        Return New SqlParameter(Name, Value)
    End Function

    ''' <summary>A new client of the test's own, through ClientAccount.AddNewClientInTrans.</summary>
    Friend Function NewClient(ByVal Name As String, Optional ByVal StartBalance As Decimal = 0D, Optional ByVal StartDate As Integer = 0) As Integer
        Return Posted(Function(Cn, Tr) ClientAccount.AddNewClientInTrans(Name, "", "", "", "", "", 0, 0, 0, 0, 0, SystemEnums.EnumClientPaymentType.Cash_Payment, 0, 0D,
                                                                          New SoftexEngine.OptionalParameters.OptionalDecimal(StartBalance <> 0D, StartBalance),
                                                                          New SoftexEngine.OptionalParameters.OptionalInteger(True, StartDate), 0, 1D,
                                                                          SystemEnums.EnumStatus.Active, Tr, "", "", "", 0, User, ""))
    End Function

    ''' <summary>A new item of the test's own, through ItemAccount.AddNewItem.</summary>
    Friend Function NewItem(ByVal K As Integer) As Integer
        Dim Res As ItemAccount.AddNewItemResult = ItemAccount.AddNewItem("Item " & K, "pc", "C" & K, 0, 0, 0, 0, 0, 1D, 2D, 0D, 0D, 0D, 0D, False, 0D, 0D, 0D,
                                                                        SystemEnums.EnumStatus.Active, "", 0D, "", False, False, SystemEnums.ItemType.StandardItem, 0, 0, 0, False, 0)
        Return Res.NewID
    End Function

    ''' <summary>A stock move of an item on a voucher (Document), through ItemAccount.AddItemMoveInTrans.</summary>
    Friend Function Move(ByVal Item As Integer, ByVal Day As Integer, ByVal Store As Integer, ByVal QtyIn As Decimal, ByVal QtyOut As Decimal, ByVal Price As Decimal, ByVal Document As Integer) As Integer
        Return Posted(Function(Cn, Tr) ItemAccount.AddItemMoveInTrans(Item, Day, Store, QtyIn, QtyOut, Price, Document, 0, 0, 0D, "", 0D, "", 0D, 0D, "", 0D, 0D, Cn, Tr, 0, 1D, 0, 0, 0, 0, 0, 0, 0, "", "", ""))
    End Function

    ''' <summary>A voucher header, through DocumentAccount_Base.AddEditDocumentinTrans.</summary>
    Friend Function NewDocument(ByVal DocType As SystemEnums.EnumDocTypes, ByVal Day As Integer, ByVal Store As Integer, ByVal Side As Integer, ByVal Amount As Decimal, Optional ByVal HasMovement As Boolean = True, Optional ByVal Pos As Integer = 0, Optional ByVal PosUnPaid As Decimal = 0D) As Integer
        Return Posted(Function(Cn, Tr) DocumentAccount_Base.AddEditDocumentinTrans(0, Day, DocumentAccount_Base.GetNextCode(DocType, Store, Tr), DocType, Store, Side, Amount, 0D, 0D, 0D, "", User, "side", 0, 0,
                                                                                   HasMovement, Pos, 0, 0D, 0D, 0D, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, "", "", 0D, 0, 0D, PosUnPaid))
    End Function

End Module

''' <summary>
''' Answers the message boxes a job shows, as the user would: keeps their texts and closes them.
''' It works from a timer on the test's thread, while the box runs its message loop.
''' </summary>
Friend Class AccountMessages
    Implements IDisposable

    Public ReadOnly Shown As New List(Of String)
    Private WithEvents Tick As New Timer With {.Interval = 100}

    Public Sub New()
        Tick.Start()
    End Sub

    Private Sub Tick_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tick.Tick
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
            If F.GetType.FullName.Contains("MessageBoxForm") Then
                Shown.Add(F.Text)
                F.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Stop()
        Tick.Dispose()
    End Sub

End Class
