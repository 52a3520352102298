Imports SoftexDB.Database_Class
Imports Telerik.WinControls.UI
Public Class MCBaseForm

    ''' <summary>
    ''' Maps an entity-type value to the cached table getter for that type, passing ForceLoadFromDB
    ''' on as that getter's reload flag. Each mapped call therefore returns the same instance-level
    ''' cache that the direct getter uses. Types without a mapped getter fall through to Nothing, so
    ''' callers must handle a Nothing result.
    ''' </summary>
    Public Function GetEntityCacheTable(ByVal EnType_ As MC_Shared.SystemEnums.EnumEntityType, Optional ByVal ForceLoadFromDB As Boolean = False) As DataTable
        If IsNothing(EnType_) Then Return Nothing
        ' Each Case calls a parameterized property or function with the reload flag. With the flag
        ' False, a table already loaded on this form instance is returned without another load.
        Select Case EnType_
            Case SystemEnums.EnumEntityType.Activites_Analysis
                Return GetActivities(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Areas
                Return GetAreas(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Banks
                Return GetBanks(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Branches
                Return GetBranches(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Cities
                Return GetCities(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Clients
                Return GetClients(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.CostCenter
                Return GetCC(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Ctypes_Clients
                Return GetCtypes(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Etypes
                Return GetEtypes(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Items
                Return GetItems(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.ITypes
                Return GetItypes(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.MainGroups_Items
                Return GetMainGroups(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Safes
                Return GetSafes(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.SalesMen
                Return GetSalesMen(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Stores
                Return Getstores(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.SubGroups_Items
                Return GetSubGroups(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Suppliers
                Return GetSuppliers(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Vehicles
                Return GetVehicles(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Factories
                Return GetFactories(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.Fixed_Assets
                Return GetFixedAssets(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.ItemMoves_C1
                Return GetItemMoves_C1_Colors(ForceLoadFromDB)
            Case SystemEnums.EnumEntityType.ItemMoves_C2
                Return GetItemMoves_C2_Sizes(ForceLoadFromDB)
            ' Every entity type from here to Storage_WareHouseReciepts has no cache getter wired
            ' in this method and yields Nothing. This holds even where a separate getter exists,
            ' such as GetResourcesOfOperation, GetRestaurants_Outlets, GetWorkers, GetDebitors and
            ' GetCreditors.
            Case SystemEnums.EnumEntityType.Resources_of_Operation
                Return Nothing
            Case SystemEnums.EnumEntityType.Import_LCs
                Return Nothing
            Case SystemEnums.EnumEntityType.Import_Etypes
                Return Nothing
            Case SystemEnums.EnumEntityType.Import_Containers
                Return Nothing
            Case SystemEnums.EnumEntityType.Restaurant_Outlets
                Return Nothing
            Case SystemEnums.EnumEntityType.Documents
                Return Nothing
            Case SystemEnums.EnumEntityType.ClientsSubscriptions
                Return Nothing
            Case SystemEnums.EnumEntityType.Workers
                Return Nothing
            Case SystemEnums.EnumEntityType.Restaurants_Tables
                Return Nothing
            Case SystemEnums.EnumEntityType.Restaurants_OrderItem
                Return Nothing
            Case SystemEnums.EnumEntityType.ClientsAssets
                Return Nothing
            Case SystemEnums.EnumEntityType.ClientsAssets_and_Projects_Log
                Return Nothing
            Case SystemEnums.EnumEntityType.EmailConnectors
                Return Nothing
            Case SystemEnums.EnumEntityType.ClientsAssetsCategories
                Return Nothing
            Case SystemEnums.EnumEntityType.ClientsProjects
                Return Nothing
            Case SystemEnums.EnumEntityType.ClientsProjectsMileStones
                Return Nothing
            Case SystemEnums.EnumEntityType.RentalContracts
                Return Nothing
            Case SystemEnums.EnumEntityType.Maintenance_Reports
                Return Nothing
            Case SystemEnums.EnumEntityType.SafeMoves_Vouchers
                Return Nothing
            Case SystemEnums.EnumEntityType.BankMoves_Vouchers
                Return Nothing
            Case SystemEnums.EnumEntityType.Debitors
                Return Nothing
            Case SystemEnums.EnumEntityType.Creditors
                Return Nothing
            Case SystemEnums.EnumEntityType.AccountingBook
                Return Nothing
            Case SystemEnums.EnumEntityType.Storage_WareHouseReciepts
                Return Nothing
            ' Any enum value not listed above also yields Nothing rather than raising an error.
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Lazily loads the CRM groups list from OfflineStorageModule on first use, or again when
    ''' Reload is True. Later calls return the same cached DataTable instance.
    ''' </summary>
    Protected Function GetDataLists_Groups_CRM(Optional ByVal Reload As Boolean = False) As DataTable
        ' OrElse short-circuits, so the Reload flag is only checked once a table is already
        ' cached.
        If IsNothing(DataLists_GroupsTbl) OrElse Reload Then
            DataLists_GroupsTbl = OfflineStorageModule.GetContacts_GroupsTbl_DataLists_CRM
        End If
        Return DataLists_GroupsTbl
    End Function

    ''' <summary>
    ''' Same lazy-load pattern as the groups list, backed by DataLists_SourcesTBL.
    ''' </summary>
    Protected Function GetDataLists_Sources_CRM(Optional ByVal Reload As Boolean = False) As DataTable
        If IsNothing(DataLists_SourcesTBL) OrElse Reload Then
            DataLists_SourcesTBL = OfflineStorageModule.GetContacts_SourcesTbl_DataLists_CRM
        End If
        Return DataLists_SourcesTBL
    End Function

    ''' <summary>
    ''' Same lazy-load pattern, backed by DataLists_ProductsTBL.
    ''' </summary>
    Protected Function GetDataLists_Products_CRM(Optional ByVal Reload As Boolean = False) As DataTable
        If IsNothing(DataLists_ProductsTBL) OrElse Reload Then
            DataLists_ProductsTBL = OfflineStorageModule.GetContacts_ProductsTbl_DataLists_CRM
        End If
        Return DataLists_ProductsTBL
    End Function

    ''' <summary>
    ''' Same lazy-load pattern, backed by DataLists_StagesTBL.
    ''' </summary>
    Protected Function GetDataLists_Stages_CRM(Optional ByVal Reload As Boolean = False) As DataTable
        If IsNothing(DataLists_StagesTBL) OrElse Reload Then
            DataLists_StagesTBL = OfflineStorageModule.GetContacts_StagesTbl_DataLists_CRM
        End If
        Return DataLists_StagesTBL
    End Function

    ''' <summary>
    ''' Same lazy-load pattern, backed by DataLists_EventsTyptesTBL, which is declared next to the
    ''' account-managers field below.
    ''' </summary>
    Protected Function GetDataLists_EventsTypes_CRM(Optional ByVal Reload As Boolean = False) As DataTable
        If IsNothing(DataLists_EventsTyptesTBL) OrElse Reload Then
            DataLists_EventsTyptesTBL = OfflineStorageModule.GetContacts_EventsTypes_DataLists_CRM
        End If
        Return DataLists_EventsTyptesTBL
    End Function

    ''' <summary>
    ''' Caches the full property-bag table for all CRM data lists. The per-list method below filters
    ''' this cache instead of loading again.
    ''' </summary>
    Protected Function GetDataLists_PropertyBags_CRM(Optional ByVal Reload As Boolean = False) As DataTable
        If IsNothing(PropertyBagsTbl) OrElse Reload Then
            PropertyBagsTbl = OfflineStorageModule.GetContacts_PropertyBagsTbl_DataLists_CRM
        End If
        Return PropertyBagsTbl
    End Function

    ''' <summary>
    ''' Returns only the property-bag rows whose DataList column equals the given id. For example, 7
    ''' builds the row filter "DataList = 7".
    ''' </summary>
    Protected Function GetDataLists_PropertyBags_CRM_ForSpecificDataList(ByVal DataList_ As Integer) As DataTable
        ' Passes False so the shared cache is reused and never reloaded here. ToTable produces a
        ' new DataTable, so callers can change the result without touching PropertyBagsTbl.
        Return New DataView(GetDataLists_PropertyBags_CRM(False), "DataList = " & DataList_, "", DataViewRowState.CurrentRows).ToTable
    End Function

    ''' <summary>
    ''' Has no reload flag, so the books list is loaded once per form instance and stays cached for
    ''' the form's lifetime.
    ''' </summary>
    Protected Function GetDataLists_BooksList_CRM() As DataTable
        If IsNothing(DataLists_BooksListTBL) Then
            DataLists_BooksListTBL = OfflineStorageModule.GetContacts_DataListsTbl_DataLists_CRM
        End If
        Return DataLists_BooksListTBL
    End Function

    ''' <summary>
    ''' Returns the workers table sorted by the name column as a fresh copy. Sorting a copy leaves
    ''' the order of the shared _Workers cache unchanged.
    ''' </summary>
    Protected ReadOnly Property GetCollectors_Employees(Optional ByVal _LoadFromDB As Boolean = False) As DataTable
        Get
            ' The reload flag is forwarded to GetWorkers, so True here also refreshes the cache
            ' that GetWorkers and other callers see.
            Using Dv As New DataView(GetWorkers(_LoadFromDB))
                Dv.Sort = "name"
                Return Dv.ToTable
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Holds on to the workers table reference from its first call. If GetWorkers later reloads,
    ''' this field keeps pointing at the earlier table.
    ''' </summary>
    Protected Function GetDataLists_AccountMnagers_CRM() As DataTable
        If IsNothing(DataList_AccountManagersTbl) Then
            DataList_AccountManagersTbl = GetWorkers(False)
        End If
        Return DataList_AccountManagersTbl
    End Function

    ''' <summary>
    ''' Backing cache for GetDataLists_AccountMnagers_CRM. Nothing means the table has not been
    ''' fetched yet.
    ''' </summary>
    Dim DataList_AccountManagersTbl As DataTable = Nothing
    Dim DataLists_EventsTyptesTBL As DataTable = Nothing
#Region "Commodities Common Freight Setup"
    ''' <summary>
    ''' Caches the whole freight definitions table once, then filters it on every call by side type
    ''' and sorts it by name. A reload refreshes the cache for all side types at once.
    ''' </summary>
    Protected Function GetFreightCategoriesDefinitions(ByVal ContentType_ As SystemEnums.EnumFreightCommonSetupEntities, Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        If IsNothing(FreightCategoriesDefinitions) Or LoadFromDB_ Then
            FreightCategoriesDefinitions = OfflineStorageModule.GetFreightCategoriesDefinitionsTBL
        End If
        ' The row filter uses the enum's integer value. If the enum member is 2, the filter
        ' becomes "sidetype=2". ToTable returns a copy, so callers cannot alter the cached table
        ' through the result.
        Using Dv As New DataView(FreightCategoriesDefinitions, "sidetype=" & CInt(ContentType_), "name", DataViewRowState.CurrentRows)
            Return Dv.ToTable
        End Using
    End Function
    ''' <summary>
    ''' Lazily cached package-types table, refreshed when LoadFromDB_ is True.
    ''' </summary>
    Protected Function GetFreightPackageTypes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        If IsNothing(FrieghtPackageTypes) Or LoadFromDB_ Then
            FrieghtPackageTypes = OfflineStorageModule.GetFreightPackageTypesTBL
        End If
        Return FrieghtPackageTypes
    End Function
    ''' <summary>
    ''' Unfiltered cache shared by every side-type query in GetFreightCategoriesDefinitions.
    ''' </summary>
    Private FreightCategoriesDefinitions As DataTable
    Private FrieghtPackageTypes As DataTable
    ''' <summary>
    ''' Lazily cached store locations, loaded through OfflineStorageModule with a False argument.
    ''' </summary>
    Protected Function GetStoresLocations(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        If IsNothing(StoresLocations) Or LoadFromDB_ Then
            StoresLocations = OfflineStorageModule.GetStoresLocationsTBL(False)
        End If
        Return StoresLocations
    End Function

    ''' <summary>
    ''' Lazily cached store zones. It follows the same pattern and argument as GetStoresLocations.
    ''' </summary>
    Protected Function GetStoresZones(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        If IsNothing(StoresZones) Or LoadFromDB_ Then
            StoresZones = OfflineStorageModule.GetStoresZonesTBL(False)
        End If
        Return StoresZones
    End Function

    ''' <summary>
    ''' Backing caches for the two store getters above. Nothing means not yet loaded.
    ''' </summary>
    Private StoresZones As DataTable
    Private StoresLocations As DataTable
    ''' <summary>
    ''' Shortcut for the goods-type slice of the freight definitions. It shares that method's cache
    ''' and reload behaviour.
    ''' </summary>
    Protected Function GetCommoditiesContentsTypes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Return GetFreightCategoriesDefinitions(SystemEnums.EnumFreightCommonSetupEntities.Commodity_GoodsType, LoadFromDB_)
    End Function
#End Region
#Region "Etypes Description Definitions"
    ''' <summary>
    ''' Cached Etypes categories table. The setter lets a form swap in a table it has edited, and
    ''' setting Nothing makes the next read load it again.
    ''' </summary>
    Protected Property GetEtypesCategories(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            ' Or evaluates both operands. Either a True flag or an empty cache triggers the load.
            If LoadFromDB_ Or IsNothing(_EtypesCategories) Then
                _EtypesCategories = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.Etypes_Categories, False)
            End If
            Return _EtypesCategories
        End Get
        Set(ByVal value As DataTable)
            _EtypesCategories = value
        End Set
    End Property
    ''' <summary>
    ''' Backing cache for GetEtypesCategories.
    ''' </summary>
    Private _EtypesCategories As DataTable

    ''' <summary>
    ''' Backing cache for GetDataLists_BooksList_CRM, which never reloads it.
    ''' </summary>
    Private DataLists_BooksListTBL As DataTable

    ''' <summary>
    ''' Backing caches for the CRM data-list getters near the top of the class. Each stays Nothing
    ''' until its getter first runs.
    ''' </summary>
    Private DataLists_GroupsTbl As DataTable
    Private DataLists_SourcesTBL As DataTable
    Private DataLists_ProductsTBL As DataTable
    Private DataLists_StagesTBL As DataTable
    Private PropertyBagsTbl As DataTable
#End Region

#Region "CustomFields Templates DataTables"
    ''' <summary>
    ''' Cached custom-field templates table. It uses the same load-or-reuse rule and settable cache
    ''' as the other property getters.
    ''' </summary>
    Protected Property GetCustomFieldsTemplates(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If LoadFromDB_ Or IsNothing(_CustomFieldsTemplates) Then
                _CustomFieldsTemplates = OfflineStorageModule.GetCustomFieldsTemplatesTBL
            End If
            Return _CustomFieldsTemplates
        End Get
        Set(ByVal value As DataTable)
            _CustomFieldsTemplates = value
        End Set
    End Property
    Private _CustomFieldsTemplates As DataTable
#End Region


#Region "Restaurants Tables"
    ''' <summary>
    ''' Cached restaurant tables list. Assigning through the setter replaces the cache, and
    ''' assigning Nothing forces a reload on the next read.
    ''' </summary>
    Protected Property GetRestaurants_Tables(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(Restaurants_Tables) Or LoadFromDB_ Then
                Restaurants_Tables = OfflineStorageModule.GetRestaurants_TablesTBL
            End If
            Return Restaurants_Tables
        End Get
        Set(ByVal value As DataTable)
            Restaurants_Tables = value
        End Set
    End Property
    Private Restaurants_Tables As DataTable
#End Region
    ''' <summary>
    ''' Cached restaurant outlets, loaded as a generic entity table through GetEntitiesTbl with
    ''' False as its second argument.
    ''' </summary>
    Protected Property GetRestaurants_Outlets(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Restaurants_Outlets) Or LoadFromDB_ Then
                _Restaurants_Outlets = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.Restaurant_Outlets, False)
            End If
            Return _Restaurants_Outlets
        End Get
        Set(ByVal value As DataTable)
            _Restaurants_Outlets = value
        End Set
    End Property
    Private _Restaurants_Outlets As DataTable

#Region "Contries and Code Contracts"
    ''' <summary>
    ''' Cached countries table, loaded once per form unless a reload is asked for.
    ''' </summary>
    Protected Property GetCountries(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Countries) Or LoadFromDB_ Then
                _Countries = OfflineStorageModule.GetCountriesTbl
            End If
            Return _Countries
        End Get
        Set(ByVal value As DataTable)
            _Countries = value
        End Set
    End Property
    Private _Countries As DataTable
    ''' <summary>
    ''' Cached ImContracts table, loaded through OfflineStorageModule.GetImContracts.
    ''' </summary>
    Protected Property GetImContracts(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_ImContracts) Or LoadFromDB_ Then
                _ImContracts = OfflineStorageModule.GetImContracts
            End If
            Return _ImContracts
        End Get
        Set(ByVal value As DataTable)
            _ImContracts = value
        End Set
    End Property
    Private _ImContracts As DataTable
    ''' <summary>
    ''' Cached Import_Etypes entity table. GetEntityCacheTable does not route to it, so it is
    ''' reached only through this property.
    ''' </summary>
    Protected Property GetIM_Etypes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Import_Etypes) Or LoadFromDB_ Then
                _Import_Etypes = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.Import_Etypes, False)
            End If
            Return _Import_Etypes
        End Get
        Set(ByVal value As DataTable)
            _Import_Etypes = value
        End Set
    End Property
    Private _Import_Etypes As DataTable
#End Region

#Region "Transportations: Routes"
    ''' <summary>
    ''' Cached routes table. The reload flag is checked first, but Or still evaluates both
    ''' conditions.
    ''' </summary>
    Protected Property GetRoutes(Optional ByVal LoadfromDB_ As Boolean = False) As DataTable
        Get
            If LoadfromDB_ Or IsNothing(_Routes) Then
                _Routes = OfflineStorageModule.GetRoutesTBL
            End If
            Return _Routes
        End Get
        Set(ByVal value As DataTable)
            _Routes = value
        End Set
    End Property
    Private _Routes As DataTable
#End Region


#Region "Resources_of_Operation"
    ''' <summary>
    ''' Cached Resources_of_Operation entity table, reachable directly even though
    ''' GetEntityCacheTable returns Nothing for that type.
    ''' </summary>
    Protected Property GetResourcesOfOperation(Optional ByVal LoadfromDB_ As Boolean = False) As DataTable
        Get
            If LoadfromDB_ Or IsNothing(_Resources_of_Operation) Then
                _Resources_of_Operation = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.Resources_of_Operation, False)
            End If
            Return _Resources_of_Operation
        End Get
        Set(ByVal value As DataTable)
            _Resources_of_Operation = value
        End Set
    End Property
    Private _Resources_of_Operation As DataTable
#End Region


#Region "Fixed Assets"
    ''' <summary>
    ''' Cached fixed-assets table. GetEntityCacheTable's Fixed_Assets case routes here.
    ''' </summary>
    Protected Property GetFixedAssets(Optional ByVal LoadfromDB_ As Boolean = False) As DataTable
        Get
            If LoadfromDB_ Or IsNothing(_FixedAssets) Then
                _FixedAssets = OfflineStorageModule.GetFixedAssetsTBL()
            End If
            Return _FixedAssets
        End Get
        Set(ByVal value As DataTable)
            _FixedAssets = value
        End Set
    End Property
    Private _FixedAssets As DataTable
    ''' <summary>
    ''' Cached fixed-asset types, kept separately from the assets themselves.
    ''' </summary>
    Protected Property GetFixedAssetsTypes(Optional ByVal LoadfromDB_ As Boolean = False) As DataTable
        Get
            If LoadfromDB_ Or IsNothing(_FixedAssetsTypes) Then
                _FixedAssetsTypes = OfflineStorageModule.GetFixedAssetsTypesTBL()
            End If
            Return _FixedAssetsTypes
        End Get
        Set(ByVal value As DataTable)
            _FixedAssetsTypes = value
        End Set
    End Property
    Private _FixedAssetsTypes As DataTable
#End Region
    ''' <summary>
    ''' Cached login table for the current StartupRoutines.Scode. The cache is not keyed by that
    ''' value, so a table loaded for one Scode is returned until a reload or a setter call.
    ''' </summary>
    Protected Property GetSoftexSysLogins(Optional ByVal LoadfromDB_ As Boolean = False) As DataTable
        Get
            If LoadfromDB_ Or IsNothing(_SoftexSysLogins) Then
                _SoftexSysLogins = OfflineStorageModule.GetSoftexSysLogins(StartupRoutines.Scode)
            End If
            Return _SoftexSysLogins
        End Get
        Set(ByVal value As DataTable)
            _SoftexSysLogins = value
        End Set
    End Property
    Private _SoftexSysLogins As DataTable
    ''' <summary>
    ''' Cached item packs table with the usual reload flag and settable cache.
    ''' </summary>
    Protected Property GetItemsPacks(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If LoadFromDB_ Or IsNothing(_ItemsPacks) Then
                _ItemsPacks = OfflineStorageModule.GetItemsPacksTbl()
            End If
            Return _ItemsPacks
        End Get
        Set(ByVal value As DataTable)
            _ItemsPacks = value
        End Set
    End Property
    Private _ItemsPacks As DataTable
    ''' <summary>
    ''' Backing caches for the C1 and C2 item-move getters further down. The second field backs
    ''' GetItemMoves_C2_Sizes.
    ''' </summary>
    Private _ItemMoves_C1_Colors As DataTable
    Private _ItemMoves_C2_Colors As DataTable
    ''' <summary>
    ''' Cached alternative item codes, fetched through ItemAccount rather than OfflineStorageModule.
    ''' </summary>
    Protected Property GetAlternativeItemCodes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If LoadFromDB_ Or IsNothing(_AlternativeCodes) Then
                _AlternativeCodes = ItemAccount.GetItemAlternativeCodesDataTable(0)
            End If
            Return _AlternativeCodes
        End Get
        Set(ByVal value As DataTable)
            _AlternativeCodes = value
        End Set
    End Property
    Private _AlternativeCodes As DataTable
    ''' <summary>
    ''' Cached visa types table.
    ''' </summary>
    Protected Property GetVisaTypes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_VisaTypes) Or LoadFromDB_ Then
                _VisaTypes = OfflineStorageModule.GetVisaTypesTBL
            End If
            Return _VisaTypes
        End Get
        Set(ByVal value As DataTable)
            _VisaTypes = value
        End Set
    End Property
    Private _VisaTypes As DataTable
    ''' <summary>
    ''' Returns the sales men whose issupervisor column equals 1, sorted by name, as a new table.
    ''' </summary>
    Protected ReadOnly Property GetSalesMenSupervisors(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            ' Shares the _SalesMen cache with GetSalesMen. A reload requested here also replaces
            ' the table that GetSalesMen returns.
            If IsNothing(_SalesMen) Or LoadFromDB_ Then
                _SalesMen = OfflineStorageModule.GetSalesMenTbl
            End If
            ' Filtering a DataView and calling ToTable leaves the shared cache unfiltered and
            ' unsorted for other callers.
            Using Dv As New DataView(_SalesMen, "issupervisor=1", "name", DataViewRowState.CurrentRows)
                Return Dv.ToTable
            End Using
        End Get
    End Property
    ''' <summary>
    ''' Cache shared by GetSalesMenSupervisors and GetSalesMen.
    ''' </summary>
    Private _SalesMen As DataTable
    ''' <summary>
    ''' Full sales-men cache. Its setter also changes what GetSalesMenSupervisors filters on its
    ''' next read.
    ''' </summary>
    Protected Property GetSalesMen(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_SalesMen) Or LoadFromDB_ Then
                _SalesMen = OfflineStorageModule.GetSalesMenTbl
            End If
            Return _SalesMen
        End Get
        Set(ByVal value As DataTable)
            _SalesMen = value
        End Set
    End Property

    ''' <summary>
    ''' Cached stores table, loaded with a False argument to GetStoresTbl.
    ''' </summary>
    Protected Property Getstores(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Stores) Or LoadFromDB_ Then
                ' The LoadFromDB_ flag only decides whether to fetch again here. It is not
                ' forwarded to GetStoresTbl.
                _Stores = OfflineStorageModule.GetStoresTbl(False)
            End If
            Return _Stores
        End Get
        Set(ByVal value As DataTable)
            _Stores = value
        End Set
    End Property
    Private _Stores As DataTable

#Region "Products Stages Definitions"
    ''' <summary>
    ''' Has no reload flag, so only the setter (for example setting Nothing) can make it load again.
    ''' </summary>
    Protected Property GetProdStages() As DataTable
        Get
            If IsNothing(ProdStagesTbl) Then
                ProdStagesTbl = OfflineStorageModule.GetProdStagesTbl()
            End If
            Return ProdStagesTbl
        End Get
        Set(ByVal value As DataTable)
            ProdStagesTbl = value
        End Set
    End Property
    Private ProdStagesTbl As DataTable
#End Region

    ''' <summary>
    ''' Cached factory maintenance types, loaded as a generic entity table.
    ''' </summary>
    Protected Property GetFactories_MaintenanceTypes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_MaintenanceTypesCache) Or LoadFromDB_ Then
                _MaintenanceTypesCache = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.Industrial_Factories_MaintenanceTypes, False)
            End If
            Return _MaintenanceTypesCache
        End Get
        Set(ByVal value As DataTable)
            _MaintenanceTypesCache = value
        End Set
    End Property
    Private _MaintenanceTypesCache As DataTable

    ''' <summary>
    ''' Cached production shifts table.
    ''' </summary>
    Protected Property GetProdShifts(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_ProdShifts) Or LoadFromDB_ Then
                _ProdShifts = OfflineStorageModule.GetProdShiftsTBL
            End If
            Return _ProdShifts
        End Get
        Set(ByVal value As DataTable)
            _ProdShifts = value
        End Set
    End Property
    Private _ProdShifts As DataTable

    ''' <summary>
    ''' Cached cost centers. Unlike the sibling getters, this one forwards the reload flag as
    ''' GetEntitiesTbl's second argument instead of passing False.
    ''' </summary>
    Protected Property GetCC(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_CC) Or LoadFromDB_ Then
                _CC = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.CostCenter, LoadFromDB_)
            End If
            Return _CC
        End Get
        Set(ByVal value As DataTable)
            _CC = value
        End Set
    End Property
    Private _CC As DataTable
    ''' <summary>
    ''' Cached activities-analysis entities. GetEntityCacheTable's Activites_Analysis case routes
    ''' here.
    ''' </summary>
    Protected Property GetActivities(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Activities) Or LoadFromDB_ Then
                _Activities = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.Activites_Analysis, False)
            End If
            Return _Activities
        End Get
        Set(ByVal value As DataTable)
            _Activities = value
        End Set
    End Property
    Private _Activities As DataTable
    Private _Accounts As DataTable

    ''' <summary>
    ''' Cached ItemMoves_C1 entity table, routed from GetEntityCacheTable's ItemMoves_C1 case.
    ''' </summary>
    Protected Property GetItemMoves_C1_Colors(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_ItemMoves_C1_Colors) Or LoadFromDB_ Then
                _ItemMoves_C1_Colors = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.ItemMoves_C1, False)
            End If
            Return _ItemMoves_C1_Colors
        End Get
        Set(ByVal value As DataTable)
            _ItemMoves_C1_Colors = value
        End Set
    End Property
    ''' <summary>
    ''' Cached ItemMoves_C2 entity table, stored in the _ItemMoves_C2_Colors field declared above.
    ''' </summary>
    Protected Property GetItemMoves_C2_Sizes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_ItemMoves_C2_Colors) Or LoadFromDB_ Then
                _ItemMoves_C2_Colors = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.ItemMoves_C2, False)
            End If
            Return _ItemMoves_C2_Colors
        End Get
        Set(ByVal value As DataTable)
            _ItemMoves_C2_Colors = value
        End Set
    End Property
    ''' <summary>
    ''' Cached Etypes table loaded through GetetypesTbl.
    ''' </summary>
    Protected Property GetEtypes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Etypes) Or LoadFromDB_ Then
                _Etypes = OfflineStorageModule.GetetypesTbl
            End If
            Return _Etypes
        End Get
        Set(ByVal value As DataTable)
            _Etypes = value
        End Set
    End Property
    Private _Etypes As DataTable

    ''' <summary>
    ''' Cached soft users table.
    ''' </summary>
    Protected Property GetSoftUsers(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_SoftUsers) Or LoadFromDB_ Then
                _SoftUsers = OfflineStorageModule.GetsoftUsersTbl
            End If
            Return _SoftUsers
        End Get
        Set(ByVal value As DataTable)
            _SoftUsers = value
        End Set
    End Property
    Private _SoftUsers As DataTable
    ''' <summary>
    ''' Cached items table. When the barcode C1/C2 embedding setup key exists, an extra emb_code
    ''' column is added and filled right after loading.
    ''' </summary>
    Protected Property GetItems(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Items) Or LoadFromDB_ Then
                ' The extra column is built only inside this load branch. A table injected through
                ' the setter keeps whatever columns it already has.
                _Items = OfflineStorageModule.GetItemsTbl("", "", False, False)

                ' Only checks that the key exists; its value is read on the next line.
                If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_Enable_C1_C2_Embedding_While_ProcessingCode) Then
                    ' Val returns 0 for a missing or non-numeric value. In that case every row's
                    ' emb_code is simply a copy of its code.
                    Dim FixedCodeLen As Integer = CInt(Val(SoftexSetupKeys.GetKeyValue(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_C2_EmbeddingMode_MainItemCode_FixedLenght)))

                    ' Adds emb_code to the freshly loaded table. Because the column is added once
                    ' per load, each reload starts from a new table without it.
                    With _Items.Columns
                        .Add("emb_code", GetType(String))
                    End With
                    ' BeginLoadData suspends notifications, index maintenance and constraints
                    ' while every row is written, and EndLoadData restores them.
                    _Items.BeginLoadData()
                    Dim Row As DataRow
                    For Each Row In _Items.Rows
                        ' With FixedCodeLen 6, code "1234" (length 4) goes to
                        ' CompleteBarCodeStringLen("1234", "6", "0"). Code "123456", or any code
                        ' when FixedCodeLen is 0, is copied unchanged.
                        If FixedCodeLen <> 0 AndAlso Row("code").ToString.Length < FixedCodeLen Then
                            Row("emb_code") = items_DAO.BarCode.CompleteBarCodeStringLen(CStr(Row("code")), CStr(FixedCodeLen), "0")
                        Else
                            Row("emb_code") = Row("code")
                        End If
                    Next
                    ' EndLoadData turns constraint checking back on, so any constraint violation
                    ' would surface here.
                    _Items.EndLoadData()
                    ' Marks the computed values as unchanged, so the new column does not make
                    ' every row appear modified to later update logic.
                    _Items.AcceptChanges()
                End If
            End If
            Return _Items
        End Get
        Set(ByVal value As DataTable)
            _Items = value
        End Set
    End Property
    Private _Items As DataTable
    ''' <summary>
    ''' Cached safes table.
    ''' </summary>
    Protected Property GetSafes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Safes) Or LoadFromDB_ Then
                _Safes = OfflineStorageModule.GetSafesTbl
            End If
            Return _Safes
        End Get
        Set(ByVal value As DataTable)
            _Safes = value
        End Set
    End Property
    Private _Safes As DataTable
    ''' <summary>
    ''' Cached clients table, loaded through GetClientsTbl with an EnumEncryptionMethod value built
    ''' from the integer 1.
    ''' </summary>
    Protected Property GetClients(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Clients) Or LoadFromDB_ Then
                _Clients = OfflineStorageModule.GetClientsTbl(CType(1, SoftexEngine.DifferentialCache.EnumEncryptionMethod))
            End If
            Return _Clients
        End Get
        Set(ByVal value As DataTable)
            _Clients = value
        End Set
    End Property
    Private _Clients As DataTable
    ''' <summary>
    ''' Cached suppliers table.
    ''' </summary>
    Protected Property GetSuppliers(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Suppliers) Or LoadFromDB_ Then
                _Suppliers = OfflineStorageModule.GetsuppliersTbl
            End If
            Return _Suppliers
        End Get
        Set(ByVal value As DataTable)
            _Suppliers = value
        End Set
    End Property
    Private _Suppliers As DataTable
    ''' <summary>
    ''' Cached loans table.
    ''' </summary>
    Protected Property GetLoans(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Loans) Or LoadFromDB_ Then
                _Loans = OfflineStorageModule.GetloansTbl
            End If
            Return _Loans
        End Get
        Set(ByVal value As DataTable)
            _Loans = value
        End Set
    End Property
    Private _Loans As DataTable

    ''' <summary>
    ''' Cached drawers table.
    ''' </summary>
    Protected Property GetDrawers(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Drawers) Or LoadFromDB_ Then
                _Drawers = OfflineStorageModule.GetdrawersTbl
            End If
            Return _Drawers
        End Get
        Set(ByVal value As DataTable)
            _Drawers = value
        End Set
    End Property
    Private _Drawers As DataTable
    Private _Stations As DataTable
    ''' <summary>
    ''' Cached stations table, backed by the _Stations field declared just above.
    ''' </summary>
    Protected Property GetStations(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Stations) Or LoadFromDB_ Then
                _Stations = OfflineStorageModule.GetstationsTbl
            End If
            Return _Stations
        End Get
        Set(ByVal value As DataTable)
            _Stations = value
        End Set
    End Property
    Private _Itypes As DataTable
    ''' <summary>
    ''' Cached item types table, backed by _Itypes.
    ''' </summary>
    Protected Property GetItypes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Itypes) Or LoadFromDB_ Then
                _Itypes = OfflineStorageModule.GetitypesTbl
            End If
            Return _Itypes
        End Get
        Set(ByVal value As DataTable)
            _Itypes = value
        End Set
    End Property
    Private _Banks As DataTable
    ''' <summary>
    ''' Cached banks table, backed by _Banks.
    ''' </summary>
    Protected Property GetBanks(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Banks) Or LoadFromDB_ Then
                _Banks = OfflineStorageModule.GetBanksTbl
            End If
            Return _Banks
        End Get
        Set(ByVal value As DataTable)
            _Banks = value
        End Set
    End Property
    Private _Coins As DataTable
    ''' <summary>
    ''' Cached coins table, backed by _Coins.
    ''' </summary>
    Protected Property GetCoins(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Coins) Or LoadFromDB_ Then
                _Coins = OfflineStorageModule.GetCoinsTbl
            End If
            Return _Coins
        End Get
        Set(ByVal value As DataTable)
            _Coins = value
        End Set
    End Property
    Private _Cities As DataTable
    ''' <summary>
    ''' Cached cities table, backed by _Cities.
    ''' </summary>
    Protected Property GetCities(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Cities) Or LoadFromDB_ Then
                _Cities = OfflineStorageModule.GetcitiesTbl
            End If
            Return _Cities
        End Get
        Set(ByVal value As DataTable)
            _Cities = value
        End Set
    End Property

    Private _Branches As DataTable
    ''' <summary>
    ''' Cached branches table, loaded with a False argument to GetBranchesTbl.
    ''' </summary>
    Protected Property GetBranches(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Branches) Or LoadFromDB_ Then
                _Branches = OfflineStorageModule.GetBranchesTbl(False)
            End If
            Return _Branches
        End Get
        Set(ByVal value As DataTable)
            _Branches = value
        End Set
    End Property
    Private _ItemsRelations As DataTable
    ''' <summary>
    ''' Cached item relations table.
    ''' </summary>
    Protected Property GetItemsRelations(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_ItemsRelations) Or LoadFromDB_ Then
                _ItemsRelations = OfflineStorageModule.GetItemsRelationsTBL
            End If
            Return _ItemsRelations
        End Get
        Set(ByVal value As DataTable)
            _ItemsRelations = value
        End Set
    End Property

    ''' <summary>
    ''' Cached client types table, routed from GetEntityCacheTable's Ctypes_Clients case.
    ''' </summary>
    Protected Property GetCtypes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Ctypes) Or LoadFromDB_ Then
                _Ctypes = OfflineStorageModule.GetCtypesTbl
            End If
            Return _Ctypes
        End Get
        Set(ByVal value As DataTable)
            _Ctypes = value
        End Set
    End Property
    Private _Ctypes As DataTable
    ''' <summary>
    ''' Cached vehicles table.
    ''' </summary>
    Protected Property GetVehicles(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Vehicles) Or LoadFromDB_ Then
                _Vehicles = OfflineStorageModule.GetVehiclesTBL
            End If
            Return _Vehicles
        End Get
        Set(ByVal value As DataTable)
            _Vehicles = value
        End Set
    End Property
    Private _Vehicles As DataTable
    ''' <summary>
    ''' Cached vehicle Etypes table, kept apart from the general Etypes cache.
    ''' </summary>
    Protected Property GetVehiclesEtypes(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_VehiclesEtypes) Or LoadFromDB_ Then
                _VehiclesEtypes = OfflineStorageModule.GetVehiclesETypesTBL
            End If
            Return _VehiclesEtypes
        End Get
        Set(ByVal value As DataTable)
            _VehiclesEtypes = value
        End Set
    End Property
    Private _VehiclesEtypes As DataTable
    ''' <summary>
    ''' Cached POS table.
    ''' </summary>
    Protected Property GetPos(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_POS) Or LoadFromDB_ Then
                _POS = OfflineStorageModule.GetPosTbl
            End If
            Return _POS
        End Get
        Set(ByVal value As DataTable)
            _POS = value
        End Set
    End Property
    Private _POS As DataTable
    ''' <summary>
    ''' Cached Groups4 table.
    ''' </summary>
    Protected Property GetGroups4(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Get
            If IsNothing(_Groups4) Or LoadFromDB_ Then
                _Groups4 = OfflineStorageModule.GetGroups4Tbl
            End If
            Return _Groups4
        End Get
        Set(ByVal value As DataTable)
            _Groups4 = value
        End Set
    End Property
    Private _Groups4 As DataTable
    ''' <summary>
    ''' Cached item main groups, routed from GetEntityCacheTable's MainGroups_Items case.
    ''' </summary>
    Protected Property GetMainGroups(Optional ByVal LoadFromDB As Boolean = False) As DataTable
        Get
            If IsNothing(_MainGroups) Or LoadFromDB Then
                _MainGroups = OfflineStorageModule.GetMainGroupsTbl
            End If
            Return _MainGroups
        End Get
        Set(ByVal value As DataTable)
            _MainGroups = value
        End Set
    End Property
    Private _MainGroups As DataTable
    ''' <summary>
    ''' Cached item sub groups, routed from GetEntityCacheTable's SubGroups_Items case.
    ''' </summary>
    Protected Property GetSubGroups(Optional ByVal LoadFromDB As Boolean = False) As DataTable
        Get
            If IsNothing(_SubGroups) Or LoadFromDB Then
                _SubGroups = OfflineStorageModule.GetSubGroupsTbl
            End If
            Return _SubGroups
        End Get
        Set(ByVal value As DataTable)
            _SubGroups = value
        End Set
    End Property
    Private _SubGroups As DataTable
    ''' <summary>
    ''' Cached Groups3 table.
    ''' </summary>
    Protected Property GetGroups3(Optional ByVal LoadFromDB As Boolean = False) As DataTable
        Get
            If IsNothing(_Groups3) Or LoadFromDB Then
                _Groups3 = OfflineStorageModule.GetGroups3Tbl
            End If
            Return _Groups3
        End Get
        Set(ByVal value As DataTable)
            _Groups3 = value
        End Set
    End Property
    Private _Groups3 As DataTable

    ''' <summary>
    ''' Cached item tree groups.
    ''' </summary>
    Protected Property GetItemsTreeGroups(Optional ByVal LoadFromDB As Boolean = False) As DataTable
        Get
            If IsNothing(_TreeGroups) Or LoadFromDB Then
                _TreeGroups = OfflineStorageModule.GetTreeGroupsTbl
            End If
            Return _TreeGroups
        End Get
        Set(ByVal value As DataTable)
            _TreeGroups = value
        End Set
    End Property
    Private _TreeGroups As DataTable
    ''' <summary>
    ''' Cached drivers table.
    ''' </summary>
    Protected Property GetDrivers(Optional ByVal LoadFromDB As Boolean = False) As DataTable
        Get
            If IsNothing(_Drivers) Or LoadFromDB Then
                _Drivers = OfflineStorageModule.GetDriversTBL
            End If
            Return _Drivers
        End Get
        Set(ByVal value As DataTable)
            _Drivers = value
        End Set
    End Property
    Private _Drivers As DataTable
    ''' <summary>
    ''' Cached factories table, routed from GetEntityCacheTable's Factories case.
    ''' </summary>
    Protected Property GetFactories(Optional ByVal LoadFromDB As Boolean = False) As DataTable
        Get
            If IsNothing(_Factories) Or LoadFromDB Then
                _Factories = OfflineStorageModule.GetFactoriesTbl
            End If
            Return _Factories
        End Get
        Set(ByVal value As DataTable)
            _Factories = value
        End Set
    End Property
    Private _Factories As DataTable
    ''' <summary>
    ''' Cached debtors, loaded from the tree-entities source with the Debtors flag.
    ''' </summary>
    Protected Property GetDebitors(Optional ByVal LoadFromDB As Boolean = False) As DataTable
        Get
            If IsNothing(_Debitors) Or LoadFromDB Then
                _Debitors = OfflineStorageModule.GetTreeEntitiesTbl(SystemEnums.EnumTreeEntitiesFlag.Debtors, False)
            End If
            Return _Debitors
        End Get
        Set(ByVal value As DataTable)
            _Debitors = value
        End Set
    End Property
    Private _Debitors As DataTable
    ''' <summary>
    ''' Cached creditors, loaded from the same tree-entities source with the Creditors flag.
    ''' </summary>
    Protected Property GetCreditors(Optional ByVal LoadFromDB As Boolean = False) As DataTable
        Get
            If IsNothing(_Creditors) Or LoadFromDB Then
                _Creditors = OfflineStorageModule.GetTreeEntitiesTbl(SystemEnums.EnumTreeEntitiesFlag.Creditors, False)
            End If
            Return _Creditors
        End Get
        Set(ByVal value As DataTable)
            _Creditors = value
        End Set
    End Property
    Private _Creditors As DataTable
    ''' <summary>
    ''' Cached areas table.
    ''' </summary>
    Protected Property GetAreas(Optional ByVal LoadFromDB As Boolean = False) As DataTable
        Get
            If IsNothing(_Areas) Or LoadFromDB Then
                _Areas = OfflineStorageModule.GetAreasTbl
            End If
            Return _Areas
        End Get
        Set(ByVal value As DataTable)
            _Areas = value
        End Set
    End Property
    Private _Areas As DataTable
    ''' <summary>
    ''' Cached workers table. GetCollectors_Employees sorts a copy of it, and
    ''' GetDataLists_AccountMnagers_CRM keeps the first instance it sees.
    ''' </summary>
    Protected Property GetWorkers(Optional ByVal LoadFromDB As Boolean = False) As DataTable
        Get
            If IsNothing(_Workers) Or LoadFromDB Then
                _Workers = OfflineStorageModule.GetWorkersTBL
            End If
            Return _Workers
        End Get
        Set(ByVal value As DataTable)
            _Workers = value
        End Set
    End Property
    Private _Workers As DataTable
    ''' <summary>
    ''' Empty hook that derived forms override to enable or hide controls. The Load handler calls
    ''' it.
    ''' </summary>
    Public Overridable Sub ApplySecurity()

    End Sub
    ''' <summary>
    ''' Computed on every access from SharedFunctions.GetConStr and never cached.
    ''' </summary>
    Protected ReadOnly Property ConnStr() As String
        Get
            Return SharedFunctions.GetConStr
        End Get
    End Property

    ''' <summary>
    ''' Fetches the database name from the startup DB object on every access.
    ''' </summary>
    Protected ReadOnly Property DBName As String
        Get
            Return MC_Shared.StartupRoutines.DB.GetDBName()
        End Get
    End Property

    ''' <summary>
    ''' Asks the server for dbo.gdatex applied to the server's current time and returns the integer.
    ''' It returns 0 on any failure.
    ''' </summary>
    Protected Function GetServerDatex() As Integer
        Using Con As New SqlClient.SqlConnection(ConnStr)
            ' Using disposes both the command and the connection even when an exception leaves the
            ' Try block early.
            Using Cmd As New SqlClient.SqlCommand("select dbo.gdatex(getdate());", Con)
                Try
                    Con.Open()
                    ' CInt throws on a DBNull result. That exception is caught below like any
                    ' connection or SQL error.
                    Dim result As Integer = CInt(Cmd.ExecuteScalar)
                    Con.Close()
                    Return result
                Catch ex As Exception
                    ' Logs the full exception text with the method name appended so the log entry
                    ' can be traced to its source.
                    SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " In MCBAseForm.GetServerDatex")
                    ' A failure is reported as 0, so callers receive 0 instead of an exception.
                    Return 0
                End Try
            End Using
        End Using
    End Function

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Runs the security hook when the form loads. InitializeComponent has already run in the
    ''' constructor, so overrides can act on the created controls.
    ''' </summary>
    Private Sub MCBaseForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplySecurity()
    End Sub
#Region "Required Ctors"

#End Region


#Region "Aligning Grid to the Right"
    ''' <summary>
    ''' Lowercased names of grids that already have the formatting handler attached. This prevents
    ''' the same handler from being added twice to a grid.
    ''' </summary>
    Private GrdLists As New List(Of String)()
    ''' <summary>
    ''' Column names whose ordinary data cells are forced to left alignment with right-to-left. The
    ''' list is shared by every grid hooked on this form.
    ''' </summary>
    Private GridNormalColumnsToCheckOnCellFormatting As New List(Of String)()
    ''' <summary>
    ''' Registers a column by name only. It takes effect in any grid hooked through
    ''' AlignGridSummaryRows_TextAlign, and adding the same name twice just duplicates the entry.
    ''' </summary>
    Protected Sub ApplyRightAlignmentOnGridColumn(ByVal _ColName As String)
        GridNormalColumnsToCheckOnCellFormatting.Add(_ColName)
    End Sub
    ''' <summary>
    ''' Attaches RadGridView_ViewCellFormatting to the grid once, using its name compared without
    ''' regard to case.
    ''' </summary>
    Protected Sub AlignGridSummaryRows_TextAlign(ByVal Grd_ As Telerik.WinControls.UI.RadGridView)
        Dim _exists As Boolean = False
        ' Linear search over the names already registered. A match means the handler is already
        ' attached.
        For Each _ListItemStr As String In GrdLists
            If _ListItemStr.ToLower = DirectCast(Grd_, Control).Name.ToLower Then
                _exists = True
                Exit For
            End If
        Next
        If Not _exists Then
            ' Without the name check, a second call would add the handler again and each cell
            ' would be formatted once per attachment.
            AddHandler Grd_.ViewCellFormatting, AddressOf RadGridView_ViewCellFormatting
            GrdLists.Add(DirectCast(Grd_, Control).Name.ToLower)
        End If
    End Sub
    ''' <summary>
    ''' Aligning GridView Summary Rows CEULLS to ContentAlignment.MiddleLeft and RightToLeft = True
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RadGridView_ViewCellFormatting(ByVal sender As Object, ByVal e As CellFormattingEventArgs)
        ' Summary cells are changed only when their column is not explicitly center aligned, so
        ' centered columns keep their look.
        If TypeOf e.CellElement Is GridSummaryCellElement AndAlso e.CellElement.ColumnInfo.TextAlignment <> ContentAlignment.MiddleCenter Then
            e.CellElement.TextAlignment = ContentAlignment.MiddleLeft
            e.CellElement.RightToLeft = True
        End If
        ' A negative ColumnIndex is skipped. The registered-column check is also skipped entirely
        ' when no columns were registered through ApplyRightAlignmentOnGridColumn.
        If e.ColumnIndex > -1 And GridNormalColumnsToCheckOnCellFormatting.Count > 0 Then
            ' Matching is by column name, case-sensitive, against the shared list. A name such as
            ' "Amount" matches in every hooked grid that has a column by that name.
            If (TypeOf e.CellElement Is GridCellElement) AndAlso GridNormalColumnsToCheckOnCellFormatting.Contains(e.CellElement.ColumnInfo.Name) Then
                e.CellElement.TextAlignment = ContentAlignment.MiddleLeft
                e.CellElement.RightToLeft = True
            End If
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Prompts for an .xls path and exports the grid with an empty sheet title, then shows a
    ''' success message. Nothing happens when the grid has no rows.
    ''' </summary>
    Protected Sub ExportGridToExcel(ByVal Grd_ As Telerik.WinControls.UI.RadGridView)

        ' An empty grid exits silently here, unlike the three-argument overload, which shows a
        ' message.
        If Grd_.Rows.Count > 0 Then
            Using _save As New SaveFileDialog
                With _save
                    Try
                        ' Clears any file name so the dialog opens with an empty name box.
                        .FileName = ""
                        .Filter = "Excel Files|*.xls"
                        ' Only an OK result exports. Cancel or closing the dialog skips the export
                        ' and the success message.
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            Dim _TelerikGridToExcelExp As New SoftexEngine.TelerikSharedCode_WinFormsControls.RadGridToExcelExporter_Class
                            _TelerikGridToExcelExp.ExportRadGridToExcel(Grd_, .FileName, "")
                            MsgBox(MC_SharedTranslation.MC_Translation.InfoMessages.FileSavedSuccessfully, MsgBoxStyle.OkOnly)
                        End If
                    Catch ex As Exception
                        ' Export or dialog failures are logged with their full text, then reported
                        ' to the user through Connerror.
                        SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString)
                        SoftexEngine.Softex_Library_Variables_and_Routines.Connerror("")
                    Finally
                        ' Resets the cursor on every path, including success, cancel and error.
                        Me.Cursor = Cursors.Arrow
                    End Try
                End With
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Export variant gated by _AllowExport and taking a sheet title. When the flag is False it
    ''' returns without doing anything or showing a message.
    ''' </summary>
    Protected Sub ExportGridToExcel(ByVal Grd As Telerik.WinControls.UI.RadGridView, ByVal _AllowExport As Boolean, ByVal _SheetTitle As String)

        If _AllowExport Then
            ' With no rows, the user gets an informational message instead of a save dialog.
            If Grd.Rows.Count > 0 Then
                Using SFD As New SaveFileDialog
                    With SFD
                        .Title = "Export Data to Excel File"
                        .Filter = "xls|*.xls"
                    End With


                    ' Any dialog result other than Cancel proceeds with the export.
                    If SFD.ShowDialog <> DialogResult.Cancel Then
                        ' Shows the wait cursor during the export. It is reset after the Try block
                        ' whether or not the export failed.
                        Me.Cursor = Cursors.WaitCursor

                        Try
                            Dim _TelerikGridToExcelExp As New SoftexEngine.TelerikSharedCode_WinFormsControls.RadGridToExcelExporter_Class
                            _TelerikGridToExcelExp.ExportRadGridToExcel(Grd, SFD.FileName, _SheetTitle)
                        Catch ex As Exception
                            ' Unlike the two-argument overload, this path does not log the
                            ' exception. It only reports the error through Connerror, and no
                            ' success message is shown afterwards.
                            SoftexEngine.Softex_Library_Variables_and_Routines.Connerror("")
                        End Try
                        Me.Cursor = Cursors.Arrow
                    End If
                End Using
            Else
                ' Shown when _AllowExport is True but the grid has no rows to export.
                SoftexEngine.Softex_Library_Variables_and_Routines.Msg("لا يوجد بيانات معروضة لحفظها . . . ", "", Nothing, False)
            End If
        End If
    End Sub


End Class
