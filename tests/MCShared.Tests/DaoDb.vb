Imports System.Configuration
Imports System.Reflection
Imports MC_Shared
Imports Xunit

''' <summary>
''' What the DAO tests do in the host's place: the MC database on the SQL Server stand-in (from
''' App.config), keys of their own, and the steps every generated DAO shares (list, page, delete)
''' run through the DAO's own GetDataTable and DeleteItem.
''' </summary>
Friend Module DaoDb

    ''' <summary>A setting of this test assembly's own config file (read there, as a web context in a test would hide AppSettings).</summary>
    Private Function Setting(ByVal Key As String) As String
        Return ConfigurationManager.OpenExeConfiguration(GetType(DaoDb).Assembly.Location).AppSettings.Settings(Key).Value
    End Function

    Friend ReadOnly Property DBName As String
        Get
            Return Setting("Database")
        End Get
    End Property

    Friend Function ConStr() As String
        Dim Cn As New SqlClient.SqlConnectionStringBuilder
        With Cn
            .DataSource = Setting("SqlServer")
            .InitialCatalog = DBName
            .UserID = Setting("Login")
            .Password = Setting("Password")
        End With
        Return Cn.ConnectionString
    End Function

    ''' <summary>The host's part for the code that reaches the database through the session: StartupRoutines.DB and the setup keys.</summary>
    Friend Sub HostSession()
        Dim DB As New SoftexEngine.SoftexSQLDB()
        With DB
            .ServerName = Setting("SqlServer")
            .DatabaseName = DBName
            .Login = Setting("Login")
            .Password = Setting("Password")
        End With
        StartupRoutines.DB = DB
        If Not SoftexSetupCode.IsSoftexSetupDataTableLoaded() Then OfflineStorageModule.LoadSoftexSetupDataToMCShared()
    End Sub

    Private ReadOnly Rnd As New Random()

    ''' <summary>A number of its own for each test (codes, names), so tests never meet.</summary>
    Friend Function NewKey() As Integer
        SyncLock Rnd
            Return Rnd.Next(1000000, 2000000000)
        End SyncLock
    End Function

    ''' <summary>The key a save gave back; the save must have succeeded (a SaveResult of any DAO).</summary>
    Friend Function Added(ByVal Res As Object) As Integer
        Saved(Res)
        Assert.NotEqual(0, CInt(Res.NewCode))
        Return CInt(Res.NewCode)
    End Function

    Friend Sub Saved(ByVal Res As Object)
        Assert.Equal("Success", Res.Result_.ToString())
    End Sub

    ''' <summary>Runs a SQL text on the stand-in and gives back its first value.</summary>
    Friend Function Scalar(ByVal Sql As String, ByVal ParamArray Params() As SqlClient.SqlParameter) As Object
        Using Cn As New SqlClient.SqlConnection(ConStr())
            Using Cmd As New SqlClient.SqlCommand(Sql, Cn)
                Cmd.Parameters.AddRange(Params)
                Cn.Open()
                Return Cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Puts one row in a table the test needs beside the DAO's own (Name, Value, Name, Value ...); gives back its Serial.</summary>
    Friend Function InsertRow(ByVal Table As String, ByVal ParamArray NamesAndValues() As Object) As Integer
        Dim Names As New List(Of String), Ps As New List(Of SqlClient.SqlParameter)
        For i As Integer = 0 To NamesAndValues.Length - 1 Step 2
            Names.Add(CStr(NamesAndValues(i)))
            Ps.Add(New SqlClient.SqlParameter("@" & CStr(NamesAndValues(i)), NamesAndValues(i + 1)))
        Next
        Return CInt(Scalar("insert into [" & Table & "] ([" & String.Join("],[", Names) & "]) values (@" & String.Join(",@", Names) & "); select @@identity", Ps.ToArray()))
    End Function

