-- Database MC: the tables, views and stored procedures that 003_MCShared's DAOs keep and read
-- (one table per DAO, named and typed as its info class and readers have it). T-SQL for SQL
-- Server; the SQL Server stand-in (stubs/SqlServer) loads it at start.
-- Serial is the identity key of every table; Servernow is filled by the server, since the DAOs
-- never send it; dates the code keeps as day numbers are int (days since 1 Jan 1900).

-- ============================================================================================
-- Tables
-- ============================================================================================
create table [Bankmoves] (
    [Movedate] int null,
    [Serial] int identity(1,1) not null primary key,
    [Movetext] nvarchar(max) null,
    [Bank] int null,
    [Qtyin] decimal(18,4) null,
    [Qtyout] decimal(18,4) null,
    [Safemove] int null,
    [Guard] int null,
    [Scode] int null,
    [Movecode] int null,
    [Sidecode] int null,
    [Sidename] nvarchar(255) null,
    [Movename] nvarchar(255) null,
    [Adjustment] int null,
    [Servernow] datetime not null default getdate(),
    [Cc] int null,
    [Coin] int null,
    [Coinrate] decimal(18,4) null,
    [Groupkey] int null,
    [check] int null
)
GO

create table [Banks] (
    [Name] nvarchar(255) null,
    [Serial] int identity(1,1) not null primary key,
    [Remarks] nvarchar(max) null,
    [Accno] nvarchar(255) null,
    [Phone] nvarchar(255) null,
    [Fax] nvarchar(255) null,
    [Swiftdata] nvarchar(max) null,
    [Person] nvarchar(255) null,
    [Status] int null,
    [Branch] int null,
    [Code] int null
)
GO

create table [Checks] (
    [Paydate] int null,
    [Amount] decimal(18,4) null,
    [Person] nvarchar(255) null,
    [Bankname] nvarchar(255) null,
    [Serial] int identity(1,1) not null primary key,
    [Status] int null,
    [Rejected] int null,
    [Checktype] int null,
    [Remarks] nvarchar(max) null,
    [Manualno] nvarchar(255) null,
    [Safe] int null,
    [Bank] int null,
    [Closetext] nvarchar(max) null,
    [Closedate] int null,
    [Coin] int null,
    [Coinrate] decimal(18,4) null
)
GO

create table [Clients] (
    [Name] nvarchar(255) null,
    [Serial] int identity(1,1) not null primary key,
    [Phone] nvarchar(255) null,
    [Fax] nvarchar(255) null,
    [Mobile] nvarchar(255) null,
    [Address] nvarchar(max) null,
    [Person] nvarchar(255) null,
    [Climit] decimal(18,4) null,
    [Status] int null,
    [City] int null,
    [Area] int null,
    [ctype] int null,
    [Branch] int null,
    [Taxesno] nvarchar(255) null,
    [Commercialno] nvarchar(255) null,
    [Email] nvarchar(255) null,
    [Freedays] int null,
    [Code] int null,
    [Paymenttype] int null,
    [Salesman] int null,
    [Allowcoin] int null,
    [Servernow] datetime not null default getdate(),
    [Scode] int null,
    [DiffCacheTime] int null,
    [ManualCode] nvarchar(255) null,
    [MaxAllowedUnpaidChecks] decimal(18,4) null,
    [MaxAllowedChecksCreditDays] int null
)
GO

create table [ClientsAssets] (
    [Serial] int identity(1,1) not null primary key,
    [Status] int null,
    [Name] nvarchar(255) null,
    [Client] int null,
    [AssetType] int null,
    [Remarks] nvarchar(max) null,
    [Description] nvarchar(max) null,
    [Scode] int null,
    [Owner] int null,
    [Emailconnector] int null,
    [Createdon] int null,
    [Servernow] datetime not null default getdate(),
    [Notifylist] nvarchar(max) null
)
GO

create table [ClientsItemsLocks] (
    [ClientID] int null,
    [ItemCode] int null,
    [Store] int null,
    [QTY] decimal(18,4) null,
    [PackSize] decimal(18,4) null,
    [PackCode] int null,
    [Scode] int null,
    [ServerNow] datetime not null default getdate(),
    [LockStatus] int null,
    [Remarks] nvarchar(max) null,
    [LockValidTill] int null,
    [Serial] int identity(1,1) not null primary key,
    [servernow_Datex] int null default datediff(day, '19000101', getdate())
)
GO

create table [ClientsProjects] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Scode] int null,
    [Clientasset] int null,
    [Status] int null,
    [Emailconnector] int null,
    [Worker] int null,
    [Plannedstart] int null,
    [Plannedend] int null,
    [Remarks] nvarchar(max) null,
    [Notifylist] nvarchar(max) null,
    [Servernow] datetime not null default getdate()
)
GO

create table [ClientsRelatedCtypes] (
    [Serial] int identity(1,1) not null primary key,
    [Scode] int null,
    [Client] int null,
    [Ctype_] int null
)
GO

create table [ClientsSubscriptions] (
    [Serial] int identity(1,1) not null primary key,
    [Fromdate] int null,
    [Todate] int null,
    [Itemcode] int null,
    [Movetext] nvarchar(max) null,
    [Price] decimal(18,4) null,
    [Coin] int null,
    [Coinrate] decimal(18,4) null,
    [Client] int null,
    [Remarks] nvarchar(max) null,
    [Servernow] datetime not null default getdate(),
    [Scode] int null,
    [Status] int null
)
GO

create table [Cmoves] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Client] int null,
    [Document] int null,
    [Safemove] int null,
    [Movetext] nvarchar(max) null,
    [Invoices] decimal(18,4) null default 0,
    [Payments] decimal(18,4) null default 0,
    [Discount] decimal(18,4) null default 0,
    [Returned] decimal(18,4) null default 0,
    [Movecode] int null,
    [Guard] int null,
    [Bankmove] int null,
    [SourceDoc] int null,
    [Recno] int null,
    [Adjustment] int null,
    [Servernow] datetime not null default getdate(),
    [Groupkey] int null,
    [Coin] int null,
    [Coinrate] decimal(18,4) null,
    [Cc] int null,
    [Activity] int null,
    [Scode] int null
)
GO

create table [Ctypes] (
    [Name] nvarchar(255) null,
    [Serial] int identity(1,1) not null primary key,
    [Treecode] nvarchar(255) null,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [Parent] int null
)
GO

create table [CustomFields] (
    [Serial] int identity(1,1) not null primary key,
    [Entitytype] int null,
    [Sidecode] int null,
    [Fieldname] nvarchar(255) null,
    [Fieldvalue] nvarchar(max) null,
    [Datatype] int null,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [Customfield] int null
)
GO

create table [CustomFieldsTemplates] (
    [Serial] int identity(1,1) not null primary key,
    [Entitytype] int null,
    [Description] nvarchar(max) null,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [Name] nvarchar(255) null,
    [Datatype] int null,
    [Status] int null,
    [Category] int null
)
GO

create table [DocClasses] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Doctype] int null
)
GO

