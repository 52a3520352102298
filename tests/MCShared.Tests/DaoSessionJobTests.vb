Imports MC_Shared
Imports SoftexEngine
Imports Xunit

''' <summary>
''' The DAOs' jobs that read the session's globals (the setup keys, the interface language), so
''' they run in the "Lang" collection, one at a time with the other tests that set them.
''' </summary>
<Collection("Lang")>
Public Class DaoSessionJobTests

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so HostSession runs before every
    ''' test here and not once for the whole class.
    ''' </summary>
    Public Sub New()
        HostSession()
    End Sub

    ''' <summary>Runs Work with these setup keys in place of the loaded ones (K + number, value).</summary>
    Private Shared Sub WithSetupKeys(ByVal Keys As Dictionary(Of SoftexSetupKeys.EnumSoftexKeyValue, String), ByVal Work As Action)
        ' The loaded table is kept so the Finally block can put it back. Without that, the keys
        ' set here would stay in place for every later test that reads the setup.
        Dim Saved As DataTable = SoftexSetupCode.GetSoftexSetupKeysDatatable
        ' The table holds only the keys passed in. While Work runs, any setup key not in the
        ' dictionary is absent; it does not keep its loaded value.
        Dim Tbl As New DataTable("d")
        Tbl.Columns.Add("keyname", GetType(String))
        Tbl.Columns.Add("keyvalue", GetType(String))
        For Each Key In Keys
            ' Each row holds the key's stored name, looked up from its enum value, and the value
            ' as text, matching the two columns added above.
            Tbl.Rows.Add(SoftexSetupKeys.GetKeyName(Key.Key), Key.Value)
        Next
        SoftexSetupCode.SetSoftexSetupDataTable(Tbl)
        ' Restoring in Finally puts the loaded keys back even when an assertion inside Work
        ' throws.
        Try
            Work()
        Finally
            SoftexSetupCode.SetSoftexSetupDataTable(Saved)
        End Try
    End Sub

    ''' <summary>
    ''' Worked example: the identification digits are 29, the item code length is 5, and C1 and C2
    ''' each have length 2. Item 123 with C1 4 and C2 5 then gives 29, 04, 05 and 00123 in that
    ''' order.
    ''' </summary>
    <Fact>
    Public Sub Barcodes_embed_and_give_back_the_item_code_and_its_C1_C2_codes()
        Dim Keys As New Dictionary(Of SoftexSetupKeys.EnumSoftexKeyValue, String) From {
            {SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_C2_EmbeddingMode_Identification_Digits, "29"},
            {SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_C2_EmbeddingMode_MainItemCode_FixedLenght, "5"},
            {SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_Fields_BarCode_FixedLenght, "2"},
            {SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C2_Fields_BarCode_FixedLenght, "2"}}
        ' C1 and C2 first, the item code last.
        WithSetupKeys(Keys, Sub()
                                Dim Code As String = items_DAO.BarCode.Build_C1C2_Embedded_BarCode("123", "4", "5")
                                ' Each part is left-padded with zeros to its fixed length: 4
                                ' becomes 04, 5 becomes 05 and 123 becomes 00123. The full code is
                                ' eleven digits.
                                Assert.Equal("29040500123", Code)
                                Dim Parts As ItemMoves_DAO.EmbeddedBarCode_BreakDown = ItemMoves_DAO.GetC1C2_EmbeddedBarCode_BreakDown(Code)
                                Assert.True(Parts.IsItemFound)
                                ' The breakdown gives the item code back with its padding, as
                                ' 00123, but gives C1 and C2 back as 4 and 5, without their
                                ' leading zeros.
                                Assert.Equal({"00123", "4", "5"}, {Parts.ItemMainCode, CStr(Parts.ItemMoveC1_Code), CStr(Parts.ItemMoveC2_Code)})
                                ' A code without the identifying digits is no embedded code.
                                Assert.False(ItemMoves_DAO.GetC1C2_EmbeddedBarCode_BreakDown("11040500123").IsItemFound)
                            End Sub)
        ' The item code first.
        Keys.Add(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_C2_EmbeddingMode_ShowMainItemCodeFirst, "1")
        ' Keys is the same dictionary with one key added. WithSetupKeys builds a fresh table from
        ' it, so the four keys of the first block still hold here.
        WithSetupKeys(Keys, Sub()
                                Dim Code As String = items_DAO.BarCode.Build_C1C2_Embedded_BarCode("123", "4", "5")
                                ' With the item code first, the order becomes 29, 00123, 04, 05.
                                ' The lengths are unchanged, so the code is again eleven digits.
                                Assert.Equal("29001230405", Code)
                                Dim Parts As ItemMoves_DAO.EmbeddedBarCode_BreakDown = ItemMoves_DAO.GetC1C2_EmbeddedBarCode_BreakDown(Code)
                                ' The breakdown reads the same setup key as the build, so it takes
                                ' the parts in this new order and yields the same three values as
                                ' before.
                                Assert.Equal({"00123", "4", "5"}, {Parts.ItemMainCode, CStr(Parts.ItemMoveC1_Code), CStr(Parts.ItemMoveC2_Code)})
                            End Sub)
    End Sub

    <Fact>
    Public Sub Status_and_category_names_follow_the_language()
        ' Lang is a session global shared with the other tests in the Lang collection. It is saved
        ' here and restored in Finally, so a failed assertion cannot leave it switched.
        Dim Before As Languages = Lang
        Try
            Lang = Languages.English
            ' The lock status lookup takes the language as an argument, while the other three
            ' lookups read the global Lang. Switching the global covers both routes.
            Assert.Equal("Reserved", ClientsItemsLocks_DAO.GetLockStatusName(ClientsItemsLocks_DAO.EnumLockStatus.Locked, Lang))
            Assert.Equal("In Progress", ClientsProjects_DAO.GetProjectStatusName(ClientsProjects_DAO.EnumProjectStatus.Working))
            Assert.Equal("Customs", IMExpMoves_DAO.GetImExpMoveCategoryName(IMExpMoves_DAO.EnumIMExpMoves_Category.Customs))
            Assert.Equal("Delete", MCUsersLogs_DAO.GetEnumActionCategoryName(MCUsersLogs_DAO.EnumActionCategory.Delete))
            ' The same four values are asked for again after the switch, so any change in the
            ' names comes from Lang alone.
            Lang = Languages.Arabic
            Assert.Equal("محجوزة", ClientsItemsLocks_DAO.GetLockStatusName(ClientsItemsLocks_DAO.EnumLockStatus.Locked, Lang))
            Assert.Equal("جارى العمل", ClientsProjects_DAO.GetProjectStatusName(ClientsProjects_DAO.EnumProjectStatus.Working))
            Assert.Equal("جمارك", IMExpMoves_DAO.GetImExpMoveCategoryName(IMExpMoves_DAO.EnumIMExpMoves_Category.Customs))
            Assert.Equal("حذف", MCUsersLogs_DAO.GetEnumActionCategoryName(MCUsersLogs_DAO.EnumActionCategory.Delete))
        Finally
            Lang = Before
        End Try
    End Sub

    <Fact>
    Public Sub CustomFields_load_into_a_property_grid_save_back_and_add_the_missing_templates()
        ' K serves as the entity's side code and as a suffix on the template descriptions, so rows
        ' from this run can be told apart from rows other tests leave in the same tables.
        Dim K As Integer = NewKey(), Entity As SystemEnums.EnumEntityType = SystemEnums.EnumEntityType.Banks
        Dim TextT, BoolT, DateT As Integer
        Using T As New CustomFieldsTemplates_DAO(ConStr, DBName)
            ' Serial 0 makes SaveData add a template, and Added gives back its new serial. The
            ' grid later names each field's item id followed by that serial.
            TextT = Added(T.SaveData(0, Entity, "text field", 1, "colour " & K, CustomFields_DAO.EnumFieldDataType.Text_Type, SystemEnums.EnumStatus.Active, 0))
            BoolT = Added(T.SaveData(0, Entity, "yes/no field", 1, "vip " & K, CustomFields_DAO.EnumFieldDataType.Boolean_Type, SystemEnums.EnumStatus.Active, 0))
            DateT = Added(T.SaveData(0, Entity, "date field", 1, "since " & K, CustomFields_DAO.EnumFieldDataType.Date_Type, SystemEnums.EnumStatus.Active, 0))
        End Using
        Dim Cache As DataTable
        Using T As New CustomFieldsTemplates_DAO(ConStr, DBName)
            ' The cache holds only the three templates just added, picked by serial through
            ' EqualList. Templates stored by other tests therefore stay out of the grid and the
            ' store.
            Cache = T.GetDataTable(New List(Of CustomFieldsTemplates_DAO.EnumColumns) From {
                                   CustomFieldsTemplates_DAO.EnumColumns.Serial, CustomFieldsTemplates_DAO.EnumColumns.Name, CustomFieldsTemplates_DAO.EnumColumns.Description,
                                   CustomFieldsTemplates_DAO.EnumColumns.Datatype, CustomFieldsTemplates_DAO.EnumColumns.Status, CustomFieldsTemplates_DAO.EnumColumns.Entitytype},
                                   New List(Of CustomFieldsTemplates_DAO.Criteria) From {
                                   New CustomFieldsTemplates_DAO.Criteria(CustomFieldsTemplates_DAO.EnumColumns.Serial, SoftexDAO.EnumDataType.ListOfInteger, New List(Of Integer) From {TextT, BoolT, DateT}, SoftexDAO.EnumOperation.EqualList)}).Tables(0)
        End Using
        ' The entity K has two stored fields: colour = red, vip = yes.
        Using F As New CustomFields_DAO(ConStr, DBName)
            ' Only the text and boolean templates get stored values. The date template is left
            ' without one, so that adding templates later has exactly one to add.
            Added(F.SaveData(0, Entity, K, "colour " & K, "red", CustomFields_DAO.EnumFieldDataType.Text_Type, 1, TextT))
            ' The boolean is stored as the text 1 and comes back from the grid as True.
            Added(F.SaveData(0, Entity, K, "vip " & K, "1", CustomFields_DAO.EnumFieldDataType.Boolean_Type, 1, BoolT))
        End Using
        Using Grid As New Telerik.WinControls.UI.RadPropertyGrid
            ' Loading fills the grid from the entity's stored fields only. That is why two items
            ' appear and not three.
            Assert.True(CustomFields_DAO.LoadCustomFields_WithoutExHandling(Grid, K, Entity, Cache))
            Assert.Equal(2, Grid.Items.Count)
            ' Items are found by the name id plus the template serial, the same naming the store
            ' uses below.
            Dim Colour = Grid.Items.First(Function(I) I.Name = "id" & TextT)
            Assert.Equal("red", CStr(Colour.Value))
            Assert.Equal(True, Grid.Items.First(Function(I) I.Name = "id" & BoolT).Value)
            ' The changed value exists only in the grid until one of the saves below writes it.
            Colour.Value = "blue"
            Using Cn As New SqlClient.SqlConnection(ConStr)
                Cn.Open()
                Dim Tr As SqlClient.SqlTransaction = Cn.BeginTransaction()
                ' This save runs inside a transaction on an opened connection. The commit is what
                ' makes blue readable by the query at the end.
                CustomFields_DAO.SaveCustomFields_InTrans_NoExHandling(K, Entity, Grid, ConStr, DBName, Tr, Cache, 1, True)
                Tr.Commit()
            End Using
            ' Saved again with no transaction: the fields are written back, not lost.
            CustomFields_DAO.SaveCustomFields_InTrans_NoExHandling(K, Entity, Grid, ConStr, DBName, Nothing, Cache, 1, True)
            ' The date template is not on the entity yet: adding the templates puts it in the grid's store, once.
            CustomFields_DAO.AddCustomFieldsToRadPropertyGrid(Grid, Entity, Cache)
            ' The second call finds the date template already in the store, so the count below
            ' stays at three.
            CustomFields_DAO.AddCustomFieldsToRadPropertyGrid(Grid, Entity, Cache)
            ' The added templates land in the grid's selected object, a RadPropertyStore, not in
            ' Grid.Items, so the count is taken there.
            Dim Store As Telerik.WinControls.UI.RadPropertyStore = CType(Grid.SelectedObject, Telerik.WinControls.UI.RadPropertyStore)
            Assert.Equal(3, Store.Count)
            ' A store item's label is its template's description, which carries K.
            Assert.Equal("since " & K, Store("id" & DateT).Label)
        End Using
        Using F As New CustomFields_DAO(ConStr, DBName)
            ' Rows are picked by Sidecode K and sorted by their template serial, so the two values
            ' come back in a fixed order.
            Dim Rows As DataTable = F.GetDataTable(New List(Of CustomFields_DAO.EnumColumns) From {CustomFields_DAO.EnumColumns.Customfield, CustomFields_DAO.EnumColumns.Fieldvalue},
                                                   New List(Of CustomFields_DAO.Criteria) From {New CustomFields_DAO.Criteria(CustomFields_DAO.EnumColumns.Sidecode, SoftexDAO.EnumDataType.Int, K, SoftexDAO.EnumOperation.Equal)},
                                                   SortColumns:=New List(Of CustomFields_DAO.SortColumn) From {New CustomFields_DAO.SortColumn(CustomFields_DAO.EnumColumns.Customfield)}).Tables(0)
            ' Only two rows after two saves shows that both saves updated the stored rows; neither
            ' added new ones.
            Assert.Equal({"blue", "1"}, Rows.Rows.Cast(Of DataRow)().Select(Function(R) CStr(R("Fieldvalue"))).ToArray())
        End Using
    End Sub

