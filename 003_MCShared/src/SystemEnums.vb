''' <summary>
''' The system's shared codes: document types, entity types, ledger move codes, statuses and the
''' filters the reports take. Most of these numbers are stored in the database (documents.doctype,
''' cmoves.movecode, checks.status, entities.type ...), so a member keeps its number for good.
''' A Module, so that its enums are also seen unqualified inside MC_Shared, as the files use them.
''' </summary>
Public Module SystemEnums

#Region "Documents"
    ''' <summary>
    ''' documents.doctype. The SQL in the files fixes 1 Items out, 2 Purchase invoice, 4 Sales
    ''' invoice and 8 Inner sales; the rest follow the order the files list them in.
    ''' -1 is the "all types" filter.
    ''' </summary>
    Public Enum EnumDocTypes
        ShowAllFilter = -1
        Items_In_Doc = 0
        Items_Out_Doc = 1
        Purchase_Invoice = 2
        Purchase_Return = 3
        Sales_Invoice = 4
        Sales_Return = 5
        Inner_Transfer = 6
        Inner_Purchases = 7
        Inner_Sales = 8
        Purchasing_Order = 9
        Sales_Order = 10
        Raw_Materials_Out_to_Factory = 11
        Raw_Materials_Return_From_Factory_To_Store = 12
        Production_from_Factory_to_Store = 13
        Damaged_Manufactured_Goods_From_Factory_To_Store = 14
        Accessories_Consumptions_to_factory = 15
        Material_Out_to_Outer_Station = 16
        Material_In_From_Outer_Station = 17
        Outer_Station_Starting_Balance = 18
        Items_Conversion_And_Processing_Document = 19
        Importing_SupplierPurchaseInvoice = 20
        LC_Finalization_Voucher = 21
        SalesOfferRequest = 22
        SalesOffer = 23
        Service_Purchase_Document = 24
        Raw_Materials_Request_Out_To_Factory = 25
        Items_Out_For_Foreign_Processing = 26
        Foreign_Proudction = 27
        Raw_Materials_Starting_Balances = 28
        Sales_Delivery = 29
        Purchase_Delivery = 30
        Outside_Stores_Sales_Invoice = 31
        ExWork_Invoice = 32
        Branch_Request = 33
        Branch_Response = 34
        Custom_Doc_1 = 100
    End Enum

    ''' <summary>
    ''' documents.doctype as the inventory-accounting report names it: the same numbers as
    ''' EnumDocTypes.
    ''' </summary>
    Public Enum EnumAccountingDocument_Type
        periodic_activity_Excess = EnumDocTypes.Items_In_Doc
        missingitem = EnumDocTypes.Items_Out_Doc
        Purchase_Bill = EnumDocTypes.Purchase_Invoice
        Purchases_Bill_Return = EnumDocTypes.Purchase_Return
        Sales_bill = EnumDocTypes.Sales_Invoice
        Sales_Bill_Return = EnumDocTypes.Sales_Return
        Stock_Transfer = EnumDocTypes.Inner_Transfer
        Exchange_item_input = EnumDocTypes.Inner_Purchases
        Exchange_item_output = EnumDocTypes.Inner_Sales
    End Enum

    ''' <summary>documents.inventorysidecode of an items in/out voucher; 0 is the inventory alone.</summary>
    Public Enum EnumInventory_In_Out_Document_SideCode
        From_Suppliers = 1
        To_Clients = 2
    End Enum

    ''' <summary>Direction of a store voucher print.</summary>
    Public Enum EnumDirection
        In_Transaction = 0
        Out_Transaction = 1
    End Enum

    ''' <summary>genericpics.pictype: the images printed on vouchers.</summary>
    Public Enum EnumGenericPicType
        StoreDocumentHeader = 0
        ManualStoresInRecieptHeader = 1
        ManualStoresInRecieptFooter = 2
        ManualStoresInRecieptPageFooter = 3
        ManualStoresOutRecieptHeader = 4
        ManualStoresOutRecieptFooter = 5
        ManualStoresOutRecieptPageFooter = 6
    End Enum

    ''' <summary>Payment filter of the sales aging report.</summary>
    Public Enum EnumPaymentStatus
        All = -1
        UnPaid = 0
        Paid = 1
    End Enum
#End Region

#Region "Entities and statuses"
    ''' <summary>
    ''' The kinds of record the system knows: entities.type for the entities kept in the entities
    ''' table (cost centres, activities, colours ...), and the side type of logs, custom fields and
    ''' captions for the rest.
    ''' </summary>
    Public Enum EnumEntityType
        Activites_Analysis = 0
        Areas = 1
        Banks = 2
        Branches = 3
        Cities = 4
        Clients = 5
        CostCenter = 6
        Ctypes_Clients = 7
        Etypes = 8
        Items = 9
        ITypes = 10
        MainGroups_Items = 11
        Safes = 12
        SalesMen = 13
        Stores = 14
        SubGroups_Items = 15
        Suppliers = 16
        Vehicles = 17
        Factories = 18
        Fixed_Assets = 19
        ItemMoves_C1 = 20
        ItemMoves_C2 = 21
        Resources_of_Operation = 22
        Import_LCs = 23
        Import_Etypes = 24
        Import_Containers = 25
        Restaurant_Outlets = 26
        Documents = 27
        ClientsSubscriptions = 28
        Workers = 29
        Restaurants_Tables = 30
        Restaurants_OrderItem = 31
        ClientsAssets = 32
        ClientsAssets_and_Projects_Log = 33
        EmailConnectors = 34
        ClientsAssetsCategories = 35
        ClientsProjects = 36
        ClientsProjectsMileStones = 37
        RentalContracts = 38
        Maintenance_Reports = 39
        SafeMoves_Vouchers = 40
        BankMoves_Vouchers = 41
        Debitors = 42
        Creditors = 43
        AccountingBook = 44
        Storage_WareHouseReciepts = 45
        Etypes_Categories = 46
        Industrial_Factories_MaintenanceTypes = 47
        Adjustment_vouchers = 48
        POS_Sales_Vouchers = 49
        Drawers_Accounts = 50
        HR_CostCenters = 51
    End Enum

    ''' <summary>The status column of the master tables: 1 active (the files' "status=1").</summary>
    Public Enum EnumStatus
        ShowAll = -1
        Not_Active = 0
        Active = 1
    End Enum

    ''' <summary>clients.status of a customer.</summary>
    Public Enum ClientStatus
        Client = 1
    End Enum

    ''' <summary>safes.status.</summary>
    Public Enum EnumSafeStatus
        Available = 1
    End Enum

    ''' <summary>treeentities.flagtype: the debtor and creditor account trees.</summary>
    Public Enum EnumTreeEntitiesFlag
        Debtors = 1
        Creditors = 2
    End Enum

    ''' <summary>drawers.acctype filter; -1 all accounts.</summary>
    Public Enum EnumDrawerAccountType
        All_Accounts = -1
    End Enum

    ''' <summary>Content type of FreightCategoriesDefinitions.</summary>
    Public Enum EnumFreightCommonSetupEntities
        Commodity_GoodsType = 0
    End Enum

    ''' <summary>res_tables.opstatus.</summary>
    Public Enum EnumRestaurantTableOperationStatus
        Available = 0
        Working = 1
        CashPending = 2
    End Enum

    ''' <summary>SoftexSysLogins.systemtype.</summary>
    Public Enum SystemSysLoginsType
        Softex = 0
    End Enum

    ''' <summary>customfields datatype: the same numbers as CustomFields_DAO.EnumFieldDataType.</summary>
    Public Enum EnumCustomFieldsDataTypes
        Money = 2
        YesNo = 3
        CustomDate = 4
    End Enum

    ''' <summary>Flag of a row written through GenericEvents.AddEvent.</summary>
    Public Enum EnumGenericEvents
        General = 0
    End Enum

    ''' <summary>Result of a save that reports only success or failure.</summary>
    Public Enum Result
        Error_ = 0
        Success = 1
    End Enum
#End Region

#Region "Items"
    ''' <summary>items.itemtype.</summary>
    Public Enum ItemType
        StandardItem = 1
        Service = 2
        Large_Pack_Item = 3
    End Enum

    ''' <summary>Which items the item finder shows.</summary>
    Public Enum ItemFilterType
        AllItems = 0
        RawItems = 1
        FinalProducts = 2
    End Enum

    ''' <summary>Sort order of the item price list.</summary>
    Public Enum EnumItemSortByField
        Code = 0
        Name = 1
        Partno = 2
        Serial = 3
    End Enum

    ''' <summary>itemprices.status.</summary>
    Public Enum EnumItemPriceStatus
        NotActive = 0
        Active = 1
        LimitedTime = 2
    End Enum

    ''' <summary>The inventory pricing policy kept in the d_stock_policy key ("avg" or "fifo").</summary>
    Public Enum EnumPricingPolicy
        AVG_Price_Policy = 0
        FIFO = 1
    End Enum

    ''' <summary>The price a stock valuation report puts on each item.</summary>
    Public Enum EnumStockPricingPolicy
        BuyPrice = 0
        SellPrice = 1
        AVGPrice = 2
        LastSellPrice = 3
        LastBuyPrice = 4
        LastBuyOrItemsInPrice = 5
        FIFO = 6
    End Enum
#End Region

#Region "Ledger move codes"
    ''' <summary>
    ''' cmoves.movecode. 0 is a plain entry (a discount typed in), 1 a sales document (the files'
    ''' "movecode=1" for client business).
    ''' </summary>
    Public Enum EnumCmovesCodes
        SalesDocument = 1
        CashPayment = 2
        ChecksPayments = 3
        KillDebt = 4
        InternalBalanceShif_Same_Client = 5
        CientTransfered = 6
        StartingBalance = 7
        TaxesDiscount = 8
    End Enum

    ''' <summary>cmoves.movecode of the rows a voucher writes; removed with the voucher.</summary>
    Public Enum CashMoveMovingCodes2
        Another_Entry = 0
        Sales_Invoice = EnumCmovesCodes.SalesDocument
        Purchase_Invoice = 9
        InnerPurchases = 10
        Inner_Transfer_Move = 11
        Inner_Sales = 12
        Sales_Order = 13
    End Enum

    ''' <summary>suppmoves.movecode. 0 is a plain entry, 1 a purchase document.</summary>
    Public Enum EnumSuppMovesCodes
        InternalBalanceShif_Same_Supplier = 5
        StartingBalance = 7
        Taxes_Discount = 8
    End Enum

    ''' <summary>suppmoves.movecode of the rows a voucher writes; removed with the voucher.</summary>
    Public Enum SupplierMoveMovingCodes
        Purchase_Invoice = 1
        InnerPurchases = 10
        IMEXP_Closing = 14
    End Enum

    ''' <summary>
    ''' safemoves.movecode. 0 is a plain cash move. The numbers the cash summary reads
    ''' (ReportsDB.GetTransSummaryReport): -1 the opening balance, 1 clients, 30/31 loans and
    ''' custodies, 52 cash collection of receivable cheques, 53 cash payment of payable ones (2 is
    ''' suppliers, 3 general expenses); the exchange codes take numbers it does not read.
    ''' </summary>
    Public Enum EnumSafeMovesCodes
        Clients = 1
        Starting_Balance = -1
        Exchange_Currency = 4
        Loans_and_Cares_In = 30
        Loans_and_Cares_out = 31
        Check_Gaba = 53
        Check_Bsta = 52
        Currency_Exchange_1 = 8
    End Enum

    ''' <summary>safemoves.movecode as the safe reports name it.</summary>
    Public Enum EnumSafeMoveTypeForReports
        Safe_Starting_Balance = EnumSafeMovesCodes.Starting_Balance
        Safe_POS_Sales_Entry = 9
    End Enum

    ''' <summary>bankmoves.movecode.</summary>
    Public Enum EnumBankMovesCodes
        Adjustment_Record = 0
        BankExpenses = 1
        Income_BankProfit = 2
        BankTransfers = 3
        Cash_WithDrawals_and_Deposits = 4
        Client_Payment = 5
        CollectingChecksintoAccount = 6
        Creditors_Accounts = 7
        Debitors_Accounts = 8
        DeducingChecksFromAccount = 9
        Drawers_Accounts = 10
        Starting_Balance = 11
        SupplierPayment = 12
        Exchange_Currency = 13
    End Enum

    ''' <summary>drawings.movecode.</summary>
    Public Enum EnumDrawingsMoveCodes
        Starting_Balance = 0
    End Enum

    ''' <summary>loanmoves.movecode.</summary>
    Public Enum EnumLoans_and_Cares_MoveCodes
        Starting_Balance = 0
    End Enum

    ''' <summary>adjmoves code filter; -1 shows all.</summary>
    Public Enum EnumAdjustmentCodes
        ShowAll = -1
    End Enum

    ''' <summary>ccview.costtype: where a cost-centre row comes from; -1 all.</summary>
    Public Enum EnumCostCenterRecordSource
        Filter_All = -1
        Journal_Entry = 0
        Purchase_Bill = 1
        Sales_Bill = 2
        Branch_Request = 3
        Branch_Response = 4
        Sales_Order = 5
    End Enum
#End Region

#Region "Cheques"
    ''' <summary>
    ''' guards.gtype: 0 receivable cheques in, 1 a movement of them, 2 payable cheques out (the
    ''' transactions summary reads 0 as in, 1 as out, 2 as payables).
    ''' </summary>
    Public Enum EnumGuardTypes
        Show_All = -1
        Rec_guardin = 0
        Chek_Movement = 1
        Pay_GuardOut = 2
    End Enum

    ''' <summary>guards.movecode of a receivable guard (1: a client paying by cheques).</summary>
    Public Enum EnumRecGuardsMovesCodes
        StartingBalance = 0
        Clients_Payments_by_checks = 1
        checks_Back_to_Clients = 2
        Suppliers = 3
        Creditors_Accounts = 4
        Debitors_Accounts = 5
        Dead_Debts = 6
        Drawers_and_Partners = 7
        General_Expenses = 8
        General_Income = 9
        Return_From_Bank = 10
    End Enum

    ''' <summary>guards.movecode of a cheque movement guard.</summary>
    Public Enum EnumMovementType
        Recievable_Check_Issue_To_Client = 1
    End Enum

    ''' <summary>checks.checktype.</summary>
    Public Enum EnumCheckType
        Recievable = 1
        Payable = 2
    End Enum

    ''' <summary>
    ''' checks.status: 0 in the safe, 1 under collection in the bank (the two "not collected"
    ''' states), 2 closed; -1 shows all.
    ''' </summary>
    Public Enum EnumCheckStatus
        ShowAll = -1
        In_safe = 0
        Under_Collection_in_Bank = 1
    End Enum

    ''' <summary>Collection filter of the cheque reports.</summary>
    Public Enum EnumCollectionStatus
        NotCollected = 0
        Collected = 1
    End Enum

    ''' <summary>clients.paymenttype.</summary>
    Public Enum EnumClientPaymentType
        Cash_Payment = 0
        Credit_Payment = 1
    End Enum
#End Region

End Module