create table [Documents] (
    [Movedate] int null,
    [Serial] int identity(1,1) not null primary key,
    [Code] int null,
    [Doctype] int null,
    [Store] int null,
    [Sidecode] int null,
    [Amount] decimal(18,4) null,
    [Salestaxes] decimal(18,4) null,
    [Discount] decimal(18,4) null,
    [Additions] decimal(18,4) null,
    [Remarks] nvarchar(max) null,
    [Scode] int null,
    [Movetext] nvarchar(max) null,
    [Basedocument] int null,
    [Salesman] int null,
    [Hasmovement] int null,
    [Pos] int null,
    [Servernow] datetime not null default getdate(),
    [Safemove] int null,
    [Discount1] decimal(18,4) null,
    [Discount2] decimal(18,4) null,
    [Duedate] int null,
    [Docclass] int null,
    [Discount3] decimal(18,4) null,
    [Shift] int null,
    [Cc] int null,
    [Coin] int null,
    [Coinrate] decimal(18,4) null,
    [Activity] int null,
    [Visatype] int null,
    [Visano] nvarchar(255) null,
    [Visacustomername] nvarchar(255) null,
    [Visacommission] decimal(18,4) null,
    [InventorySideCode] int null,
    [Vehicle] int null,
    [VisaPayment] decimal(18,4) null,
    [PosUnPaid] decimal(18,4) null default 0
)
GO

create table [GeneralEvents] (
    [Serial] int identity(1,1) not null primary key,
    [EntityType] int null,
    [EntityCode] int null,
    [Scode] int null,
    [Name] nvarchar(255) null,
    [Remarks] nvarchar(max) null,
    [Isactive] int null,
    [Servernow] datetime not null default getdate(),
    [EventDate] int null,
    [Remindtype] int null
)
GO

create table [Guards] (
    [Movedate] int null,
    [Serial] int identity(1,1) not null primary key,
    [Gtype] int null,
    [Code] int null,
    [Remarks] nvarchar(max) null,
    [Scode] int null,
    [Movecode] int null,
    [Sidecode] int null,
    [Sidename] nvarchar(255) null,
    [Movename] nvarchar(255) null,
    [Movetext] nvarchar(max) null,
    [Safe] int null,
    [Cc] int null,
    [Activity] int null,
    [Servernow] datetime not null default getdate(),
    [Coin] int null,
    [Coinrate] decimal(18,4) null
)
GO

create table [ImConItems] (
    [Serial] int identity(1,1) not null primary key,
    [Itemcode] int null,
    [Qty] decimal(18,4) null,
    [Packsize] decimal(18,4) null,
    [Packcode] int null,
    [Weight] decimal(18,4) null,
    [Volume] decimal(18,4) null,
    [Remarks] nvarchar(max) null,
    [Servernow] datetime not null default getdate(),
    [Scode] int null,
    [Lc] int null,
    [Container] int null
)
GO

create table [ImContainers] (
    [Serial] int identity(1,1) not null primary key,
    [Containerno] nvarchar(255) null,
    [Lc] int null,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [Packinglistno] nvarchar(255) null,
    [Markings] nvarchar(max) null,
    [Remarks] nvarchar(max) null
)
GO

create table [ImContracts] (
    [Serial] int identity(1,1) not null primary key,
    [Scode] int null,
    [Movedate] int null,
    [Coin] int null,
    [Coinrate] decimal(18,4) null,
    [Remarks] nvarchar(max) null,
    [Name] nvarchar(255) null,
    [Code] nvarchar(255) null,
    [Status] int null,
    [Servernow] datetime not null default getdate(),
    [Supplier] int null
)
GO

create table [IMExpMoves] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Lc] int null,
    [Movetext] nvarchar(max) null,
    [Amount] decimal(18,4) null,
    [Coin] int null,
    [Coinrate] decimal(18,4) null,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [Imetype] int null,
    [Safemove] int null,
    [Bankmove] int null,
    [Guard] int null,
    [Adjustment] int null,
    [IMExpClassType] int null,
    [AdjMoveID] int null,
    [Document] int null
)
GO

create table [ImItems] (
    [Serial] int identity(1,1) not null primary key,
    [Itemcode] int null,
    [Price] decimal(18,4) null,
    [Qty] decimal(18,4) null,
    [Qty2] decimal(18,4) null,
    [Remarks] nvarchar(max) null,
    [Sidetype] int null,
    [Sidecode] int null,
    [Packsize] decimal(18,4) null,
    [Packcode] int null
)
GO

create table [IMLCs] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Supplierinvoiceno] nvarchar(255) null,
    [Supplierproformano] nvarchar(255) null,
    [Remarks] nvarchar(max) null,
    [Bank] int null,
    [Estfreightdate] int null,
    [Actualfreightdate] int null,
    [Blno] nvarchar(255) null,
    [Ffname] nvarchar(255) null,
    [Sealinename] nvarchar(255) null,
    [Loadingport] nvarchar(255) null,
    [Arrivalport] nvarchar(255) null,
    [Coinrate] decimal(18,4) null,
    [Customsbroker] nvarchar(255) null,
    [Country] int null,
    [Customsdocno] nvarchar(255) null,
    [Estdeliverydate] int null,
    [Actualdeliverydate] int null,
    [Imcontract] int null,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [Status] int null
)
GO

create table [ImRequiredDocs] (
    [Serial] int identity(1,1) not null primary key,
    [Contract] int null,
    [Remarks] nvarchar(max) null,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [LC] int null,
    [Duedate] int null,
    [Movedate] int null,
    [Status] int null,
    [Opremarks] nvarchar(max) null,
    [DocName] nvarchar(255) null
)
GO

create table [Income] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Itype] int null,
    [Movetext] nvarchar(max) null,
    [Safemove] int null,
    [Guard] int null,
    [Bankmove] int null,
    [Amount] decimal(18,4) null,
    [Coin] int null,
    [Coinrate] decimal(18,4) null,
    [Cc] int null,
    [Activity] int null,
    [Servernow] datetime not null default getdate(),
    [Adjustment] int null,
    [Document] int null
)
GO

create table [Itemmoves] (
    [Serial] bigint identity(1,1) not null primary key,
    [Movedate] int null,
    [Store] int null,
    [Itemcode] int null,
    [Qtyin] decimal(18,4) null,
    [Qtyout] decimal(18,4) null,
    [Price] decimal(18,4) null,
    [Document] int null,
    [Posdoc] int null,
    [Movecode] int null,
    [Salestaxes] decimal(18,4) null,
    [Movetext] nvarchar(max) null,
    [Addvalue] decimal(18,4) null,
    [Batchno] nvarchar(255) null,
    [Discount] decimal(18,4) null,
    [Discountprecentage] decimal(18,4) null,
    [Remarks] nvarchar(max) null,
    [Qty2in] decimal(18,4) null,
    [Qty2out] decimal(18,4) null,
    [Relateditem] int null,
    [Packsize] decimal(18,4) null,
    [Packcode] int null,
    [Worker] int null,
    [Avgbprice] decimal(18,4) null,
    [Servernow] datetime not null default getdate(),
    [Rentalcontract] int null,
    [LinkedTransType] int null,
    [LinkedTransID] int null,
    [C1] int null,
    [C2] int null,
    [OptionalValue1] nvarchar(255) null,
    [OptionalValue2] nvarchar(255) null,
    [OptionalValue3] nvarchar(255) null
)
GO

