' Builds a language-specific table of organization-chart actions and passes it, with the shared
' DB, Scode and UserName values, to the ActionsLog initializer. The module also holds session-wide
' settings that other code reads and assigns. DB, Scode and UserName must be set before
' InitializeActionsLogDLL runs, because their current values are read at that moment.
' Global_SoftUsersAddOns is created on first access from whatever DB holds then.
Imports SoftexEngine
Public Module StartupRoutines

    Dim ActionsTbl As DataTable

    ''' <summary>
    ''' Members take implicit values starting at 0, so OrgChart_AllActions is 0, OrgChart_AddChart
    ''' is 1 and OrgChart_MoveLevelEmp is 10. Inserting a member in the middle renumbers every later
    ''' serial.
    ''' </summary>
    Public Enum EnumActions
        OrgChart_AllActions
        OrgChart_AddChart
        OrgChart_EditChart
        OrgChart_DeleteChart
        OrgChart_AddLevel
        OrgChart_EditLevel
        OrgChart_DeleteLevel
        OrgChart_AddLevelEmp
        OrgChart_EditLevelEmp
        OrgChart_DeleteLevelEmp
        OrgChart_MoveLevelEmp

    End Enum

    Public Sub InitializeActionsLogDLL()
        ' The table is chosen by the library's current language, so the log gets names in that
        ' language under the same serials.
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Languages.arabic
                ActionsTbl = GetActionsArabicTbl()
            Case Languages.english
                ActionsTbl = GetActionsEngTbl()
        End Select
        ' DB is read through the property, so if no database was assigned, the log receives a
        ' freshly constructed SoftexSQLDB.
        ActionsLog.Initilization.Initialize_EventsLog(DB, Scode, UserName, ActionsTbl)
    End Sub

    Public Function GetActionsEngTbl() As DataTable
        ' This local variable shadows the module field and is a new table on every call. Only
        ' InitializeActionsLogDLL stores the result.
        Dim ActionsTbl As New DataTable()
        With ActionsTbl.Columns
            .Add("name", GetType(String))
            ' The enum arguments below are stored as their integer values, e.g.
            ' OrgChart_DeleteChart becomes 3 in serial and OrgChart_AllActions becomes 0 in
            ' parent.
            .Add("serial", GetType(Integer))
            .Add("parent", GetType(Integer))
        End With
        With ActionsTbl.Rows
            ' Rows are not in enum order (Delete comes before Edit), so the serial column
            ' identifies an action, not its row position. Every row has parent 0, and no row is
            ' added for OrgChart_AllActions itself.
            .Add("Add Organization Chart", EnumActions.OrgChart_AddChart, EnumActions.OrgChart_AllActions)
            .Add("Delete Organization Chart", EnumActions.OrgChart_DeleteChart, EnumActions.OrgChart_AllActions)
            .Add("Edit Organization Chart", EnumActions.OrgChart_EditChart, EnumActions.OrgChart_AllActions)
            .Add("Add Org. Chart Level", EnumActions.OrgChart_AddLevel, EnumActions.OrgChart_AllActions)
            .Add("Delete Org. Chart Level", EnumActions.OrgChart_DeleteLevel, EnumActions.OrgChart_AllActions)
            .Add("Edit Org. Chart Level", EnumActions.OrgChart_EditLevel, EnumActions.OrgChart_AllActions)
            .Add("Add Org. Chart Level Employee", EnumActions.OrgChart_AddLevelEmp, EnumActions.OrgChart_AllActions)
            .Add("Delete Org. Chart Level Employee", EnumActions.OrgChart_DeleteLevelEmp, EnumActions.OrgChart_AllActions)
            .Add("Edit Org. Chart Level Employee", EnumActions.OrgChart_EditLevelEmp, EnumActions.OrgChart_AllActions)

            .Add("Move Employee From Level To Another", EnumActions.OrgChart_MoveLevelEmp, EnumActions.OrgChart_AllActions)
        End With
        Return ActionsTbl
    End Function

    Public Function GetActionsArabicTbl() As DataTable
        Dim ActionsTbl As New DataTable()
        With ActionsTbl.Columns
            .Add("name", GetType(String))
            .Add("serial", GetType(Integer))
            .Add("parent", GetType(Integer))
        End With
        With ActionsTbl.Rows
            ' These rows use the same serial and parent values, in the same order, as the English
            ' table, so an action keeps one id whichever language is active.
            .Add("إضافة هيكل وظيفى", EnumActions.OrgChart_AddChart, EnumActions.OrgChart_AllActions)
            .Add("حذف هيكل وظيفى", EnumActions.OrgChart_DeleteChart, EnumActions.OrgChart_AllActions)
            .Add("تعديل هيكل وظيفى", EnumActions.OrgChart_EditChart, EnumActions.OrgChart_AllActions)
            .Add("إضافة مستوى لهيكل وظيفى", EnumActions.OrgChart_AddLevel, EnumActions.OrgChart_AllActions)
            .Add("حذف مستوى لهيكل وظيفى", EnumActions.OrgChart_DeleteLevel, EnumActions.OrgChart_AllActions)
            .Add("تعديل مستوى لهيكل وظيفى", EnumActions.OrgChart_EditLevel, EnumActions.OrgChart_AllActions)
            .Add("إضافة موظف لمستوى هيكل وظيفى", EnumActions.OrgChart_AddLevelEmp, EnumActions.OrgChart_AllActions)
            .Add("حذف موظف لمستوى هيكل وظيفى", EnumActions.OrgChart_DeleteLevelEmp, EnumActions.OrgChart_AllActions)
            .Add("تعديل موظف لمستوى هيكل وظيفى", EnumActions.OrgChart_EditLevelEmp, EnumActions.OrgChart_AllActions)
            .Add("نقل موظف من مستوى إلى أخر", EnumActions.OrgChart_MoveLevelEmp, EnumActions.OrgChart_AllActions)
        End With
        Return ActionsTbl
    End Function

    Public Const MC_SoftexKey As String = "MClogin"
    Public ForceReloadSecurity_CurrentUser As Boolean = False

    Friend DefaultLang As Languages = Languages.arabic

    Private _DB As SoftexSQLDB = Nothing
    Public Property ServerIP As String = ""
    Public Property DB() As SoftexSQLDB
        Get
            ' The new instance is returned but not stored in _DB. Each read while _DB is Nothing
            ' therefore yields a separate object.
            If IsNothing(_DB) Then
                Return New SoftexSQLDB
            Else
                Return _DB
            End If
        End Get
        Set(value As SoftexSQLDB)
            _DB = value
        End Set
    End Property

    Private _Scode As Integer = 0
    Public Property Scode() As Integer
        Get
            Return _Scode
        End Get
        Set(value As Integer)
            _Scode = value
        End Set
    End Property

    ''' <summary>
    ''' If never assigned, this literal default is the user name passed to the actions log.
    ''' </summary>
    Private _UserName As String = "UserName"
    Public Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(value As String)
            _UserName = value
        End Set
    End Property

    Private _UserBranchCode As Integer = 0
    Public Property UserBranchCode() As Integer
        Get
            Return _UserBranchCode
        End Get
        Set(value As Integer)
            _UserBranchCode = value
        End Set
    End Property

    Private _UserSpecificStore As Integer = 0
    Public Property UserSpecificStore() As Integer
        Get
            Return _UserSpecificStore
        End Get
        Set(value As Integer)
            _UserSpecificStore = value
        End Set
    End Property

    Private Industrial_Key As Boolean = True
    Public Property IndustrialKey() As Boolean
        Get
            Return Industrial_Key
        End Get
        Set(value As Boolean)
            Industrial_Key = value
        End Set
    End Property

    Private _Global_SoftUsersAddOns As SoftUsersAddOns_DAO = Nothing
    Public ReadOnly Property Global_SoftUsersAddOns As SoftUsersAddOns_DAO
        Get
            ' The object is created once, using the connection string and database name at first
            ' access. Changing DB afterwards does not rebuild it.
            If IsNothing(_Global_SoftUsersAddOns) Then _Global_SoftUsersAddOns = New SoftUsersAddOns_DAO(SharedFunctions.GetConStr(), DB.GetDBName())
            Return _Global_SoftUsersAddOns
        End Get
    End Property


End Module