End Class

''' <summary>
''' Runs alone, after the parallel tests: it switches the process to the web environment, which
''' every DAO's LogError and the shared connection string read.
''' </summary>
<CollectionDefinition("Web", DisableParallelization:=True)>
Public Class WebCollection
End Class

''' <summary>
''' This class sits in the Web collection, whose definition turns off parallel running. That keeps
''' the process-wide web flags set below from reaching tests running at the same time.
''' </summary>
<Collection("Web")>
Public Class DaoWebTests

    Public Sub New()
        HostSession()
    End Sub

    <Fact>
    Public Sub On_the_web_a_DAO_error_goes_to_the_exception_log()
        ' This counts logged errors from the DAO library that mention Banks.LoadItem. The test
        ' compares counts before and after, because older rows may already be in the log.
        Dim Logged = Function() CInt(Scalar("select count(*) from ExceptionsLog where Source='ActionsLog DLL' and Description like '%Banks.LoadItem%'"))
        Dim Before As Integer = Logged()
        ' A database without the Banks table: LoadItem fails and logs.
        Dim NoTables As New SqlClient.SqlConnectionStringBuilder(ConStr) With {.InitialCatalog = "DaoNoTables"}
        ' A minimal HttpContext is built so that code reading HttpContext.Current finds a request,
        ' a response and, after the next call, a session.
        Dim Ctx As New Web.HttpContext(New Web.HttpRequest("", "http://localhost/", ""), New Web.HttpResponse(New IO.StringWriter()))
        ' Without session state attached, Ctx.Session would have nowhere to hold the SessionInfo
        ' set below.
        Web.SessionState.SessionStateUtility.AddHttpSessionStateToContext(Ctx, New Web.SessionState.HttpSessionStateContainer("dao", New Web.SessionState.SessionStateItemCollection(), New Web.HttpStaticObjectsCollection(), 10, True,
                                                                          Web.HttpCookieMode.UseCookies, Web.SessionState.SessionStateMode.InProc, False))
        ' The session carries the server name, the database name and the database type for the web
        ' path to read.
        Ctx.Session("SessionInfo") = New ActionsLog.WebAccess.SessionInfo With {.Server = StartupRoutines.DB.ServerName, .DbName = DBName, .DBType = ActionsLog.WebAccess.EnumDBType.MarketControl}
        Web.HttpContext.Current = Ctx
        ' The events log is initialized for the web before the flags are turned on and before the
        ' failing DAO call runs.
        ActionsLog.Initilization.Initialize_EventsLog(StartupRoutines.DB, 1, "web", Nothing)
        ActionsLog.WebAccess.Working_Under_WebEnvironment = True
        MC_Shared.WebAccess.Working_Under_WebEnvironment = True
        Try
            Using D As New Banks_DAO(NoTables.ConnectionString, "DaoNoTables")
                ' LoadItem gives back Nothing here because its query fails: DaoNoTables has no
                ' Banks table.
                Assert.Null(D.LoadItem(1))
            End Using
        Finally
            ' The flags and the current context are reset in Finally, so a failure above cannot
            ' leave later tests running as web code.
            MC_Shared.WebAccess.Working_Under_WebEnvironment = False
            ActionsLog.WebAccess.Working_Under_WebEnvironment = False
            Web.HttpContext.Current = Nothing
        End Try
        ' Exactly one more matching row than before shows the failure was logged once.
        Assert.Equal(Before + 1, Logged())
    End Sub

End Class