create table [ItemPrices] (
    [Serial] int identity(1,1) not null primary key,
    [Startdatetime] int null,
    [Enddatetime] int null,
    [Itemcode] int null,
    [Status] int null,
    [Price] decimal(18,4) null,
    [Fromqty] decimal(18,4) null,
    [Toqty] decimal(18,4) null,
    [Packname] nvarchar(255) null,
    [Discount] decimal(18,4) null,
    [Offertype] int null,
    [C1] int null,
    [C2] int null
)
GO

create table [Items] (
    [Name] nvarchar(255) null,
    [Serial] int identity(1,1) not null primary key,
    [Code] nvarchar(255) null,
    [Supplier] int null,
    [Maingroup] int null,
    [Subgroup] int null,
    [Remarks] nvarchar(max) null,
    [Buyprice] decimal(18,4) null,
    [Sellprice] decimal(18,4) null,
    [Minstock] decimal(18,4) null,
    [Maxstock] decimal(18,4) null,
    [Status] int null,
    [Salestaxes] decimal(18,4) null,
    [Packsize] int null,
    [Orderqty] decimal(18,4) null,
    [Lastupdate] datetime null,
    [Partno] nvarchar(255) null,
    [Weight] decimal(18,4) null,
    [Volume] decimal(18,4) null,
    [Branch] int null,
    [Treegroup] int null,
    [Group3] int null,
    [Isproduct] int null,
    [Israw] int null,
    [Showonline] int null,
    [Sellprice2] decimal(18,4) null,
    [Sellprice3] decimal(18,4) null,
    [Sellprice4] decimal(18,4) null,
    [Minsellprice] decimal(18,4) null,
    [Internetprice] decimal(18,4) null,
    [Group4] int null,
    [Hasbatchno] int null,
    [Ename] nvarchar(255) null,
    [Itemtype] int null,
    [Costcoin] int null,
    [Exwork] decimal(18,4) null,
    [DiffCacheTime] int null,
    [Unit] nvarchar(255) null,
    -- the item's place in the group tree, as treegroups.treetext spells it (FrmFindItem's group filter)
    [Treetext] nvarchar(max) null
)
GO

create table [Items_c1c2_Setup] (
    [Serial] int identity(1,1) not null primary key,
    [Itemcode] int null,
    [SideType] int null,
    [Sidecode] int null,
    [BuyPriceModifier] decimal(18,4) null,
    [SellPrice1Modifier] decimal(18,4) null,
    [SellPrice2Modifier] decimal(18,4) null,
    [Sellprice3Modifier] decimal(18,4) null,
    [Sellprice4modifier] decimal(18,4) null,
    [Scode] int null,
    [Displayorder] int null
)
GO

create table [Items_PriceChangesLog] (
    [Serial] int identity(1,1) not null primary key,
    [Itemcode] int null,
    [FieldType] int null,
    [Servernowx] int null default datediff(day, '19000101', getdate()),
    [Originalfieldvalue] decimal(18,4) null,
    [Newfieldvalue] decimal(18,4) null,
    [Scode] int null,
    [Servernow] datetime not null default getdate()
)
GO

create table [ItemsAddOns] (
    [Serial] int identity(1,1) not null primary key,
    [Itemcode] int null,
    [Status] int null,
    [Name] nvarchar(255) null
)
GO

create table [LCExpDetails] (
    [Serial] int identity(1,1) not null primary key,
    [Lc] int null,
    [Imetype] int null,
    [Imexpcategory] int null,
    [Amount] decimal(18,4) null,
    [Estamount] decimal(18,4) null,
    [Servernow] datetime not null default getdate(),
    [Scode] int null,
    [Precentage] decimal(18,4) null,
    [Qty] decimal(18,4) null,
    [Itemcode] int null,
    [Packsize] decimal(18,4) null,
    [Packcode] int null
)
GO

create table [LoanMoves] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Movetext] nvarchar(max) null,
    [Safemove] int null,
    [Loan] decimal(18,4) null,
    [Payment] decimal(18,4) null,
    [Loancode] int null,
    [Movecode] int null,
    [Adjustment] int null
)
GO

create table [Loans] (
    [Name] nvarchar(255) null,
    [Serial] int identity(1,1) not null primary key,
    [Status] int null,
    [Remarks] nvarchar(max) null,
    [Code] int null,
    [Branch] int null,
    [Scode] int null,
    [Servernow] datetime not null default getdate()
)
GO

create table [Maingroups] (
    [Name] nvarchar(255) null,
    [Serial] int identity(1,1) not null primary key,
    [SalesAccountingCode] int null,
    [PurchasesAccountingCode] int null,
    [SalesReturnsAccountingCode] int null,
    [PurchaseReturnsAccountingCode] int null
)
GO

create table [MCUsersLogs] (
    [Serial] int identity(1,1) not null primary key,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [Entitytype] int null,
    [Sidecode] int null,
    [Details] nvarchar(max) null,
    [Actioncategory] int null,
    [Actiontype] int null,
    [Userremarks] nvarchar(max) null
)
GO

create table [Pics] (
    [Serial] int identity(1,1) not null primary key,
    [Picx] varbinary(max) null,
    [Category] int null,
    [Keycode] int null,
    [Status] int null,
    [Smallpic] varbinary(max) null
)
GO

create table [Pos] (
    [Name] nvarchar(255) null,
    [Serial] int identity(1,1) not null primary key,
    [Status] int null,
    [Store] int null,
    [Passx] nvarchar(255) null,
    [Allowdelete] int null,
    [Client] int null,
    [Maingroup] int null,
    [Pricepolicy] int null,
    [Branch] int null,
    [Setupfields] nvarchar(max) null,
    [Servernow] datetime not null default getdate(),
    [Scode] int null
)
GO

create table [POS_Outlets] (
    [Serial] int identity(1,1) not null primary key,
    [Pos] int null,
    [Outlet] int null,
    [Scode] int null,
    [Servernow] datetime not null default getdate()
)
GO

create table [RentalContracts] (
    [Serial] int identity(1,1) not null primary key,
    [Code] nvarchar(255) null,
    [Fromdate] int null,
    [Fromtime] int null,
    [Todate] int null,
    [Totime] int null,
    [Client] int null,
    [Maxhours] int null,
    [Maxkm] int null,
    [Sidetype] int null,
    [Sidecode] int null,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [Remarks] nvarchar(max) null,
    [Startlocation] nvarchar(255) null,
    [Endlocation] nvarchar(255) null,
    [Fromworker] int null,
    [Toworker] int null,
    [Startkm] int null,
    [Endkm] int null,
    [ContractStatus] int null,
    [Document] int null,
    [Itemcode] int null,
    [Amount] decimal(18,4) null,
    [Coin] int null
)
GO

create table [Res_TableMoves] (
    [Serial] int identity(1,1) not null primary key,
    [Restable] int null,
    [Status] int null,
    [Itemcode] int null,
    [Qty] decimal(18,4) null,
    [Price] decimal(18,4) null,
    [Document] int null,
    [Ordertime] datetime null default getdate(),
    [Closetime] datetime null,
    [Salesman] int null,
    [Remarks] nvarchar(max) null,
    [Pos] int null,
    [Groupkey] nvarchar(255) null
)
GO

