-- Tables that 003's DAOs read in their own SQL but that no DAO keeps (their views are in MC.Daos.Views.sql). The accounts
-- (MC.Ledgers.sql), report (MC.Reports.sql) and core (MC.Core.sql) scripts do not ship them again.
-- Each is here in the plainest form the DAOs' SQL needs.

-- ============================================================================================
-- Tables
-- ============================================================================================
create table [stores] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Branch] int null,
    [Status] int null,
    [Address] nvarchar(max) null,
    [Remarks] nvarchar(max) null,
    [Allowpurchases] int null,
    [Allowsales] int null,
    [Allowpurchasesreturn] int null,
    [Allowsalesreturn] int null,
    [Allowconsume] int null,
    [Allowproduce] int null,
    [Allowproduceout] int null,
    [Allowconsumeout] int null,
    [Code] int null,
    [Startcode] int null,
    [Endcode] int null
)
GO
create table [suppliers] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int null,
    [Code] int null,
    [Allowcoin] int null,
    [Branch] int null,
    [Climit] decimal(18,4) null,
    [Phone] nvarchar(255) null,
    [Fax] nvarchar(255) null,
    [Mobile] nvarchar(255) null,
    [Address] nvarchar(max) null,
    [Person] nvarchar(255) null,
    [Commercialno] nvarchar(255) null,
    [Taxesno] nvarchar(255) null,
    [Freedays] int null,
    [Workinghours] nvarchar(255) null,
    [Weekenddays] nvarchar(255) null
)
GO
create table [cities] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Country] int null,
    [Keywords] nvarchar(max) null
)
GO
create table [areas] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [City] int null,
    [Treecode] nvarchar(255) null,
    [Parent] int null,
    [Keywords] nvarchar(max) null
)
GO
create table [salesmen] (
    [Serial] int identity(1,1) not null primary key,
    [Name] nvarchar(255) null,
    [Status] int null,
    [Issupervisor] int null,
    [Branch] int null,
    [Maxcredit] decimal(18,4) null,
    [Parent] int null,
    [Treecode] nvarchar(255) null
)
GO
-- Document lines that move no stock (orders, quotations ...).
create table [docs] (
    [Serial] int identity(1,1) not null primary key,
    [Document] int null,
    [Store] int null,
    [Itemcode] int null,
    [Qty] decimal(18,4) null,
    [Qty2] decimal(18,4) null,
    [Price] decimal(18,4) null,
    [Salestaxes] decimal(18,4) null,
    [Discount] decimal(18,4) null,
    [Discountprecentage] decimal(18,4) null,
    [Movetext] nvarchar(max) null,
    [Batchno] nvarchar(255) null,
    [Remarks] nvarchar(max) null,
    [Packsize] decimal(18,4) null,
    [Packcode] int null,
    [Worker] int null,
    [C1] int null,
    [C2] int null,
    [InventorySideCode] int null,
    [Servernow] datetime not null default getdate(),
    [OptionalValue1] nvarchar(255) null,
    [OptionalValue2] nvarchar(255) null,
    [OptionalValue3] nvarchar(255) null
)
GO
-- The cheques of a portfolio voucher (guards).
create table [guardchecks] (
    [Serial] int identity(1,1) not null primary key,
    [guard] int null,
    [check] int null
)
GO
create table [expenses] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Etype] int null,
    [Movetext] nvarchar(max) null,
    [Amount] decimal(18,4) null,
    [Safemove] int null,
    [Guard] int null,
    [Bankmove] int null,
    [Servernow] datetime not null default getdate(),
    [Expmove] int null,
    [Cc] int null,
    [Coin] int null,
    [Coinrate] decimal(18,4) null,
    [Activity] int null,
    [Adjustment] int null,
    [Prodorder] int null,
    [Document] int null
)
GO
create table [drawings] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Movetext] nvarchar(max) null,
    [Amount] decimal(18,4) null,
    [Safemove] int null,
    [Bankmove] int null,
    [Servernow] datetime not null default getdate(),
    [Drawer] int null,
    [Guard] int null,
    [Check] int null,
    [Deposits] decimal(18,4) null,
    [Withdrawals] decimal(18,4) null,
    [Movecode] int null,
    [Adjustment] int null,
    [Coin] int null,
    [Coinrate] decimal(18,4) null
)
GO
create table [treemoves] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Treeentity] int null,
    [Movetext] nvarchar(max) null,
    [Debit] decimal(18,4) null,
    [Credit] decimal(18,4) null,
    [Safemove] int null,
    [Bankmove] int null,
    [Servernow] datetime not null default getdate(),
    [Movetxt] nvarchar(max) null
)
GO
-- Links between two rows of any tables (t1name/t1serial to t2name/t2serial), with a tag each.
create table [acctranslinks] (
    [Serial] int identity(1,1) not null primary key,
    [t1name] nvarchar(255) null,
    [t1serial] int null,
    [t2name] nvarchar(255) null,
    [t2serial] int null,
    [data1] nvarchar(255) null,
    [data2] nvarchar(255) null
)
GO