#Region "The shared steps, through each DAO's own members"
    ''' <summary>Every column of the DAO's EnumColumns (but NoColumnName and AllColumns).</summary>
    Private Function AllCols(ByVal DaoType As Type) As Object
        Dim ColsType As Type = DaoType.GetNestedType("EnumColumns")
        Dim Cols As IList = CType(Activator.CreateInstance(GetType(List(Of )).MakeGenericType(ColsType)), IList)
        For Each Name As String In [Enum].GetNames(ColsType)
            If Name <> "NoColumnName" AndAlso Name <> "AllColumns" Then Cols.Add([Enum].Parse(ColsType, Name))
        Next
        Return Cols
    End Function

    Private Function Col(ByVal DaoType As Type, ByVal Name As String) As Object
        Return [Enum].Parse(DaoType.GetNestedType("EnumColumns"), Name, True)
    End Function

    ''' <summary>One Criteria of the DAO: Column = Value (an Int), or another data type and operation.</summary>
    Friend Function Equal(ByVal DaoType As Type, ByVal Column As String, ByVal Value As Object, Optional ByVal Kind As String = "Int", Optional ByVal Op As String = "Equal") As Object
        Dim CritType As Type = DaoType.GetNestedType("Criteria")
        Dim Ctor As ConstructorInfo = CritType.GetConstructors().First(Function(C) C.GetParameters().Length >= 4)
        Dim Ps() As ParameterInfo = Ctor.GetParameters()
        Dim Args(Ps.Length - 1) As Object
        Args(0) = Col(DaoType, Column)
        Args(1) = [Enum].Parse(Ps(1).ParameterType, Kind)
        Args(2) = Value
        Args(3) = [Enum].Parse(Ps(3).ParameterType, Op)
        For i As Integer = 4 To Ps.Length - 1
            Args(i) = Ps(i).DefaultValue
        Next
        Dim Filters As IList = CType(Activator.CreateInstance(GetType(List(Of )).MakeGenericType(CritType)), IList)
        Filters.Add(Ctor.Invoke(Args))
        Return Filters
    End Function

    ''' <summary>Calls a DAO method by name with the given leading arguments, the rest left to their defaults.</summary>
    Friend Function CallDao(ByVal Dao As Object, ByVal Names() As String, ByVal ParamArray Lead() As Object) As Object
        Dim M As MethodInfo = Dao.GetType().GetMethods().First(Function(X) Names.Contains(X.Name) AndAlso X.GetParameters().Length >= Lead.Length AndAlso
                                                                   (Lead.Length = 0 OrElse Lead(0) Is Nothing OrElse X.GetParameters()(0).ParameterType.IsInstanceOfType(Lead(0)) OrElse X.GetParameters()(0).ParameterType.IsValueType))
        Dim Ps() As ParameterInfo = M.GetParameters()
        Dim Args(Ps.Length - 1) As Object
        For i As Integer = 0 To Ps.Length - 1
            If i < Lead.Length Then Args(i) = Lead(i) Else Args(i) = If(IsDBNull(Ps(i).DefaultValue), Nothing, Ps(i).DefaultValue)
        Next
        Return M.Invoke(Dao, Args)
    End Function

    ''' <summary>The rows GetDataTable (GetDataTbl) gives where Column = Key (or Kind and Op), all columns, optionally paged.</summary>
    Friend Function Listed(ByVal Dao As Object, ByVal Column As String, ByVal Key As Object, Optional ByVal Paged As Boolean = False, Optional ByVal Kind As String = "Int", Optional ByVal Op As String = "Equal") As DataSet
        Dim T As Type = Dao.GetType()
        Dim M As MethodInfo = T.GetMethods().First(Function(X) (X.Name = "GetDataTable" OrElse X.Name = "GetDataTbl") AndAlso X.GetParameters().Length >= 5)
        Dim Ps() As ParameterInfo = M.GetParameters()
        Dim Args(Ps.Length - 1) As Object
        For i As Integer = 0 To Ps.Length - 1
            Args(i) = If(IsDBNull(Ps(i).DefaultValue), Nothing, Ps(i).DefaultValue)
        Next
        Args(0) = AllCols(T)
        Args(1) = Equal(T, Column, Key, Kind, Op)
        If Paged Then
            ' Page 1 of one row, numbered by the key column descending.
            Args(2) = Activator.CreateInstance(Ps(2).ParameterType, True, 1, 1)
            Dim SortType As Type = T.GetNestedType("SortColumn")
            Dim Sorts As IList = CType(Activator.CreateInstance(Ps(4).ParameterType), IList)
            Sorts.Add(Activator.CreateInstance(SortType, Col(T, Column), True))
            Args(4) = Sorts
        End If
        Return CType(M.Invoke(Dao, Args), DataSet)
    End Function

    ''' <summary>
    ''' The row of Key is listed by GetDataTable, and comes as page 1 of 1 in the paged form
    ''' (RowsCount 1).
    ''' </summary>
    Friend Sub ListsAndPages(ByVal Dao As Object, ByVal Key As Object, Optional ByVal Column As String = "Serial")
        Dim Plain As DataSet = Listed(Dao, Column, Key)
        Assert.Equal(1, Plain.Tables("d0").Rows.Count)
        Assert.Equal(CLng(Key), CLng(Plain.Tables("d0").Rows(0)(Column)))
        Dim Page As DataSet = Listed(Dao, Column, Key, True)
        Assert.Equal(1, Page.Tables("d0").Rows.Count)
        Assert.Equal(1L, CLng(Page.Tables("d0").Rows(0)("RowNumber")))
        Assert.Equal(1, CInt(Page.Tables("d1").Rows(0)("RowsCount")))
    End Sub

    ''' <summary>DeleteItem succeeds and the row is gone.</summary>
    Friend Sub Deletes(ByVal Dao As Object, ByVal Serial As Integer)
        Assert.Equal("Success", CallDao(Dao, {"DeleteItem"}, Serial).ToString())
        Assert.Equal(0, Listed(Dao, "Serial", Serial).Tables("d0").Rows.Count)
    End Sub
#End Region

End Module