create table [Res_Tables] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Scode] int null,
    [Status] int null,
    [Outlet] int null,
    [Section] int null,
    [Pax] int null,
    [Remarks] nvarchar(max) null,
    [Mincharge] int null,
    [Servernow] datetime not null default getdate()
)
GO

create table [ResKitchenDisplayUnits] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int null,
    [Branch] int null,
    [Pincode] nvarchar(255) null,
    [Servernow] datetime not null default getdate(),
    [Scode] int null,
    [DisplayType] int null,
    [StartTimex] int null
)
GO

create table [RouteClients] (
    [Serial] int identity(1,1) not null primary key,
    [Client] int null,
    [Scode] int null,
    [Remarks] nvarchar(max) null,
    [Route] int null,
    [Servernow] datetime not null default getdate()
)
GO

create table [RouteMoves] (
    [Movedate] int null,
    [Client] int null,
    [Route] int null,
    [Supervisor] int null,
    [Salesman] int null,
    [Vehicle] int null,
    [Driver] int null,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [Routeremarks] nvarchar(max) null,
    [Opremarks] nvarchar(max) null,
    [Status] int null,
    [Serial] int identity(1,1) not null primary key
)
GO

create table [Routes] (
    [Name] nvarchar(255) null,
    [Serial] int identity(1,1) not null primary key,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [Supervisor] int null,
    [Remarks] nvarchar(max) null,
    [Status] int null,
    [Branch] int null
)
GO

create table [Safemoves] (
    [Movedate] int null,
    [Serial] int identity(1,1) not null primary key,
    [Safe] int null,
    [Qtyin] decimal(18,4) null,
    [Qtyout] decimal(18,4) null,
    [Scode] int null,
    [Movetext] nvarchar(max) null,
    [Flag] int null,
    [Movecode] int null,
    [Sidecode] int null,
    [Code] int null,
    [Check] int null,
    [Bankmove] int null,
    [Sidename] nvarchar(255) null,
    [Pos] int null,
    [Adjustment] int null,
    [Servernow] datetime not null default getdate(),
    [Cc] int null,
    [Coin] int null,
    [Groupkey] int null,
    [Coinrate] decimal(18,4) null,
    [Collector] int null,
    [PaidToPersonName] nvarchar(255) null,
    [PaidToIDNo] nvarchar(255) null
)
GO

create table [Safes] (
    [Name] nvarchar(255) null,
    [Serial] int identity(1,1) not null primary key,
    [Remarks] nvarchar(max) null,
    [Status] int null,
    [Branch] int null,
    [Code] int null,
    [Allowcoin] int null,
    [Startcode] int null,
    [Endcode] int null
)
GO

create table [Schedules] (
    [Serial] int identity(1,1) not null primary key,
    [Worker] int null,
    [Fromtime] int null,
    [Totime] int null,
    [Movedate] nvarchar(255) null,
    [Itemcode] int null,
    [Movetext] nvarchar(max) null,
    [Scode] int null,
    [Servernow] datetime not null default getdate(),
    [Client] int null,
    [ScheduleType] int null,
    [SalesMan] int null,
    [Branch] int null,
    [Resource] int null,
    [Status] int null,
    [OperationRemarks] nvarchar(max) null
)
GO

create table [SoftUsersAddOns] (
    [Serial] int identity(1,1) not null primary key,
    [Scode] int null,
    [Keyname] nvarchar(255) null,
    [Keyvalue] nvarchar(max) null
)
GO

create table [StoresCustomItemLimits] (
    [Serial] int identity(1,1) not null primary key,
    [Itemcode] int null,
    [Store] int null,
    [Minqty] decimal(18,4) null,
    [Maxqty] decimal(18,4) null,
    [Reorderlimit] decimal(18,4) null,
    [Scode] int null
)
GO

create table [Suppmoves] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Supplier] int null,
    [Document] int null,
    [Safemove] int null,
    [Movetext] nvarchar(max) null,
    [Invoices] decimal(18,4) null default 0,
    [Payments] decimal(18,4) null default 0,
    [Returned] decimal(18,4) null default 0,
    [Discount] decimal(18,4) null default 0,
    [Movecode] int null,
    [Guard] int null,
    [Bankmove] int null,
    [Sourcedoc] int null,
    [Recno] int null,
    [Adjustment] int null,
    [Servernow] datetime not null default getdate(),
    [Groupkey] int null,
    [Coin] int null,
    [Coinrate] decimal(18,4) null,
    [Cc] int null,
    [Activity] int null,
    [Scode] int null
)
GO

-- ============================================================================================
-- Unique indexes: a second row with the same key fails with error 2601, which SaveData reports
-- as SavedBefore.
-- ============================================================================================
create unique index [IX_Banks_Name] on [Banks] ([Name])
GO
create unique index [IX_Safes_Name] on [Safes] ([Name])
GO
create unique index [IX_Loans_Name] on [Loans] ([Name])
GO
create unique index [IX_Pos_Name] on [Pos] ([Name])
GO
create unique index [IX_Routes_Name] on [Routes] ([Name])
GO
create unique index [IX_Maingroups_Name] on [Maingroups] ([Name])
GO
create unique index [IX_Items_Code] on [Items] ([Code])
GO
create unique index [IX_CustomFieldsTemplates_Name] on [CustomFieldsTemplates] ([Entitytype], [Name])
GO
create unique index [IX_SoftUsersAddOns_Key] on [SoftUsersAddOns] ([Scode], [Keyname])
GO
create unique index [IX_StoresCustomItemLimits_Item] on [StoresCustomItemLimits] ([Itemcode], [Store])
GO
create unique index [IX_ClientsRelatedCtypes_Link] on [ClientsRelatedCtypes] ([Client], [ctype])
GO
create unique index [IX_POS_Outlets_Link] on [POS_Outlets] ([Pos], [Outlet])
GO
create unique index [IX_RouteClients_Link] on [RouteClients] ([Route], [Client])
GO

