-- Tables and views that 003's DAOs read in their own SQL but that no DAO keeps. The accounts
-- (issue 9), report (issue 10) and core (issue 7) schemas may ship the same objects: keep one.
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

-- ============================================================================================
-- Views
-- ============================================================================================
-- Document headers with their net value and what the client moves naming them paid, discounted
-- and returned.
create view [DocumentsView] as
select d.[Movedate], d.[Serial], d.[Code], d.[Doctype], d.[Store], d.[Salestaxes], d.[Discount], d.[Additions], d.[Amount], d.[Sidecode],
       d.[Salesman],
       isnull(d.[Amount], 0) + isnull(d.[Salestaxes], 0) + isnull(d.[Additions], 0) - isnull(d.[Discount], 0) - isnull(d.[Discount1], 0) - isnull(d.[Discount2], 0) - isnull(d.[Discount3], 0) as [Net],
       d.[Servernow], d.[VisaPayment], d.[Discount1], d.[Discount2], d.[Duedate], d.[Docclass], d.[Discount3], d.[Movetext], s.[Name] as [Storename],
       d.[Coin], d.[Coinrate], d.[Pos], d.[Hasmovement], d.[Remarks], d.[Basedocument], d.[Safemove], d.[Visatype], d.[PosUnPaid],
       isnull((select sum(m.[Payments]) from [Cmoves] m where m.[Document] = d.[Serial] and m.[Safemove] <> 0), 0) as [CashPayments],
       isnull((select sum(m.[Discount]) from [Cmoves] m where m.[Document] = d.[Serial]), 0) as [InvoiceDiscount],
       isnull((select sum(m.[Payments]) from [Cmoves] m where m.[Document] = d.[Serial]), 0) as [TotalPayments],
       isnull((select sum(m.[Returned]) from [Cmoves] m where m.[Document] = d.[Serial]), 0) as [TotalReturn],
       cast(0 as decimal(18,4)) as [TotalTaxesDiscount],
       isnull((select sum(isnull(m.[Invoices], 0) - isnull(m.[Payments], 0) - isnull(m.[Discount], 0) - isnull(m.[Returned], 0)) from [Cmoves] m where m.[Document] = d.[Serial]), 0) as [UnpaidAmount],
       isnull((select max(m.[Movedate]) from [Cmoves] m where m.[Document] = d.[Serial]), d.[Movedate]) as [LastTransDate]
from [Documents] d
left join [stores] s on s.[Serial] = d.[Store]
GO

-- Item moves with their document, item and rental-contract columns.
create view [ItemMoves_View] as
select '' as [OptionalValue1], '' as [OptionalValue2], '' as [OptionalValue3],
       m.[Serial], m.[Movedate], m.[Store], m.[Itemcode], m.[Qtyin], m.[Qtyout], m.[Price], m.[C1], m.[C2], d.[InventorySideCode],
       m.[Document], m.[Salestaxes], m.[Movetext], m.[Addvalue], m.[Batchno], m.[Discount], m.[Discountprecentage], m.[Remarks],
       m.[Qty2in], m.[Qty2out], m.[Relateditem], m.[Packsize], m.[Packcode], m.[Worker],
       d.[Code] as [DocumentCode], d.[Doctype], d.[Sidecode] as [DocumentSideCode], d.[Scode], d.[Salesman] as [DocumentSalesMan],
       d.[Hasmovement], d.[Pos], m.[Servernow], d.[Coin], d.[Coinrate], i.[Name] as [ItemName], i.[Code], i.[Supplier] as [ItemSupplier],
       i.[Maingroup] as [ItemMainGroup], i.[Subgroup] as [ItemSubGroup], i.[Status] as [ItemStatus], i.[Packsize] as [ItemBasicPackSize],
       i.[Partno] as [ItemPartno], i.[Weight] as [ItemWeight], i.[Volume] as [ItemVolume], i.[Treegroup] as [ItemTreeGroup],
       i.[Isproduct], i.[Israw], i.[Group3] as [Itemgroup3], i.[Group4] as [Itemgroup4], i.[Hasbatchno] as [Itemhasbatchno], i.[Itemtype],
       d.[Cc] as [DocumentCC], d.[Activity] as [DocumentActivity], d.[InventorySideCode] as [DocumentInventorySideCode],
       d.[Vehicle] as [DocumentVehicle], d.[Shift] as [DocumentShift], d.[Docclass] as [DocumentDocClass], d.[Duedate] as [DocumentDueDate],
       m.[Rentalcontract], case when isnumeric(r.[Code]) = 1 then cast(r.[Code] as int) else 0 end as [RentalContractCode],
       r.[Sidetype] as [RentalContractSideType], r.[Sidecode] as [RentalContractSideCode],
       d.[Remarks] as [DocumentRemarks], d.[Basedocument] as [BaseDocumentSerial], b.[Code] as [BaseDocumentCode]
