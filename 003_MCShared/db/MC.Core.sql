-- 003's core: the settings table, the lookup tables the caches load (OfflineStorageModule), the
-- cache keys and their UpdateKey_<table> procedures, the generic events, and the date functions
-- the code compares with (dbo.gdatex, dbo.FlatMinute). Tables that the DAO schema (MC.Daos*.sql)
-- already ships are not repeated here. Each object is in the plainest form its callers need.

-- ============================================================================================
-- Settings
-- ============================================================================================
create table [softexsetup] (
    [keyname] nvarchar(255) not null primary key,
    [keyvalue] nvarchar(max) null,
    [details] varbinary(max) null
)
GO

-- The other MC databases a user may switch to (Class_MCLocalData's linked accounts).
create table [SoftexSysLogins] (
    [Serial] int identity(1,1) not null primary key,
    [Systemtype] int not null default 0,
    [Scode] int not null default 0,
    [Server] nvarchar(255) null,
    [DBName] nvarchar(255) null,
    [Uname] nvarchar(255) null,
    [Upassword] nvarchar(255) null,
    [Name] nvarchar(255) null
)
GO

create table [softusers] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1
)
GO

-- ============================================================================================
-- Cache keys: a table's key changes whenever its data does; the caches on disk compare with it.
-- ============================================================================================
create table [SyncKeys] (
    [TableName] nvarchar(100) not null primary key,
    [KeyValue] nvarchar(50) null
)
GO

create procedure [UpdateKey_clients]
as
begin
    delete from [SyncKeys] where [TableName] = 'clients'
    insert into [SyncKeys] ([TableName], [KeyValue]) values ('clients', convert(nvarchar(50), newid()))
end
GO

create procedure [UpdateKey_suppliers]
as
begin
    delete from [SyncKeys] where [TableName] = 'suppliers'
    insert into [SyncKeys] ([TableName], [KeyValue]) values ('suppliers', convert(nvarchar(50), newid()))
end
GO

create procedure [UpdateKey_stores]
as
begin
    delete from [SyncKeys] where [TableName] = 'stores'
    insert into [SyncKeys] ([TableName], [KeyValue]) values ('stores', convert(nvarchar(50), newid()))
end
GO

create procedure [UpdateKey_itembarcodes]
as
begin
    delete from [SyncKeys] where [TableName] = 'itembarcodes'
    insert into [SyncKeys] ([TableName], [KeyValue]) values ('itembarcodes', convert(nvarchar(50), newid()))
end
GO

create procedure [UpdateKey_itemprices]
as
begin
    delete from [SyncKeys] where [TableName] = 'itemprices'
    insert into [SyncKeys] ([TableName], [KeyValue]) values ('itemprices', convert(nvarchar(50), newid()))
end
GO

create procedure [UpdateKey_areas]
as
begin
    delete from [SyncKeys] where [TableName] = 'areas'
    insert into [SyncKeys] ([TableName], [KeyValue]) values ('areas', convert(nvarchar(50), newid()))
end
GO

-- ============================================================================================
-- Generic events (GenericEvents.AddEvent)
-- ============================================================================================
create table [GenericEvents] (
    [Serial] int identity(1,1) not null primary key,
    [Sidecode] int null,
    [Flagtype] int null,
    [Description] nvarchar(max) null,
    [Scode] int null,
    [Servernow] datetime null
)
GO

create procedure [AddGenericEvent]
    @sidecode int,
    @flagtype int,
    @description nvarchar(max),
    @scode int
as
begin
    insert into [GenericEvents] ([Sidecode], [Flagtype], [Description], [Scode], [Servernow])
    values (@sidecode, @flagtype, @description, @scode, getdate())
end
GO

-- ============================================================================================
-- Dates: whole days and minutes since 1 Jan 1900 (the engine's getdatex counts the same days)
-- ============================================================================================
create function [dbo].[gdatex] (@d datetime)
returns int
as
begin
    return datediff(day, '1900-01-01', @d)
end
GO

create function [dbo].[FlatMinute] (@d datetime)
returns int
as
begin
    return datediff(minute, '1900-01-01', @d)
end
GO

-- ============================================================================================
-- Lookup tables the caches load
-- ============================================================================================
create table [coins] (
    [Serial] int identity(1,1) not null primary key,
    [Code] int null,
    [Name] nvarchar(255) null,
    [Rate] decimal(18,6) not null default 1,
    [Status] int not null default 1,
    [Smallname] nvarchar(255) null
)
GO

create table [branches] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null
)
GO

create table [Countries] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null
)
GO

create table [drawers] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1,
    [Code] int null,
    [Branch] int not null default -1,
    [Acctype] int null
)
GO

create table [stations] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1,
    [Code] int null
)
GO

create table [BankCheckSetup] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Bankaccount] int null
)
GO

create table [etypes] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Eclass] int null,
    [Code] int null,
    [Branch] int not null default 0,
    [Treecode] nvarchar(255) null,
    [Parent] int not null default 0,
    [Category] int null
)
GO

create function [dbo].[IsETypeHasChildren] (@serial int)
returns int
as
begin
    declare @n int
    select @n = count(*) from [etypes] where [Parent] = @serial
    if @n > 0 return 1
    return 0
end
GO

create table [itypes] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Code] int null,
    [Branch] int not null default -1
)
GO

-- Cost centres, activities and the other entity kinds (EnumEntityType in [type]).
create table [entities] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Type] int not null,
    [Status] int not null default 1,
    [Branch] int not null default -1,
    [Treecode] nvarchar(255) null,
    [Parent] int not null default 0
)
GO