-- ============================================================================================
-- Add<X>: @Serial = 0 inserts and returns the new key in @newcode; any other @Serial updates that
-- row (and returns it in @newcode).
-- ============================================================================================
create procedure [Addctype]
    @Serial int,
    @Name nvarchar(255),
    @Treecode nvarchar(255),
    @Scode int,
    @Parent int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [Ctypes] ([Name], [Treecode], [Scode], [Parent])
        values (@Name, @Treecode, @Scode, @Parent)
        set @newcode = scope_identity()
    end
    else
    begin
        update [Ctypes] set [Name] = @Name, [Treecode] = @Treecode, [Scode] = @Scode, [Parent] = @Parent
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddCustomFieldsTemplate]
    @Serial int,
    @Entitytype int,
    @Description nvarchar(max),
    @Scode int,
    @Name nvarchar(255),
    @Datatype int,
    @Status int,
    @Category int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [CustomFieldsTemplates] ([Entitytype], [Description], [Scode], [Name], [Datatype], [Status], [Category])
        values (@Entitytype, @Description, @Scode, @Name, @Datatype, @Status, @Category)
        set @newcode = scope_identity()
    end
    else
    begin
        update [CustomFieldsTemplates] set [Entitytype] = @Entitytype, [Description] = @Description, [Scode] = @Scode, [Name] = @Name, [Datatype] = @Datatype, [Status] = @Status, [Category] = @Category
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddCustomField]
    @Serial int,
    @Entitytype int,
    @Sidecode int,
    @Fieldname nvarchar(255),
    @Fieldvalue nvarchar(max),
    @Datatype int,
    @Scode int,
    @Customfield int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [CustomFields] ([Entitytype], [Sidecode], [Fieldname], [Fieldvalue], [Datatype], [Scode], [Customfield])
        values (@Entitytype, @Sidecode, @Fieldname, @Fieldvalue, @Datatype, @Scode, @Customfield)
        set @newcode = scope_identity()
    end
    else
    begin
        update [CustomFields] set [Entitytype] = @Entitytype, [Sidecode] = @Sidecode, [Fieldname] = @Fieldname, [Fieldvalue] = @Fieldvalue, [Datatype] = @Datatype, [Scode] = @Scode, [Customfield] = @Customfield
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddGeneralEvent]
    @Serial int,
    @EntityType int,
    @EntityCode int,
    @Scode int,
    @Name nvarchar(255),
    @Remarks nvarchar(max),
    @Isactive int,
    @EventDate int,
    @Remindtype int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [GeneralEvents] ([EntityType], [EntityCode], [Scode], [Name], [Remarks], [Isactive], [EventDate], [Remindtype])
        values (@EntityType, @EntityCode, @Scode, @Name, @Remarks, @Isactive, @EventDate, @Remindtype)
        set @newcode = scope_identity()
    end
    else
    begin
        update [GeneralEvents] set [EntityType] = @EntityType, [EntityCode] = @EntityCode, [Scode] = @Scode, [Name] = @Name, [Remarks] = @Remarks, [Isactive] = @Isactive, [EventDate] = @EventDate, [Remindtype] = @Remindtype
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddIMLC]
    @Serial int,
    @Name nvarchar(255),
    @Supplierinvoiceno nvarchar(255),
    @Supplierproformano nvarchar(255),
    @Remarks nvarchar(max),
    @Bank int,
    @Estfreightdate int,
    @Actualfreightdate int,
    @Blno nvarchar(255),
    @Ffname nvarchar(255),
    @Sealinename nvarchar(255),
    @Loadingport nvarchar(255),
    @Arrivalport nvarchar(255),
    @Coinrate decimal(18,4),
    @Customsbroker nvarchar(255),
    @Country int,
    @Customsdocno nvarchar(255),
    @Estdeliverydate int,
    @Actualdeliverydate int,
    @Imcontract int,
    @Scode int,
    @Status int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [IMLCs] ([Name], [Supplierinvoiceno], [Supplierproformano], [Remarks], [Bank], [Estfreightdate], [Actualfreightdate], [Blno], [Ffname], [Sealinename], [Loadingport], [Arrivalport], [Coinrate], [Customsbroker], [Country], [Customsdocno], [Estdeliverydate], [Actualdeliverydate], [Imcontract], [Scode], [Status])
        values (@Name, @Supplierinvoiceno, @Supplierproformano, @Remarks, @Bank, @Estfreightdate, @Actualfreightdate, @Blno, @Ffname, @Sealinename, @Loadingport, @Arrivalport, @Coinrate, @Customsbroker, @Country, @Customsdocno, @Estdeliverydate, @Actualdeliverydate, @Imcontract, @Scode, @Status)
        set @newcode = scope_identity()
    end
    else
    begin
        update [IMLCs] set [Name] = @Name, [Supplierinvoiceno] = @Supplierinvoiceno, [Supplierproformano] = @Supplierproformano, [Remarks] = @Remarks, [Bank] = @Bank, [Estfreightdate] = @Estfreightdate, [Actualfreightdate] = @Actualfreightdate, [Blno] = @Blno, [Ffname] = @Ffname, [Sealinename] = @Sealinename, [Loadingport] = @Loadingport, [Arrivalport] = @Arrivalport, [Coinrate] = @Coinrate, [Customsbroker] = @Customsbroker, [Country] = @Country, [Customsdocno] = @Customsdocno, [Estdeliverydate] = @Estdeliverydate, [Actualdeliverydate] = @Actualdeliverydate, [Imcontract] = @Imcontract, [Scode] = @Scode, [Status] = @Status
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddImConItem]
    @Serial int,
    @Itemcode int,
    @Qty decimal(18,4),
    @Packsize decimal(18,4),
    @Packcode int,
    @Weight decimal(18,4),
    @Volume decimal(18,4),
    @Remarks nvarchar(max),
    @Scode int,
    @Lc int,
    @Container int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [ImConItems] ([Itemcode], [Qty], [Packsize], [Packcode], [Weight], [Volume], [Remarks], [Scode], [Lc], [Container])
        values (@Itemcode, @Qty, @Packsize, @Packcode, @Weight, @Volume, @Remarks, @Scode, @Lc, @Container)
        set @newcode = scope_identity()
    end
    else
    begin
        update [ImConItems] set [Itemcode] = @Itemcode, [Qty] = @Qty, [Packsize] = @Packsize, [Packcode] = @Packcode, [Weight] = @Weight, [Volume] = @Volume, [Remarks] = @Remarks, [Scode] = @Scode, [Lc] = @Lc, [Container] = @Container
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddImContainer]
    @Serial int,
    @Containerno nvarchar(255),
    @Lc int,
    @Scode int,
    @Packinglistno nvarchar(255),
    @Markings nvarchar(max),
    @Remarks nvarchar(max),
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [ImContainers] ([Containerno], [Lc], [Scode], [Packinglistno], [Markings], [Remarks])
        values (@Containerno, @Lc, @Scode, @Packinglistno, @Markings, @Remarks)
        set @newcode = scope_identity()
    end
    else
    begin
        update [ImContainers] set [Containerno] = @Containerno, [Lc] = @Lc, [Scode] = @Scode, [Packinglistno] = @Packinglistno, [Markings] = @Markings, [Remarks] = @Remarks
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddImContract]
    @Serial int,
    @Scode int,
    @Movedate int,
    @Coin int,
    @Coinrate decimal(18,4),
    @Remarks nvarchar(max),
    @Name nvarchar(255),
    @Code nvarchar(255),
    @Status int,
    @Supplier int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [ImContracts] ([Scode], [Movedate], [Coin], [Coinrate], [Remarks], [Name], [Code], [Status], [Supplier])
        values (@Scode, @Movedate, @Coin, @Coinrate, @Remarks, @Name, @Code, @Status, @Supplier)
        set @newcode = scope_identity()
    end
    else
    begin
        update [ImContracts] set [Scode] = @Scode, [Movedate] = @Movedate, [Coin] = @Coin, [Coinrate] = @Coinrate, [Remarks] = @Remarks, [Name] = @Name, [Code] = @Code, [Status] = @Status, [Supplier] = @Supplier
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddImItem]
    @Serial int,
    @Itemcode int,
    @Price decimal(18,4),
    @Qty decimal(18,4),
    @Qty2 decimal(18,4),
    @Remarks nvarchar(max),
    @Sidetype int,
    @Sidecode int,
    @Packsize decimal(18,4),
    @Packcode int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [ImItems] ([Itemcode], [Price], [Qty], [Qty2], [Remarks], [Sidetype], [Sidecode], [Packsize], [Packcode])
        values (@Itemcode, @Price, @Qty, @Qty2, @Remarks, @Sidetype, @Sidecode, @Packsize, @Packcode)
        set @newcode = scope_identity()
    end
    else
    begin
        update [ImItems] set [Itemcode] = @Itemcode, [Price] = @Price, [Qty] = @Qty, [Qty2] = @Qty2, [Remarks] = @Remarks, [Sidetype] = @Sidetype, [Sidecode] = @Sidecode, [Packsize] = @Packsize, [Packcode] = @Packcode
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddLCExpDetail]
    @Serial int,
    @Lc int,
    @Imetype int,
    @Imexpcategory int,
    @Amount decimal(18,4),
    @Estamount decimal(18,4),
    @Scode int,
    @Precentage decimal(18,4),
    @Qty decimal(18,4),
    @Itemcode int,
    @Packsize decimal(18,4),
    @Packcode int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [LCExpDetails] ([Lc], [Imetype], [Imexpcategory], [Amount], [Estamount], [Scode], [Precentage], [Qty], [Itemcode], [Packsize], [Packcode])
        values (@Lc, @Imetype, @Imexpcategory, @Amount, @Estamount, @Scode, @Precentage, @Qty, @Itemcode, @Packsize, @Packcode)
        set @newcode = scope_identity()
    end
    else
    begin
        update [LCExpDetails] set [Lc] = @Lc, [Imetype] = @Imetype, [Imexpcategory] = @Imexpcategory, [Amount] = @Amount, [Estamount] = @Estamount, [Scode] = @Scode, [Precentage] = @Precentage, [Qty] = @Qty, [Itemcode] = @Itemcode, [Packsize] = @Packsize, [Packcode] = @Packcode
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [Addpos]
    @Serial int,
    @Name nvarchar(255),
    @Status int,
    @Store int,
    @Passx nvarchar(255),
    @Allowdelete int,
    @Client int,
    @Maingroup int,
    @Pricepolicy int,
    @Branch int,
    @Setupfields nvarchar(max),
    @Scode int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [Pos] ([Name], [Status], [Store], [Passx], [Allowdelete], [Client], [Maingroup], [Pricepolicy], [Branch], [Setupfields], [Scode])
        values (@Name, @Status, @Store, @Passx, @Allowdelete, @Client, @Maingroup, @Pricepolicy, @Branch, @Setupfields, @Scode)
        set @newcode = scope_identity()
    end
    else
    begin
        update [Pos] set [Name] = @Name, [Status] = @Status, [Store] = @Store, [Passx] = @Passx, [Allowdelete] = @Allowdelete, [Client] = @Client, [Maingroup] = @Maingroup, [Pricepolicy] = @Pricepolicy, [Branch] = @Branch, [Setupfields] = @Setupfields, [Scode] = @Scode
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddPOS_Outlet]
    @Serial int,
    @Pos int,
    @Outlet int,
    @Scode int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [POS_Outlets] ([Pos], [Outlet], [Scode])
        values (@Pos, @Outlet, @Scode)
        set @newcode = scope_identity()
    end
    else
    begin
        update [POS_Outlets] set [Pos] = @Pos, [Outlet] = @Outlet, [Scode] = @Scode
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddResKitchenDisplayUnit]
    @Serial int,
    @Name nvarchar(255),
    @Status int,
    @Branch int,
    @Pincode nvarchar(255),
    @Scode int,
    @DisplayType int,
    @StartTimex int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [ResKitchenDisplayUnits] ([Name], [Status], [Branch], [Pincode], [Scode], [DisplayType], [StartTimex])
        values (@Name, @Status, @Branch, @Pincode, @Scode, @DisplayType, @StartTimex)
        set @newcode = scope_identity()
    end
    else
    begin
        update [ResKitchenDisplayUnits] set [Name] = @Name, [Status] = @Status, [Branch] = @Branch, [Pincode] = @Pincode, [Scode] = @Scode, [DisplayType] = @DisplayType, [StartTimex] = @StartTimex
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddRes_TableMove]
    @Serial int,
    @Restable int,
    @Status int,
    @Itemcode int,
    @Qty decimal(18,4),
    @Price decimal(18,4),
    @Document int,
    @Salesman int,
    @Remarks nvarchar(max),
    @Pos int,
    @Groupkey nvarchar(255),
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [Res_TableMoves] ([Restable], [Status], [Itemcode], [Qty], [Price], [Document], [Salesman], [Remarks], [Pos], [Groupkey])
        values (@Restable, @Status, @Itemcode, @Qty, @Price, @Document, @Salesman, @Remarks, @Pos, @Groupkey)
        set @newcode = scope_identity()
    end
    else
    begin
        update [Res_TableMoves] set [Restable] = @Restable, [Status] = @Status, [Itemcode] = @Itemcode, [Qty] = @Qty, [Price] = @Price, [Document] = @Document, [Salesman] = @Salesman, [Remarks] = @Remarks, [Pos] = @Pos, [Groupkey] = @Groupkey
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddRes_Table]
    @Serial int,
    @Name nvarchar(255),
    @Scode int,
    @Status int,
    @Outlet int,
    @Section int,
    @Pax int,
    @Remarks nvarchar(max),
    @Mincharge int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [Res_Tables] ([Name], [Scode], [Status], [Outlet], [Section], [Pax], [Remarks], [Mincharge])
        values (@Name, @Scode, @Status, @Outlet, @Section, @Pax, @Remarks, @Mincharge)
        set @newcode = scope_identity()
    end
    else
    begin
        update [Res_Tables] set [Name] = @Name, [Scode] = @Scode, [Status] = @Status, [Outlet] = @Outlet, [Section] = @Section, [Pax] = @Pax, [Remarks] = @Remarks, [Mincharge] = @Mincharge
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddRouteClient]
    @Serial int,
    @Client int,
    @Scode int,
    @Remarks nvarchar(max),
    @Route int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [RouteClients] ([Client], [Scode], [Remarks], [Route])
        values (@Client, @Scode, @Remarks, @Route)
        set @newcode = scope_identity()
    end
    else
    begin
        update [RouteClients] set [Client] = @Client, [Scode] = @Scode, [Remarks] = @Remarks, [Route] = @Route
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddRouteMove]
    @Serial int,
    @Movedate int,
    @Client int,
    @Route int,
    @Supervisor int,
    @Salesman int,
    @Vehicle int,
    @Driver int,
    @Scode int,
    @Routeremarks nvarchar(max),
    @Opremarks nvarchar(max),
    @Status int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [RouteMoves] ([Movedate], [Client], [Route], [Supervisor], [Salesman], [Vehicle], [Driver], [Scode], [Routeremarks], [Opremarks], [Status])
        values (@Movedate, @Client, @Route, @Supervisor, @Salesman, @Vehicle, @Driver, @Scode, @Routeremarks, @Opremarks, @Status)
        set @newcode = scope_identity()
    end
    else
    begin
        update [RouteMoves] set [Movedate] = @Movedate, [Client] = @Client, [Route] = @Route, [Supervisor] = @Supervisor, [Salesman] = @Salesman, [Vehicle] = @Vehicle, [Driver] = @Driver, [Scode] = @Scode, [Routeremarks] = @Routeremarks, [Opremarks] = @Opremarks, [Status] = @Status
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddRoute]
    @Serial int,
    @Name nvarchar(255),
    @Scode int,
    @Remarks nvarchar(max),
    @Status int,
    @Branch int,
    @Supervisor int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [Routes] ([Name], [Scode], [Remarks], [Status], [Branch], [Supervisor])
        values (@Name, @Scode, @Remarks, @Status, @Branch, @Supervisor)
        set @newcode = scope_identity()
    end
    else
    begin
        update [Routes] set [Name] = @Name, [Scode] = @Scode, [Remarks] = @Remarks, [Status] = @Status, [Branch] = @Branch, [Supervisor] = @Supervisor
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [Addsafe]
    @Serial int,
    @Name nvarchar(255),
    @Remarks nvarchar(max),
    @Status int,
    @Branch int,
    @Code int,
    @Allowcoin int,
    @Startcode int,
    @Endcode int,
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [Safes] ([Name], [Remarks], [Status], [Branch], [Code], [Allowcoin], [Startcode], [Endcode])
        values (@Name, @Remarks, @Status, @Branch, @Code, @Allowcoin, @Startcode, @Endcode)
        set @newcode = scope_identity()
    end
    else
    begin
        update [Safes] set [Name] = @Name, [Remarks] = @Remarks, [Status] = @Status, [Branch] = @Branch, [Code] = @Code, [Allowcoin] = @Allowcoin, [Startcode] = @Startcode, [Endcode] = @Endcode
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO

