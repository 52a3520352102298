' Supplies the application's lookup and master tables as DataTables, such as CRM lists, items,
' clients, stores, payroll and production definitions. Most functions build a SoftexSyncClass from
' a cache name, a connection string and a select query, then return GetDataTable(False). Items,
' item packs, item relations, tree entities and clients use DifferentialCache instead. Items and
' clients choose between that local cache and a web service through UseLocalCashe, and
' GetCasheFromWS_Differential merges the service's zipped reply or falls back to the file copy.
' Many queries and row filters read the shared StartupRoutines.UserBranchCode and
' UserSpecificStore, so those must be set before these calls.
Imports SoftexEngine
Imports System.Data
Imports System.Data.SqlClient
Imports MC_Shared.MCServices
Public Module OfflineStorageModule
    ''CRM Tables 
    Public Function GetContacts_ProductsTbl_DataLists_CRM() As DataTable
        Dim Y As New SoftexSyncClass("DL_ProductTypes", StartupRoutines.DB.ExposeDbCnString(1234), "select Serial,Name,Datalist,Status from DL_ProductTypes order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetContacts_StagesTbl_DataLists_CRM() As DataTable
        Dim Y As New SoftexSyncClass("DL_Stages", StartupRoutines.DB.ExposeDbCnString(1234), "select Serial,Name,Datalist,Status,colorcode from DL_Stages order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetContacts_EventsTypes_DataLists_CRM() As DataTable
        Dim Y As New SoftexSyncClass("DL_EventsTypes", StartupRoutines.DB.ExposeDbCnString(1234), "select Serial,Name,Status,colorcode,remarks from dl_eventstypes order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetContacts_SourcesTbl_DataLists_CRM() As DataTable
        Dim Y As New SoftexSyncClass("DL_Sources", StartupRoutines.DB.ExposeDbCnString(1234), "select Serial,Name,DataList,Status from DL_Sources order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetContacts_PropertyBagsTbl_DataLists_CRM() As DataTable
        Dim Y As New SoftexSyncClass("DL_PropertyBags", StartupRoutines.DB.ExposeDbCnString(1234), "select Serial,Name,DataList,Status from DL_PropertyBags order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetContacts_GroupsTbl_DataLists_CRM() As DataTable
        ' Groups carry ParentID and Treecode instead of DataList and Status, so callers can
        ' rebuild the hierarchy from this flat result.
        Dim Y As New SoftexSyncClass("DL_Groups", StartupRoutines.DB.ExposeDbCnString(1234), "select Serial,Name,ParentID,Treecode from DL_Groups order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetContacts_DataListsTbl_DataLists_CRM() As DataTable
        Dim Y As New SoftexSyncClass("DL_DataLists", StartupRoutines.DB.ExposeDbCnString(1234), "select Serial, Name, GroupID, status, Servernow, Scode from DL_DataLists order by name", "")
        Return Y.GetDataTable(False)
    End Function
    '------------------ Softexsetup Loading ------------------
    Public Sub LoadSoftexSetupDataToMCShared(Optional ByVal ConnStr_ As String = "")
        ' A blank or whitespace-only ConnStr_ falls back to the module's default connection
        ' string. Any other value is used as given, so the setup can be loaded from another
        ' database.
        Using MyConn As New SqlConnection(CStr(IIf(ConnStr_.Trim.Length = 0, StartupRoutines.DB.ExposeDbCnString(1234), ConnStr_)))
            ' The whole softexsetup table is read without a cache, so each call reflects the
            ' database at that moment.
            Dim MyCmd As New SqlCommand("select * from softexsetup", MyConn)
            Try
                Dim MyDtr As New DataTable("d")
                Using MyData As New SqlDataAdapter(MyCmd)
                    MyData.Fill(MyDtr)
                End Using
                ' Hands the filled table to SoftexSetupCode, which later answers CheckKey and
                ' GetKeyValue calls such as the local coin name in GetCoinsTbl.
                SoftexSetupCode.SetSoftexSetupDataTable(MyDtr)
            Catch ex As Exception
                ' Failures are logged and not rethrown, so a failed load leaves whatever setup
                ' table SoftexSetupCode held before.
                Softex_Library_Variables_and_Routines.LogError(ex.ToString)
            End Try
        End Using
    End Sub
    '------------------ CASHE FROM WEB SERVICE ---------------
    Public Function GetCasheFromWS_Differential(ByVal TableName As MCServices.EnumTables, ByVal KeyName As String, Optional ByVal DataSetEncryptor As Boolean = False) As DataTable
        Dim MyDtr As DataTable = Nothing
        Dim MyDs As DataSet = Nothing
        ' The cache is keyed by KeyName with an empty second argument; it supplies the current key
        ' value sent to the service and receives the merged result.
        Dim Ws As New DifferentialCache(KeyName, "")
        If DataSetEncryptor = True Then
            Ws.EncryptionMethod = DifferentialCache.EnumEncryptionMethod.DataSet_SoftexDataEncryptor
        End If
        ' Returns the cached key value, or an empty string when the file copy reads back as a
        ' table named "error". In that case the disk cache is also cleared, so the service is
        ' asked for a full set instead of a delta.
        Dim _KeyValue As String = CheckTableValidity(Ws)
        Dim _SoftexDiffClass As MCServices.DiffClass = Nothing
        Using DifferentialClassService As New MCServices.Service
            Try
                ' Sends the login name, current database name, table enum, key name, key value and
                ' server IP; the reply carries zipped bytes and a NewKeyValue for the next
                ' request.
                _SoftexDiffClass = DifferentialClassService.GetZallevexDiffClass_WithServerSelection("MClogin", StartupRoutines.DB.GetDBName(), TableName, KeyName, _KeyValue, StartupRoutines.ServerIP)
                If Not IsNothing(_SoftexDiffClass) Then
                    ' The reply bytes are a GZip-compressed DataSet; table 0 holds the rows and an
                    ' optional table 1 is passed along as the item store.
                    MyDs = GZip.UnzipDataset(_SoftexDiffClass.Bytes)
                    If Not IsNothing(MyDs) AndAlso MyDs.Tables.Count > 0 Then
                        Dim _ItemStore As DataTable = Nothing
                        ' Table 1 is used only when it exists and has rows. With a single table,
                        ' or an empty second one, Nothing is passed, so an empty store does not
                        ' reach the merge.
                        If MyDs.Tables.Count > 1 AndAlso MyDs.Tables(1).Rows.Count > 0 Then _ItemStore = MyDs.Tables(1)
                        ' Merges the received rows into the local cache and stores NewKeyValue,
                        ' without a second trip to the server. Exit Try only leaves the Try block;
                        ' Using still disposes the service.
                        MyDtr = Ws.GetDataTable_Without_GetDataFromServer(MyDs.Tables(0), _ItemStore, _SoftexDiffClass.NewKeyValue)
                        Exit Try
                    Else
                        ' A reply with no usable DataSet falls back to the table already on disk,
                        ' so the caller still gets the last known data.
                        MyDtr = Ws.GetDataTableFromFile
                        Exit Try
                    End If
                Else
                    ' A Nothing reply from the service is treated the same way and the file copy
                    ' is returned.
                    MyDtr = Ws.GetDataTableFromFile
                    Exit Try
                End If
            Catch ex As Exception
                ' The exception text gets the key name appended, so a failure for "items" reads as
                ' "... :: GetCasheFromWS.items".
                ThrowError(ex.ToString & " :: GetCasheFromWS." & KeyName)
            End Try
        End Using
        Return MyDtr
    End Function
    '------------------ FUNCTIONS USED ONLY IN WEB ENVIRONMENT ---------------
    Private Sub CheckTableValidity(ByVal X As SoftexSyncClass)
        If X.KeyValue.Trim.Length > 0 Then
            If X.GetDataTableFromFile.TableName = "error" Then
                X.ClearCacheonDisk()
                X.KeyValue = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the key value without changing X.KeyValue. The returned copy is blanked only when a
    ''' non-empty key points to a file that loads as the "error" table, which forces the next
    ''' request to start over.
    ''' </summary>
    Private Function CheckTableValidity(ByVal X As DifferentialCache) As String
        Dim _KeyValue As String = X.KeyValue
        If X.KeyValue.Trim.Length > 0 Then
            If X.GetDataTableFromFile.TableName = "error" Then
                X.ClearCacheOnDisk()
                _KeyValue = ""
            End If
        End If
        Return _KeyValue
    End Function
    ''' <summary>
    ''' Decides where items and clients come from. A desktop session that is online gets False and
    ''' reads from the web service. A desktop session offline, or any session under the web
    ''' environment, gets True and reads the local cache.
    ''' </summary>
    Private Function UseLocalCashe() As Boolean
        If (Not WebAccess.Working_Under_WebEnvironment) AndAlso SoftexSetupKeys.ISOnline Then Return False
        Return True
    End Function
    '------------------ FUNCTIONS UPDATED WITH WEB SERVICE OR OFFLINESTORAGE ---------------
#Region "OFFLINE CASHE"
    Public Function GetRestaurants_TablesTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("Res_Tables", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name,status,outlet,section,pax,mincharge from [Res_Tables] order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetResKitchenDisplayUnitsTBL() As DataTable
        ' With UserBranchCode 0 there is no filter. Otherwise, for branch 3, the query becomes
        ' "... where branch in(3,-1) order by name", which keeps the user's branch plus rows
        ' marked -1 that are shared by all branches.
        Dim Y As New SoftexEngine.SoftexSyncClass("ResKitchenDisplayUnits", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name,status,branch,pincode,DisplayType,StartTimex from ResKitchenDisplayUnits" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetFreightCategoriesDefinitionsTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("FreightCategoriesDefinitions", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name,sidetype,status from FreightCategoriesDefinitions order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetFreightPackageTypesTBL() As DataTable
        ' The cache name "PackageTypes" differs from the queried table freightpackagetypes, so the
        ' cache is addressed only by this name.
        Dim Y As New SoftexEngine.SoftexSyncClass("PackageTypes", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name,printname,l,w,h,displayunit,iscontainer,status from freightpackagetypes order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetStoresLocationsTBL(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("StoresLocations", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,storezone,name,status,client from storeslocations order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetStoresZonesTBL(Optional ByVal LoadFromDB_ As Boolean = False) As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("StoresZones", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,store,name,status from storeszones order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetRoutesTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("routes", StartupRoutines.DB.ExposeDbCnString(1234), "select name,serial,status,supervisor,branch from routes" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetCustomFieldsTemplatesTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("Customfieldstemplates", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,entitytype,description,name,datatype,status,category from CustomFieldsTemplates order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetSoftexSysLogins(ByVal _Scode As Integer) As DataTable
        ' Only logins of the Softex system type for the given scode are returned; _Scode is an
        ' integer, so it is joined into the query as a number.
        Dim Y As New SoftexEngine.SoftexSyncClass("SoftexSysLogins", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,server,DBName,uname,upassword,name from SoftexSysLogins where Systemtype=" & SystemSysLoginsType.Softex & " and scode=" & _Scode, "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetDocClassesTbl() As DataTable
        Dim MyDtr As New DataTable("d")
        ' Reads docclasses straight from the database with no cache, and returns a copy of the
        ' filled table.
        Using MyConn As New SqlConnection(GetConStr)
            Dim MyData As New SqlDataAdapter("select * from docclasses", MyConn)
            Try
                MyData.Fill(MyDtr)
                GetDocClassesTbl = MyDtr.Copy
            Catch ex As Exception
                ' On failure the error is logged and the function returns Nothing, because its
                ' result was never assigned.
                Softex_Library_Variables_and_Routines.LogError(ex.ToString)
                MyDtr = Nothing
            End Try
        End Using
    End Function
    Public Function GetsoftUsersTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("softusers", GetConStr, "select name,serial,status from softusers order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetTreeGroupsTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("treegroups", StartupRoutines.DB.ExposeDbCnString(1234), "select name,serial,father from treegroups", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetSalesMenTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("salesmen", GetConStr, "select name,serial,status,issupervisor,branch,maxcredit,parent,treecode from salesmen" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetPosTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("pos", GetConStr, "select name,serial,status,maingroup,pricepolicy from pos" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetCoinsTbl() As DataTable
        ' Coins are read with select *, so the columns set on the added row below must exist in
        ' the coins table.
        Dim Y As New SoftexEngine.SoftexSyncClass("coins", GetConStr, "select * from coins order by name", "")
        Dim MyDtr As New DataTable("d")
        MyDtr = Y.GetDataTable(False)
        ' The local currency name starts from LocalCoinName and is replaced by the "localcoinname"
        ' setup key when that key is present, which depends on LoadSoftexSetupDataToMCShared
        ' having run.
        Dim sLocoalCoins As String = LocalCoinName
        If SoftexSetupCode.CheckKey("localcoinname") Then sLocoalCoins = SoftexSetupCode.GetKeyValue("localcoinname")
        ' Adds a synthetic local-currency row with serial 0, code 0, rate 1 and status 1, so
        ' callers can select the home currency alongside the stored foreign coins.
        Dim MyNewr As DataRow = MyDtr.NewRow
        With MyNewr
            .Item("serial") = 0
            .Item("code") = 0
            .Item("name") = sLocoalCoins
            .Item("rate") = 1
            .Item("status") = 1
            .Item("smallname") = ""
        End With
        MyDtr.Rows.Add(MyNewr)
        ' AcceptChanges marks the added row as Unchanged, so code that looks for added rows will
        ' not treat it as a new coin to save.
        MyDtr.AcceptChanges()
        Return MyDtr
    End Function
    Public Function GetPackTypesTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("packtypes", GetConStr, "select * from packtypes order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetGroups4Tbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("groups4", StartupRoutines.DB.ExposeDbCnString(1234), "select name,serial from groups4 order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetGroups3Tbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("groups3", StartupRoutines.DB.ExposeDbCnString(1234), "select name,serial from groups3 order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetSubGroupsTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("subgroups", StartupRoutines.DB.ExposeDbCnString(1234), "select name,serial from subgroups order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetMainGroupsTbl() As DataTable
        ' Returns each main group's four accounting codes: sales, purchases, sales returns and
        ' purchase returns. There is no ORDER BY, so the row order is not set by this query.
        Dim Y As New SoftexEngine.SoftexSyncClass("maingroups", StartupRoutines.DB.ExposeDbCnString(1234), "SELECT [serial],[name],[SalesAccountingCode],[PurchasesAccountingCode],[SalesReturnsAccountingCode],[PurchaseReturnsAccountingCode] FROM [maingroups]", "")
        Return Y.GetDataTable(False)
    End Function
    ''' <summary>
    ''' ConnStr_ and DBName_ let the local cache read items from another database. ForOfflinePOS
    ''' forces the local cache even when online. Override_and_GetItems_for_AllBranches skips the
    ''' branch filter.
    ''' </summary>
    Public Function GetItemsTbl(Optional ByVal ConnStr_ As String = "", _
                                Optional ByVal DBName_ As String = "", _
                                Optional ByVal ForOfflinePOS As Boolean = False, _
                                Optional ByVal Override_and_GetItems_for_AllBranches As Boolean = False) As DataTable
        Dim MyDtr As DataTable = Nothing
        Dim TableName As String = "items"
        Dim RowFilter As String = ""
        ' ForOfflinePOS bypasses UseLocalCashe, so a point of sale reads the local encrypted cache
        ' whether or not the session is online.
        If UseLocalCashe() OrElse ForOfflinePOS Then
            Using Ws As New DifferentialCache("items", CStr(IIf(ConnStr_.Trim.Length = 0, GetConStr, ConnStr_)), DBName_)
                Ws.EncryptionMethod = DifferentialCache.EnumEncryptionMethod.DataSet_SoftexDataEncryptor
                MyDtr = Ws.GetDataTable(False)
            End Using
        Else
            ' The online path asks the web service with encryption on, matching the
            ' DataSet_SoftexDataEncryptor method used by the local path.
            MyDtr = GetCasheFromWS_Differential(EnumTables.Items, TableName, True)
        End If
        ' The filter is applied in memory after loading, because the cached items table holds all
        ' branches. For branch 4 the filter is "branch in(4,-1)".
        If Not Override_and_GetItems_for_AllBranches AndAlso StartupRoutines.UserBranchCode <> 0 Then RowFilter = "branch in(" & StartupRoutines.UserBranchCode & ",-1)"
        ' Setting an empty filter also clears any filter left on the table's DefaultView by an
        ' earlier caller.
        MyDtr.DefaultView.RowFilter = RowFilter
        ' With no filter the cached table itself is returned. With a filter, ToTable returns a new
        ' table holding only the matching rows.
        If RowFilter.Trim.Length = 0 Then Return MyDtr Else Return MyDtr.DefaultView.ToTable
    End Function
    Public Function GetItemsPacksTbl() As DataTable
        Using Ws As New DifferentialCache("itempacks", GetConStr())
            ' Item packs are stored with the same encryption method as items.
            Ws.EncryptionMethod = DifferentialCache.EnumEncryptionMethod.DataSet_SoftexDataEncryptor
            Return Ws.GetDataTable(False)
        End Using
    End Function
    Public Function GetItemsRelationsTBL() As DataTable
        Using Ws As New DifferentialCache("itemsrelations", StartupRoutines.DB.ExposeDbCnString(1234))
            Return Ws.GetDataTable(False)
        End Using
    End Function
    ''' <summary>
    ''' The barcode table is handed back through the ByRef argument instead of a return value, and
    ''' replaces whatever table the caller passed in.
    ''' </summary>
    Public Sub GetItemBarCodesTbl(ByRef Tablex As DataTable)
        Dim Y As New SoftexSyncClass("itembarcodes", StartupRoutines.DB.ExposeDbCnString(1234), "select itemcode,code from ItemBarCodes", "")
        Tablex = Y.GetDataTable(False)
        Y = Nothing
    End Sub
    Public Function GetloansTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("loans", GetConStr, "select name,serial,status,code,branch from loans" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetstationsTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("stations", GetConStr, "select name,serial,status,code from stations order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetdrawersTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("drawers", GetConStr, "select name,serial,status,code,branch from drawers" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetBanksTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("banks", GetConStr, "select name,serial,status,code,branch from banks" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetBankCheckSetupTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("bankchecksetup", GetConStr, "select serial,name,bankaccount from BankCheckSetup", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetStoresTbl(Optional ByVal ShowAllData As Boolean = False) As DataTable
        Dim Dtr As DataTable
        Dim MyAccSelection As String = ""
        ' Users with branch 0, or calls with ShowAllData, take this path. Only the user's specific
        ' store is kept when one is set, and ShowAllData drops even that.
        If StartupRoutines.UserBranchCode = 0 Or ShowAllData Then
            Dim s1 As String = IIf(StartupRoutines.UserSpecificStore = 0, "", " where serial=" & StartupRoutines.UserSpecificStore)
            If ShowAllData Then s1 = ""
            MyAccSelection = "select * from stores" & s1 & " order by name"
        Else
            ' For a branch user, the store restriction is appended with "and". For example, branch
            ' 2 and store 7 give "select * from stores where branch in(2,-1) and serial=7 order by
            ' name".
            Dim s2 As String = IIf(StartupRoutines.UserSpecificStore = 0, "", " and serial=" & StartupRoutines.UserSpecificStore)
            If ShowAllData Then s2 = ""
            MyAccSelection = "select * from stores" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & s2 & " order by name"
        End If
        Dim Y As New SoftexSyncClass("stores", GetConStr, MyAccSelection, "")
        ' ShowAllData is passed straight to GetDataTable, so an unrestricted request does not rely
        ' only on what is already cached under "stores".
        Dtr = Y.GetDataTable(ShowAllData)
        ' The restricted and unrestricted queries share the cache name "stores", so the disk copy
        ' is cleared after an unrestricted read.
        If ShowAllData Then Y.ClearCacheonDisk()
        Return Dtr
    End Function
    Public Function GetClientsTbl(Optional ByVal EncryptionMode As DifferentialCache.EnumEncryptionMethod = DifferentialCache.EnumEncryptionMethod.DataSet_SoftexDataEncryptor) As DataTable
        Dim TableName As String = "clients"
        Dim MyDtr As DataTable = Nothing
        Dim RowFilter As String = ""
        Try
            If UseLocalCashe() Then
                Dim Ws As New DifferentialCache(TableName, GetConStr())
                Ws.EncryptionMethod = EncryptionMode
                MyDtr = Ws.GetDataTable(False)
            Else
                ' The boolean sent to the web service path is True only when EncryptionMode is
                ' DataSet_SoftexDataEncryptor.
                MyDtr = GetCasheFromWS_Differential(EnumTables.Clients, TableName, IIf(EncryptionMode = DifferentialCache.EnumEncryptionMethod.DataSet_SoftexDataEncryptor, True, False))
            End If
            ' Branch filtering is done in memory on the loaded clients, keeping the user's branch
            ' and rows with branch -1.
            If StartupRoutines.UserBranchCode <> 0 Then
                RowFilter = "branch in(" & StartupRoutines.UserBranchCode & ",-1)"
            End If
            MyDtr.DefaultView.RowFilter = RowFilter
        Catch ex As Exception
            ThrowError(ex.ToString)
        End Try
        ' Always returns a new table built from the filtered DefaultView, even when no filter is
        ' set.
        Return MyDtr.DefaultView.ToTable

    End Function
    Public Function GetFullClientsTbl(Optional ByVal EncryptionMode As SoftexSyncClass.EnumEncryptionMethod = SoftexSyncClass.EnumEncryptionMethod.None) As DataTable
        Dim MyAccSelection As String = ""
        Dim MyAccSelectionX As String = ""
        ' Unlike the other branch filters, this one matches only the user's exact branch and does
        ' not include the shared -1 rows.
        If StartupRoutines.UserBranchCode <> 0 Then MyAccSelectionX = "where branch=" & StartupRoutines.UserBranchCode
        MyAccSelection = "select * from clients " & MyAccSelectionX & " order by name"
        ' Reads the same clients table into its own cache name, "fullclients" passed as the fourth
        ' argument, with every column, so it stays apart from the DifferentialCache used by
        ' GetClientsTbl.
        Dim Y As New SoftexSyncClass("clients", StartupRoutines.DB.ExposeDbCnString(1234), MyAccSelection, "fullclients")
        Y.EncryptionMethod = EncryptionMode
        Return Y.GetDataTable(False)
    End Function
    Public Function GetCtypesTbl() As DataTable
        Dim MyAccSelection As String = "select name,serial,treecode,parent from ctypes order by name"
        Dim Y As New SoftexSyncClass("ctypes", StartupRoutines.DB.ExposeDbCnString(1234), MyAccSelection, "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetSafesTbl() As DataTable
        Dim myselection As String = "select name,serial,status,code,allowcoin,startcode,endcode,branch from Safes" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name"
        Dim Y As New SoftexEngine.SoftexSyncClass("safes", GetConStr, myselection, "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetBranchesTbl(Optional ByVal GetAllBranches As Boolean = False) As DataTable
        Dim MyAccSelection As String = ""
        ' Branch 0 users and GetAllBranches get every branch. Any other user gets only the single
        ' row whose serial is their branch.
        If StartupRoutines.UserBranchCode = 0 Or GetAllBranches Then
            MyAccSelection = "select name,serial from branches order by name"
        Else
            MyAccSelection = "select name,serial from branches where serial=" & StartupRoutines.UserBranchCode & " order by name"
        End If
        Dim Y As New SoftexSyncClass("branches", GetConStr, MyAccSelection, "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetsuppliersTbl() As DataTable
        Dim myselection As String = "select name,serial,status,code,allowcoin,branch from suppliers" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name"
        Dim Y As New SoftexEngine.SoftexSyncClass("suppliers", GetConStr, myselection, "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetCountriesTbl() As DataTable
        Dim Y As New SoftexSyncClass("Countries", GetConStr, "select serial,name from Countries order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetcitiesTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("cities", GetConStr, "select name,serial,country,keywords from cities order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetAreasTbl() As DataTable
        Dim Y As New SoftexSyncClass("areas", GetConStr, "select name,serial,city,treecode,parent,keywords from areas order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetetypesTbl() As DataTable
        ' Each expense type also carries HasChildren, computed on the server by
        ' dbo.IsETypeHasChildren for its serial, so tree views can tell leaves from parents.
        Dim MyAccSelection As String = "select name,serial,eclass,code,branch,treecode,[parent],dbo.IsETypeHasChildren(serial)as [HasChildren],[category] from etypes"
        If StartupRoutines.UserBranchCode <> 0 Then
            ' Expense types use 0, not -1, as the shared branch value. Branch 5 gives "where
            ' branch in(5,0)".
            MyAccSelection = MyAccSelection & " where branch in(" & StartupRoutines.UserBranchCode & ",0)"
        End If
        MyAccSelection = MyAccSelection & " order by name"
        Dim Y As New SoftexSyncClass("etypes", GetConStr, MyAccSelection, "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetetypesTbl_Expenses() As DataTable
        Dim MyAccSelection As String = "select name,serial,eclass,code,branch,treecode,[parent],dbo.IsETypeHasChildren(serial)as [HasChildren],[category] from etypes"
        If StartupRoutines.UserBranchCode <> 0 Then
            ' Builds the same query as GetetypesTbl under the same "etypes" cache name, but with
            ' the module's default connection string.
            MyAccSelection = MyAccSelection & " where branch in (0," & StartupRoutines.UserBranchCode & ")"
        End If
        MyAccSelection = MyAccSelection & " order by name"
        Dim Y As New SoftexSyncClass("etypes", StartupRoutines.DB.ExposeDbCnString(1234), MyAccSelection, "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetitypesTbl() As DataTable
        Dim MyAccSelection As String = ""
        If StartupRoutines.UserBranchCode = 0 Then
            MyAccSelection = "select name,serial,code,branch from itypes order by name"
        Else
            ' Income types use -1 as the shared branch value, so branch 5 keeps rows with branch
            ' -1 or 5.
            MyAccSelection = "select name,serial,code,branch from itypes where branch in (-1," & StartupRoutines.UserBranchCode & ") order by name"
        End If
        Dim Y As New SoftexEngine.SoftexSyncClass("itypes", GetConStr, MyAccSelection, "")
        Return Y.GetDataTable(False)
    End Function
    Public Sub UpdateKey(ByVal TableName As String, Optional ByVal DBConnectiongString_Override_ As String = "")
        Dim _DBconStr = StartupRoutines.DB.ExposeDbCnString(1234)
        If DBConnectiongString_Override_.Trim.Length > 0 Then _DBconStr = DBConnectiongString_Override_
        ' An empty query is enough here, because only the stored key for TableName is refreshed
        ' and no rows are read.
        Dim Y As New SoftexEngine.SoftexSyncClass(TableName, _DBconStr, "", "")
        ' A parameterless stored procedure updates the key for this table; a blank override keeps
        ' the default connection string.
        Y.UpdateKeyWithParameterlessStoredProc()
        Y = Nothing
    End Sub
#End Region
    Public Function GetVehiclesTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("Vehicles", StartupRoutines.DB.ExposeDbCnString(1234), "select name,serial,code,status,branch from Vehicles" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        Dim Tbl As DataTable = Y.GetDataTable(False)
        Y = Nothing
        Return Tbl
    End Function
    Public Function GetDriversTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("workers", StartupRoutines.DB.ExposeDbCnString(1234), "select name,serial,code,status,driver from workers order by name", "")
        Dim Tbl As DataTable = Y.GetDataTable(False)
        Y = Nothing
        Return Tbl
    End Function
    Public Function GetVehiclesETypesTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("Vehiclesetypes", GetConStr, "select name,serial,code,branch from VehiclesETypes" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        Dim Tbl As DataTable = Y.GetDataTable(False)
        Y = Nothing
        Return Tbl
    End Function
    Public Function GetImContracts() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("imcontracts", GetConStr, "select serial,name,status,code,supplier,coin,coinrate from imcontracts order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetEntitiesTbl(ByVal Entity As SystemEnums.EnumEntityType, _
                                  Optional ByVal MustReloadFromDB_ As Boolean = False) As DataTable
        ' All entity types share one cached "entities" table, filtered by branch in the query and
        ' by type afterwards.
        Dim Y As New SoftexEngine.SoftexSyncClass("entities", GetConStr, "select * from entities" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        ' MustReloadFromDB_ is passed to GetDataTable, and the type filter is set on that table's
        ' DefaultView.
        Dim MyView As DataView = Y.GetDataTable(MustReloadFromDB_).DefaultView
        ' The enum is cast to its integer value, so an entity type of 2 gives the filter
        ' "[type]=2", and ToTable returns only those rows as a new table.
        MyView.RowFilter = "[type]=" & CInt(Entity)
        Dim Tbl_ As DataTable = MyView.ToTable
        MyView = Nothing
        Y = Nothing
        Return Tbl_
    End Function
    Public Function GetProductionDepartsTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("productiondeparts", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name from ProductionDeparts", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetFactoriesTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("factories", StartupRoutines.DB.ExposeDbCnString(1234), "select name,serial,status,depart from factories order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetProdShiftsTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("prodshifts", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name,status from ProdShifts", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetProdStagesTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("prodstages", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name,factory,stageorder from ProdStages", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetAssignmentsTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("assignments", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name,status,worker from WorkersAssignments order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetSectorsTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("sectors", GetConStr, "select name,serial,section from sectors order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetDepartsTBL() As DataTable
        ' Each department row gets its section from the joined sectors table; departments whose
        ' sector is not in sectors are dropped by the inner join.
        Dim Y As New SoftexEngine.SoftexSyncClass("departs", GetConStr, "SELECT D.serial,D.name,D.sector,S.[section] FROM Departs D INNER JOIN Sectors S ON D.sector=S.serial ORDER BY D.name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetSectionsTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("sections", GetConStr, "select name,serial from sections order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetWorkersTBL() As DataTable
        ' Returns the full set of worker profile columns, unlike GetDriversTBL, which reads the
        ' same workers table with only five columns.
        Dim Y As New SoftexEngine.SoftexSyncClass("workers", GetConStr, "select signcode,serial,code,name,section,depart,sector,status,arrivaltime,departuretime,gender,firstdate,birthdate,militarystate,maritalstate,haslicense,hcaresupplier,driver from workers" & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetPayrollOtherRevenuesTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("PR_OtherRevenues", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name,status,IsDeduction from PR_OtherRevenues", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetHolidaysTBL() As DataTable
        ' EnableLogging is set through the class name, so the flag applies beyond this instance,
        ' and nothing in this module turns it back off.
        SoftexSyncClass.EnableLogging = True
        Dim Y As New SoftexEngine.SoftexSyncClass("holidays", GetConStr, "select name,serial,fromcredit,ShowOnline,MinDaysBeforeBooking from Holidays order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetAbsentsTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("absents", GetConStr, "select name,serial from absents order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetHCareSuppliersTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("hcaresuppliers", GetConStr, "select serial,name,status from HcareSuppliers", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetPR_GeneralDefinitionsTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("PR_GeneralDefinitions", GetConStr, "select serial,name,status,flagtype from PR_GeneralDefinitions", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetDocTypesTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("pr_doctypes", GetConStr, "select serial,name,status,flagtype from pr_doctypes order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetTreeEntitiesTbl(ByVal EntityType As SystemEnums.EnumTreeEntitiesFlag, Optional ByVal ShowAllAccounts As Boolean = False) As DataTable
        Dim MyDtr As DataTable
        ' Tree entities of every flag type share one DifferentialCache, and GetDataTable(False)
        ' loads it in full before filtering.
        Dim Y As New DifferentialCache("treeentities", GetConStr)
        MyDtr = Y.GetDataTable(False)
        ' For entity type 2 and branch 5 the filter is "flagtype=2 and branch in (5,-1)". Branch 0
        ' or ShowAllAccounts leaves only "flagtype=2".
        MyDtr.DefaultView.RowFilter = "flagtype=" & CInt(EntityType) & IIf(StartupRoutines.UserBranchCode = 0 Or ShowAllAccounts, "", " and branch in (" & StartupRoutines.UserBranchCode & ",-1)")
        Return MyDtr.DefaultView.ToTable
    End Function
    Public Function GetVisaTypesTBL() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("VisaTypes", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name,status,commission from VisaTypes", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetFixedAssetsTBL() As DataTable
        ' The branch clause is added after a trailing space, giving "FixedAssets  where branch
        ' in(...)", with two spaces SQL accepts.
        Dim Y As New SoftexEngine.SoftexSyncClass("FixedAssets", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name,IsPersonal,status,code,DeprExpenseAccCode,AccumulatedDeprAccCode,branch from FixedAssets " & IIf(StartupRoutines.UserBranchCode = 0, "", " where branch in(" & StartupRoutines.UserBranchCode & ",-1)") & " order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetFixedAssetsTypesTBL() As DataTable
        ' The cache name FixedAssetsTypes differs from the queried table assettypes.
        Dim Y As New SoftexEngine.SoftexSyncClass("FixedAssetsTypes", StartupRoutines.DB.ExposeDbCnString(1234), "Select name,serial from assettypes order by name", "")
        Return Y.GetDataTable(False)
    End Function
    Public Function GetApprovalSequencesTbl() As DataTable
        Dim Y As New SoftexEngine.SoftexSyncClass("approvalsequences", StartupRoutines.DB.ExposeDbCnString(1234), "select serial,name,status from PR_ApprovalSequences order by name", "")
        Return Y.GetDataTable(False)
    End Function
End Module