from [Itemmoves] m
left join [Documents] d on d.[Serial] = m.[Document]
left join [Items] i on i.[Serial] = m.[Itemcode]
left join [RentalContracts] r on r.[Serial] = m.[Rentalcontract]
left join [Documents] b on b.[Serial] = d.[Basedocument]
GO

-- Portfolio vouchers with their safe's name and the count and total of their cheques.
create view [GuardsView] as
select g.[Movedate], g.[Serial], g.[Gtype], g.[Code], g.[Movecode], g.[Sidecode], g.[Sidename], g.[Movename],
       isnull((select sum(k.[Amount]) from [guardchecks] gc inner join [Checks] k on k.[Serial] = gc.[check] where gc.[guard] = g.[Serial]), 0) as [Amount],
       (select count(*) from [guardchecks] gc where gc.[guard] = g.[Serial]) as [Qty],
       g.[Safe], g.[Movetext], s.[Name] as [Safename], g.[Cc], g.[Scode], g.[Servernow], g.[Activity], g.[Coin], g.[Coinrate], g.[Remarks]
from [Guards] g
left join [Safes] s on s.[Serial] = g.[Safe]
GO

-- Each cheque of each portfolio voucher.
create view [GuardChecksView] as
select g.[Movedate], k.[Serial] as [CheckSerial], g.[Serial] as [Guard], g.[Gtype], g.[Code], g.[Movecode], g.[Sidecode], g.[Sidename],
       k.[Paydate], k.[Amount], k.[Person], k.[Bankname], k.[Status], k.[Closetext], k.[Closedate], k.[Bank], g.[Safe], k.[Manualno],
       k.[Checktype], k.[Rejected], g.[Movetext], g.[Movename]
from [Guards] g
inner join [guardchecks] gc on gc.[guard] = g.[Serial]
inner join [Checks] k on k.[Serial] = gc.[check]
GO

-- The statement of a letter of credit: its expense moves in local currency, with their class
-- (EnumIMExpMoves_Category), and the goods that came in on it (items-in vouchers and ex-work
-- invoices based on the LC, as the other LC vouchers are), at their net value.
create view [View_LCs_DetailedStatments] as
select e.[Movedate], e.[Movetext], isnull(e.[Amount], 0) * isnull(e.[Coinrate], 1) as [Expense], cast(0 as decimal(18,4)) as [Valuein],
       e.[Lc], 'E' as [Flag], e.[IMExpClassType] as [imexpclasstype]
from [IMExpMoves] e
union all
select d.[Movedate], convert(nvarchar(50), d.[Code]), cast(0 as decimal(18,4)),
       (isnull(d.[Amount], 0) + isnull(d.[Additions], 0) + isnull(d.[Salestaxes], 0) - isnull(d.[Discount], 0)) * isnull(d.[Coinrate], 1),
       d.[Basedocument], case d.[Doctype] when 0 then 'itemsin' else 'exworkinvoice' end, cast(null as int)
from [Documents] d
where d.[Doctype] in (0, 32) and d.[Basedocument] <> 0
GO