create procedure [AddSchedule]
    @Serial int,
    @Worker int,
    @Fromtime int,
    @Totime int,
    @Movedate nvarchar(255),
    @Itemcode int,
    @Movetext nvarchar(max),
    @Scode int,
    @Client int,
    @ScheduleType int,
    @SalesMan int,
    @Branch int,
    @Resource int,
    @Status int,
    @OperationRemarks nvarchar(max),
    @newcode int output
as
begin
    if @Serial = 0
    begin
        insert into [Schedules] ([Worker], [Fromtime], [Totime], [Movedate], [Itemcode], [Movetext], [Scode], [Client], [ScheduleType], [SalesMan], [Branch], [Resource], [Status], [OperationRemarks])
        values (@Worker, @Fromtime, @Totime, @Movedate, @Itemcode, @Movetext, @Scode, @Client, @ScheduleType, @SalesMan, @Branch, @Resource, @Status, @OperationRemarks)
        set @newcode = scope_identity()
    end
    else
    begin
        update [Schedules] set [Worker] = @Worker, [Fromtime] = @Fromtime, [Totime] = @Totime, [Movedate] = @Movedate, [Itemcode] = @Itemcode, [Movetext] = @Movetext, [Scode] = @Scode, [Client] = @Client, [ScheduleType] = @ScheduleType, [SalesMan] = @SalesMan, [Branch] = @Branch, [Resource] = @Resource, [Status] = @Status, [OperationRemarks] = @OperationRemarks
        where [Serial] = @Serial
        set @newcode = @Serial
    end