-- The debtor and creditor account trees (EnumTreeEntitiesFlag in [flagtype]).
create table [treeentities] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Flagtype] int not null,
    [Status] int not null default 1,
    [Branch] int not null default -1,
    [Treecode] nvarchar(255) null,
    [Parent] int not null default 0
)
GO

create table [treegroups] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Father] int not null default 0,
    [Treetext] nvarchar(max) null
)
GO

create table [subgroups] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null
)
GO

create table [groups3] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null
)
GO

create table [groups4] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null
)
GO

create table [packtypes] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null
)
GO

create table [itempacks] (
    [Serial] int identity(1,1) not null primary key,
    [Itemcode] int null,
    [Packtype] int null,
    [Qty] decimal(18,4) null,
    [Code] nvarchar(255) null,
    -- An item pack's own name, prices, size and the day they last changed
    -- (GetItemsPricesChangedReport_DataTable).
    [Name] nvarchar(255) null,
    [Buyprice] decimal(18,4) not null default 0,
    [Sellprice] decimal(18,4) not null default 0,
    [Packsize] decimal(18,4) not null default 1,
    [Lastupdate] int not null default 0
)
GO

create table [itemsrelations] (
    [Serial] int identity(1,1) not null primary key,
    [Father] int null,
    [Son] int null,
    [Qty] decimal(18,4) null
)
GO

create table [ItemBarCodes] (
    [Serial] int identity(1,1) not null primary key,
    [Itemcode] int null,
    [Code] nvarchar(255) null
)
GO

create table [storeszones] (
    [Serial] int identity(1,1) not null primary key,
    [Store] int null,
    [Name] nvarchar(255) null,
    [Status] int not null default 1
)
GO

create table [storeslocations] (
    [Serial] int identity(1,1) not null primary key,
    [Storezone] int null,
    [Name] nvarchar(255) null,
    [Status] int not null default 1,
    [Client] int not null default 0
)
GO

create table [FreightCategoriesDefinitions] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Sidetype] int null,
    [Status] int not null default 1
)
GO

create table [freightpackagetypes] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Printname] nvarchar(255) null,
    [L] decimal(18,4) null,
    [W] decimal(18,4) null,
    [H] decimal(18,4) null,
    [Displayunit] int null,
    [Iscontainer] int null,
    [Status] int not null default 1
)
GO

create table [Vehicles] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Code] int null,
    [Status] int not null default 1,
    [Branch] int not null default -1
)
GO

create table [VehiclesETypes] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Code] int null,
    [Branch] int not null default -1
)
GO

create table [FixedAssets] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [IsPersonal] int null,
    [Status] int not null default 1,
    [Code] int null,
    [DeprExpenseAccCode] nvarchar(255) null,
    [AccumulatedDeprAccCode] nvarchar(255) null,
    [Branch] int not null default -1,
    -- Fixed assets' cost, type, start day and yearly depreciation % (FixedAssetsEvalDataTable,
    -- dbo.getassetvalue).
    [Totalvalue] decimal(18,4) not null default 0,
    [Assettype] int not null default 0,
    [Startdate] int not null default 0,
    [Deprrate] decimal(18,4) not null default 0
)
GO

create table [assettypes] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null
)
GO

create table [VisaTypes] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1,
    [Commission] decimal(18,4) null
)
GO

-- Payroll and HR lookups
create table [sections] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null
)
GO

create table [sectors] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Section] int null
)
GO

create table [departs] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Sector] int null
)
GO

create table [workers] (
    [Serial] int identity(1,1) not null primary key,
    [Signcode] int null,
    [Code] int null,
    [Name] nvarchar(255) null,
    [Section] int null,
    [Depart] int null,
    [Sector] int null,
    [Status] int not null default 1,
    [Arrivaltime] int null,
    [Departuretime] int null,
    [Gender] int null,
    [Firstdate] int null,
    [Birthdate] int null,
    [Militarystate] int null,
    [Maritalstate] int null,
    [Haslicense] int null,
    [Hcaresupplier] int null,
    [Driver] int null,
    [Branch] int not null default -1
)
GO

create table [WorkersAssignments] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1,
    [Worker] int null
)
GO

create table [holidays] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Fromcredit] int null,
    [ShowOnline] int null,
    [MinDaysBeforeBooking] int null
)
GO

create table [absents] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null
)
GO

create table [HcareSuppliers] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1
)
GO

create table [PR_OtherRevenues] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1,
    [IsDeduction] int null
)
GO

create table [PR_GeneralDefinitions] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1,
    [Flagtype] int null
)
GO

create table [pr_doctypes] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1,
    [Flagtype] int null
)
GO

create table [PR_ApprovalSequences] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1
)
GO

-- Industrial lookups
create table [ProductionDeparts] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null
)
GO

create table [factories] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1,
    [Depart] int null
)
GO

create table [ProdShifts] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1
)
GO

create table [ProdStages] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Factory] int null,
    [Stageorder] int null
)
GO

-- CRM data lists
create table [DL_ProductTypes] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Datalist] int null,
    [Status] int not null default 1
)
GO

create table [DL_Stages] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Datalist] int null,
    [Status] int not null default 1,
    [Colorcode] int null
)
GO

create table [DL_EventsTypes] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int not null default 1,
    [Colorcode] int null,
    [Remarks] nvarchar(max) null
)
GO

create table [DL_Sources] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [DataList] int null,
    [Status] int not null default 1
)
GO

create table [DL_PropertyBags] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [DataList] int null,
    [Status] int not null default 1
)
GO

create table [DL_Groups] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [ParentID] int not null default 0,
    [Treecode] nvarchar(255) null
)
GO

create table [DL_DataLists] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [GroupID] int null,
    [Status] int not null default 1,
    [Servernow] datetime null,
    [Scode] int null
)
GO