end
GO


-- ============================================================================================
-- Delete<X>: deletes the row; @errtxt = '1' is the only answer the callers take as success.
-- ============================================================================================

create procedure [Deletectype]
    @errtxt nvarchar(100) output,
    @Serial int
as
begin
    delete from [Ctypes] where [Serial] = @Serial
    set @errtxt = '1'
end
GO

create procedure [DeleteGeneralEvent]
    @errtxt nvarchar(100) output,
    @Serial int
as
begin
    delete from [GeneralEvents] where [Serial] = @Serial
    set @errtxt = '1'
end
GO

create procedure [DeleteIMLC]
    @errtxt nvarchar(100) output,
    @Serial int
as
begin
    delete from [IMLCs] where [Serial] = @Serial
    set @errtxt = '1'
end
GO

create procedure [DeleteImContract]
    @errtxt nvarchar(100) output,
    @Serial int
as
begin
    delete from [ImContracts] where [Serial] = @Serial
    set @errtxt = '1'
end
GO

create procedure [DeleteImItem]
    @errtxt nvarchar(100) output,
    @Serial int
as
begin
    delete from [ImItems] where [Serial] = @Serial
    set @errtxt = '1'
end
GO

create procedure [DeleteRouteClient]
    @errtxt nvarchar(100) output,
    @Serial int
as
begin
    delete from [RouteClients] where [Serial] = @Serial
    set @errtxt = '1'
end
GO

create procedure [DeleteRouteMove]
    @errtxt nvarchar(100) output,
    @Serial int
as
begin
    delete from [RouteMoves] where [Serial] = @Serial
    set @errtxt = '1'
end
GO

create procedure [DeleteRoute]
    @errtxt nvarchar(100) output,
    @serial int
as
begin
    delete from [Routes] where [Serial] = @serial
    set @errtxt = '1'
end
GO

create procedure [Deletesafe]
    @errtxt nvarchar(100) output,
    @Serial int
as
begin
    delete from [Safes] where [Serial] = @Serial
    set @errtxt = '1'
end
GO

create procedure [DeleteSchedule]
    @errtxt nvarchar(100) output,
    @Serial int
as
begin
    delete from [Schedules] where [Serial] = @Serial
    set @errtxt = '1'
end
GO

-- ============================================================================================
-- Views that the view DAOs read.
-- ============================================================================================
create view [MCUsersLog_QuickView] as
select l.[Serial], datediff(day, '19000101', l.[Servernow]) as [Movedate], l.[Actiontype], l.[Entitytype],
       l.[Userremarks], l.[Scode], l.[Sidecode], l.[Actioncategory], l.[Servernow],
       datediff(day, '19000101', l.[Servernow]) as [ServerNowX]
from [MCUsersLogs] l
GO

-- Each POS terminal with the cash its safe moves carry (in less out).
create view [posBalancesview] as
select p.[Serial] as [serial], p.[Name] as [name],
       isnull((select sum(isnull(m.[Qtyin], 0) - isnull(m.[Qtyout], 0)) from [Safemoves] m where m.[Pos] = p.[Serial]), 0) as [balance]
from [Pos] p
GO

-- Each document that charged a client (a client move with invoices), with its totals from the
-- client moves that name it.
create view [SalesInvoicesTotalView] as
select d.[Movedate], d.[Serial] as [Docserial], d.[Code], d.[Doctype], d.[Store], c.[Name] as [Clientname], d.[Sidecode] as [Clientcode],
       t.[Invoice], t.[Discount], cast(0 as decimal(18,4)) as [Taxesdiscount], t.[Payment], t.[Returned],
       t.[Invoice] - t.[Discount] - t.[Payment] - t.[Returned] as [Unpaid], d.[Duedate], d.[Salesman]
from [Documents] d
inner join (select [Document], sum(isnull([Invoices], 0)) as [Invoice], sum(isnull([Discount], 0)) as [Discount],
                   sum(isnull([Payments], 0)) as [Payment], sum(isnull([Returned], 0)) as [Returned]
            from [Cmoves] where [Document] <> 0 group by [Document]) t on t.[Document] = d.[Serial]
left join [Clients] c on c.[Serial] = d.[Sidecode]
where t.[Invoice] <> 0
GO

-- The kitchen queue: every order item still on a table (not billed, not closed), for every
-- active kitchen display unit.
create view [ViewResKitchenDisplayUnitMoves] as
select u.[Serial] as [KitchenUnit], u.[DisplayType], m.[Itemcode], m.[Ordertime], m.[Qty], m.[Remarks], m.[Restable], m.[Salesman],
       m.[Serial] as [TableOrderItemSerial], t.[Name] as [TableName], i.[Name] as [Itemname],
       datediff(minute, m.[Ordertime], getdate()) as [MinutesFromOrderTime]
from [Res_TableMoves] m
inner join [ResKitchenDisplayUnits] u on u.[Status] = 1
left join [Res_Tables] t on t.[Serial] = m.[Restable]
left join [Items] i on i.[Serial] = m.[Itemcode]
where m.[Document] = 0 and m.[Closetime] is null
GO

create view [View_IMLCsBasicData] as
select l.[Name] as [Lcname], l.[Serial] as [Lcserial], l.[Supplierinvoiceno], l.[Supplierproformano], l.[Remarks] as [Lcremarks],
       l.[Bank], l.[Estfreightdate], l.[Actualfreightdate], l.[Blno], l.[Ffname], l.[Sealinename], l.[Loadingport], l.[Arrivalport],
       l.[Coinrate] as [Lccoinrate], l.[Customsbroker], l.[Country], l.[Customsdocno], l.[Estdeliverydate], l.[Actualdeliverydate],
       l.[Imcontract], l.[Status] as [Lcstatus], c.[Movedate], c.[Coin], c.[Remarks] as [Contractremarks], c.[Name] as [Contractname],
       c.[Code] as [Contractcode], c.[Status] as [Contractstatus], c.[Supplier]
from [IMLCs] l
left join [ImContracts] c on c.[Serial] = l.[Imcontract]
GO

create view [View_ItemsPrices] as
select p.[Serial], p.[Startdatetime], p.[Enddatetime], p.[Itemcode], p.[Status], p.[Price], p.[Fromqty], p.[Toqty], p.[Packname],
       p.[Discount], p.[Offertype], i.[Name], i.[Supplier], i.[Maingroup], i.[Subgroup], i.[Code] as [ItemMainCode],
       i.[Status] as [ItemStatus], p.[C1], p.[C2]
from [ItemPrices] p
left join [Items] i on i.[Serial] = p.[Itemcode]
GO

-- Clients for web access, with their balance (invoices less payments, discounts and returns)
-- and the day of their last move.
create view [View_WebAccess_Clients] as
select row_number() over (order by c.[Serial] desc) as [OrderByMostRecentAdd], row_number() over (order by c.[Name]) as [OrderByName],
       c.[Name], c.[Serial], c.[Status], c.[Branch], s.[Name] as [SalesManName], c.[Salesman] as [SalesManID],
       c.[City] as [CityID], ci.[Name] as [CityName], c.[Area] as [AreaID], a.[Name] as [AreaName],
       c.[ctype] as [CtypeID], t.[Name] as [CtypeName], c.[Climit], c.[Paymenttype],
       isnull((select max(m.[Movedate]) from [Cmoves] m where m.[Client] = c.[Serial]), 0) as [LastTransDatex],
       isnull((select sum(isnull(m.[Invoices], 0) - isnull(m.[Payments], 0) - isnull(m.[Discount], 0) - isnull(m.[Returned], 0)) from [Cmoves] m where m.[Client] = c.[Serial]), 0) as [Balance]
from [Clients] c
left join [salesmen] s on s.[Serial] = c.[Salesman]
left join [cities] ci on ci.[Serial] = c.[City]
left join [areas] a on a.[Serial] = c.[Area]
left join [Ctypes] t on t.[Serial] = c.[ctype]
GO

create view [View_WebAccess_Suppliers] as
select row_number() over (order by s.[Name]) as [OrderByName], s.[Name], s.[Serial], s.[Status], s.[Branch], s.[Climit],
       isnull((select max(m.[Movedate]) from [Suppmoves] m where m.[Supplier] = s.[Serial]), 0) as [LastTransDatex],
       isnull((select sum(isnull(m.[Invoices], 0) - isnull(m.[Payments], 0) - isnull(m.[Discount], 0) - isnull(m.[Returned], 0)) from [Suppmoves] m where m.[Supplier] = s.[Serial]), 0) as [Balance]
from [suppliers] s
GO

-- Document lines that move no stock (docs), with their document and item columns.
create view [Docs_View] as
select x.[Serial], d.[Movedate], x.[Store], x.[Itemcode], x.[Qty], x.[Price], x.[Document], x.[C1], x.[C2], x.[Salestaxes], x.[Movetext],
       x.[Batchno], x.[Discount], x.[Discountprecentage], x.[Remarks], x.[Qty2], x.[Packsize], x.[Packcode], x.[Worker],
       d.[Code] as [DocumentCode], d.[Doctype], d.[Sidecode] as [DocumentSideCode], d.[Scode], d.[Salesman] as [DocumentSalesMan],
       d.[Hasmovement], d.[Pos], x.[Servernow], d.[Coin], d.[Coinrate], i.[Name] as [ItemName], i.[Code], i.[Supplier] as [ItemSupplier],
       i.[Maingroup] as [ItemMainGroup], i.[Subgroup] as [ItemSubGroup], i.[Status] as [ItemStatus], i.[Packsize] as [ItemBasicPackSize],
       i.[Partno] as [ItemPartno], i.[Weight] as [ItemWeight], i.[Volume] as [ItemVolume], i.[Treegroup] as [ItemTreeGroup],
       i.[Isproduct], i.[Israw], i.[Group3] as [Itemgroup3], i.[Group4] as [Itemgroup4], i.[Hasbatchno] as [Itemhasbatchno], i.[Itemtype],
       d.[Cc] as [DocumentCC], d.[Activity] as [DocumentActivity], d.[InventorySideCode] as [DocumentInventorySideCode],
       d.[Vehicle] as [DocumentVehicle], d.[Shift] as [DocumentShift], d.[Docclass] as [DocumentDocClass], d.[Duedate] as [DocumentDueDate],
       d.[Remarks] as [DocumentRemarks], x.[InventorySideCode], d.[Basedocument] as [BaseDocumentSerial], b.[Code] as [BaseDocumentCode]
from [docs] x
left join [Documents] d on d.[Serial] = x.[Document]
left join [Items] i on i.[Serial] = x.[Itemcode]
left join [Documents] b on b.[Serial] = d.[Basedocument]
GO
