-- Database MC: what 003_MCShared's accounts and vouchers post to and read from (ClientAccount,
-- SupplierAccount, SafeAccount, BankAccount, GuardAccount, DrawerAccount, EtypeAccount,
-- ItypeAccount, LoanAccount, POS_Account, StoreAndStationAccount, ItemAccount,
-- ItemsRelationsAccount, DocumentAccount_Base and the small shared modules): the ledgers and
-- tables no other MC.*.sql ships, their stored procedures (Add<X> returning the new serial in
-- @newcode), the dbo functions their SQL calls (balances, invoice settlement, average and FIFO
-- prices) and the view they read.
-- T-SQL for SQL Server; the SQL Server stand-in (stubs/SqlServer) loads it at start. The file is
-- named so that it loads after MC.Core.sql and MC.Daos*.sql, whose tables it uses.
-- Dates are day numbers (int, days since 1 Jan 1900), as the code keeps them. Every procedure
-- parameter has a default, because each caller sends only the ones it fills.

-- A second store with the same name fails with 2601, which StoreAccount.AddEditRecord reports as
-- SavedBefore.
create unique index [IX_stores_Name] on [stores] ([Name])
GO

-- ============================================================================================
-- Ledgers and tables the accounts keep
-- ============================================================================================
-- Moves of an outer station (goods sent out for work), as a client-like ledger.
create table [stationmoves] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Station] int null,
    [Document] int null,
    [Safemove] int null,
    [Movetext] nvarchar(max) null,
    [Invoices] decimal(18,4) null default 0,
    [Payments] decimal(18,4) null default 0,
    [Returned] decimal(18,4) null default 0,
    [Discount] decimal(18,4) null default 0,
    [Movecode] int null default 0,
    [Servernow] datetime not null default getdate()
)
GO

-- An expense voucher (the expenses rows it spreads over expense types point at it).
create table [expmoves] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Amount] decimal(18,4) null,
    [Payment] decimal(18,4) null,
    [Movetext] nvarchar(max) null,
    [Etype] int null,
    [Safemove] int null,
    [Guard] int null,
    [Servernow] datetime not null default getdate()
)
GO

create table [VehiclesExpenses] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Vehicle] int null,
    [Vehicleetype] int null,
    [Amount] decimal(18,4) null,
    [Movetext] nvarchar(max) null,
    [Safemove] int null,
    [Bankmove] int null
)
GO

-- A loan paid to a worker from a safe, and its instalments.
create table [payrollloanmoves] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Worker] int null,
    [Amount] decimal(18,4) null,
    [Movetext] nvarchar(max) null,
    [Safemove] int null
)
GO

create table [payrollloanmovesparts] (
    [Serial] int identity(1,1) not null primary key,
    [Loan] int null,
    [Movedate] int null,
    [Amount] decimal(18,4) null
)
GO

-- Moves of one cheque (into and out of portfolio vouchers, to a bank, back to the safe).
create table [chkmoves] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Check] int null,
    [Guardin] int null default 0,
    [Guardout] int null default 0,
    [Movetext] nvarchar(max) null,
    [Servernow] datetime not null default getdate()
)
GO

create table [docremarks] (
    [Serial] int identity(1,1) not null primary key,
    [Document] int null,
    [Scode] int null,
    [Details] nvarchar(max) null,
    [Servernow] datetime not null default getdate()
)
GO

-- Serial numbers of the pieces a voucher moved.
create table [serialno] (
    [Serial] int identity(1,1) not null primary key,
    [Document] int null,
    [Itemcode] int null,
    [Details] nvarchar(255) null
)
GO

create table [ProdOrders] (
    [Serial] int identity(1,1) not null primary key,
    [Code] int null,
    [Movedate] int null,
    [Remarks] nvarchar(max) null
)
GO

-- The approvals a record needs (EntityID: EnumEntityType, EntitySideCode: e.g. the doctype),
-- each pending (0), approved (1) or rejected (2).
create table [Tbl_GenericApprovals_Transactions] (
    [Serial] int identity(1,1) not null primary key,
    [EntityID] int null,
    [EntitySideCode] int null,
    [RecordID] int null,
    [ApprovalStatus] int null default 0,
    [Scode] int null,
    [Servernow] datetime not null default getdate()
)
GO

-- POS line deletions a supervisor approved.
create table [posdeletelog] (
    [Serial] int identity(1,1) not null primary key,
    [Supervisor] int null,
    [SupervisorName] nvarchar(255) null,
    [CashierUser] int null,
    [CashierUserName] nvarchar(255) null,
    [MachineName] nvarchar(255) null,
    [Item] int null,
    [Qty] float null,
    [Price] float null,
    [Servernow] datetime not null default getdate()
)
GO

-- A worker's leave: the days granted (stock) and the days taken on leave types that draw on it
-- (holidays.fromcredit = 1).
create table [workersholidaysstock] (
    [Serial] int identity(1,1) not null primary key,
    [Worker] int null,
    [Movedate] int null,
    [Days] decimal(18,4) null,
    [Movetext] nvarchar(max) null
)
GO

create table [workersvacancies] (
    [Serial] int identity(1,1) not null primary key,
    [Worker] int null,
    [Holiday] int null,
    [Fromdate] int null,
    [Todate] int null,
    [Days] decimal(18,4) null
)
GO

-- ============================================================================================
-- Views
-- ============================================================================================
-- Each client with every client class it is also filed under, and that class's tree code.
create view [View_ClientsRelatedCtypes] as
select r.[Client] as [client], r.[Ctype_] as [ctype], t.[Treecode] as [treecode]
from [ClientsRelatedCtypes] r
inner join [Ctypes] t on t.[Serial] = r.[Ctype_]
GO

-- ============================================================================================
-- Balances on a date (the moves up to and including the day): invoices - payments - returned -
-- discount, so a positive balance is owed by the client (or to the supplier, or by the station).
-- ============================================================================================
create function [dbo].[GetClientBalanceOn] (@client int, @ondate int)
returns decimal(18,4)
as
begin
    declare @b decimal(18,4)
    select @b = isnull(sum(isnull([Invoices], 0) - isnull([Payments], 0) - isnull([Returned], 0) - isnull([Discount], 0)), 0)
    from [Cmoves] where [Client] = @client and [Movedate] <= @ondate
    return @b
end
GO

create function [dbo].[GetSupplierBalanceOn] (@supplier int, @ondate int)
returns decimal(18,4)
as
begin
    declare @b decimal(18,4)
    select @b = isnull(sum(isnull([Invoices], 0) - isnull([Payments], 0) - isnull([Returned], 0) - isnull([Discount], 0)), 0)
    from [Suppmoves] where [Supplier] = @supplier and [Movedate] <= @ondate
    return @b
end
GO

create function [dbo].[GetStationBalanceOn] (@station int, @ondate int)
returns decimal(18,4)
as
begin
    declare @b decimal(18,4)
    select @b = isnull(sum(isnull([Invoices], 0) - isnull([Payments], 0) - isnull([Returned], 0) - isnull([Discount], 0)), 0)
    from [stationmoves] where [Station] = @station and [Movedate] <= @ondate
    return @b
end
GO

-- ============================================================================================
-- Settlement of an invoice: the client and supplier moves that name it. Payments and discounts
-- name it as their document, tax discounts too (movecode 8), returns name it as their source
-- document.
-- ============================================================================================
create function [dbo].[getinvoicepayment] (@document int)
returns decimal(18,4)
as
begin
    declare @c decimal(18,4), @s decimal(18,4)
    select @c = isnull(sum([Payments]), 0) from [Cmoves] where [Document] = @document
    select @s = isnull(sum([Payments]), 0) from [Suppmoves] where [Document] = @document
    return @c + @s
end
GO

create function [dbo].[getinvoicediscount] (@document int)
returns decimal(18,4)
as
begin
    declare @c decimal(18,4), @s decimal(18,4)
    select @c = isnull(sum([Discount]), 0) from [Cmoves] where [Document] = @document and [Movecode] <> 8
    select @s = isnull(sum([Discount]), 0) from [Suppmoves] where [Document] = @document and [Movecode] <> 8
    return @c + @s
end
GO

create function [dbo].[getinvoicetaxesdiscount] (@document int)
returns decimal(18,4)
as
begin
    declare @c decimal(18,4), @s decimal(18,4)
    select @c = isnull(sum([Discount]), 0) from [Cmoves] where [Document] = @document and [Movecode] = 8
    select @s = isnull(sum([Discount]), 0) from [Suppmoves] where [Document] = @document and [Movecode] = 8
    return @c + @s
end
GO

create function [dbo].[getinvoicereturn] (@document int)
returns decimal(18,4)
as
begin
    declare @c decimal(18,4), @s decimal(18,4)
    select @c = isnull(sum([Returned]), 0) from [Cmoves] where [Sourcedoc] = @document
    select @s = isnull(sum([Returned]), 0) from [Suppmoves] where [Sourcedoc] = @document
    return @c + @s
end
GO

-- What is still owed on an invoice: its net (amount + taxes + additions - discount) less what
-- was paid, discounted and returned.
create function [dbo].[getinvoiceunpaid] (@document int)
returns decimal(18,4)
as
begin
    declare @net decimal(18,4)
    select @net = isnull([Amount], 0) + isnull([Salestaxes], 0) + isnull([Additions], 0) - isnull([Discount], 0)
    from [Documents] where [Serial] = @document
    return isnull(@net, 0) - dbo.getinvoicepayment(@document) - dbo.getinvoicetaxesdiscount(@document)
           - dbo.getinvoicediscount(@document) - dbo.getinvoicereturn(@document)
end
GO

-- The discount given on the lines of a voucher (per unit discount times quantity).
create function [dbo].[GetDocumentInlineDiscount] (@document int)
returns decimal(18,4)
as
begin
    declare @m decimal(18,4), @d decimal(18,4)
    select @m = isnull(sum(isnull([Discount], 0) * (case [Qtyin] when [Qtyout] then [Qtyin] else [Qtyin] + [Qtyout] end)), 0)
    from [Itemmoves] where [Document] = @document
    select @d = isnull(sum(isnull([Discount], 0) * isnull([Qty], 0)), 0) from [docs] where [Document] = @document
    return @m + @d
end
GO

-- The card company's commission on a POS voucher's card payment (visacommission is a percentage).
create function [dbo].[GetDocumentVisaDiscountOnPOS] (@document int)
returns decimal(18,4)
as
begin
    declare @v decimal(18,4)
    select @v = isnull([VisaPayment], 0) * isnull([Visacommission], 0) / 100
    from [Documents] where [Serial] = @document and isnull([Visatype], 0) <> 0
    return isnull(@v, 0)
end
GO

-- The unit price of an item move, net of the discounts chosen (1 applies one): the voucher's
-- discount1..3 and its other discount are spread over its amount in proportion; without the
-- line discount the price before it is given.
create function [dbo].[getitemmovenetprice] (@serial bigint, @discount1 int, @discount2 int, @discount3 int, @inlinediscount int, @otherdiscount int)
returns decimal(18,4)
as
begin
    declare @price decimal(18,4), @linediscount decimal(18,4), @amount decimal(18,4), @d1 decimal(18,4), @d2 decimal(18,4), @d3 decimal(18,4), @d decimal(18,4)
    select @price = isnull(m.[Price], 0), @linediscount = isnull(m.[Discount], 0), @amount = isnull(d.[Amount], 0),
           @d1 = isnull(d.[Discount1], 0), @d2 = isnull(d.[Discount2], 0), @d3 = isnull(d.[Discount3], 0), @d = isnull(d.[Discount], 0)
    from [Itemmoves] m left join [Documents] d on d.[Serial] = m.[Document]
    where m.[Serial] = @serial
    if @inlinediscount = 0 set @price = @price + @linediscount
    if isnull(@amount, 0) <> 0
        set @price = @price * (1 - (@discount1 * @d1 + @discount2 * @d2 + @discount3 * @d3 + @otherdiscount * @d) / @amount)
    return isnull(@price, 0)
end
GO

-- How many places already hold a code: items' main codes, their alternative barcodes and their
-- pack codes.
create function [dbo].[GetItemStringCodeHeadCount] (@code nvarchar(255))
returns int
as
begin
    declare @a int, @b int, @c int
    select @a = count(*) from [Items] where [Code] = @code
    select @b = count(*) from [ItemBarCodes] where [Code] = @code
    select @c = count(*) from [itempacks] where [Code] = @code
    return @a + @b + @c
end
GO

-- ============================================================================================
-- Item costs
-- ============================================================================================
-- The price of the item's last purchase (purchase invoice, inner purchase, importing invoice) up
-- to the day; 0 when it was never bought.
create function [dbo].[getlastbprice] (@itemcode int, @ondate int)
returns decimal(18,4)
as
begin
    declare @p decimal(18,4)
    select top 1 @p = m.[Price]
    from [Itemmoves] m inner join [Documents] d on d.[Serial] = m.[Document]
    where m.[Itemcode] = @itemcode and m.[Movedate] <= @ondate and m.[Qtyin] > m.[Qtyout] and d.[Doctype] in (2, 7, 20)
    order by m.[Movedate] desc, m.[Serial] desc
    return isnull(@p, 0)
end
GO

-- Order of a document's moves within a day: stock that enters at its own cost first (items in,
-- purchases, opening balances, production, imports), then returns and transfers (which enter at
-- the running cost), then the issues.
create function [dbo].[GetDocumentMoveOrder] (@doctype int, @serial int)
returns int
as
begin
    if @doctype in (0, 2, 7, 13, 14, 17, 18, 20, 27, 28) return 0
    if @doctype in (3, 5, 6, 12) return 1
    return 2
end
GO

-- The moving average buy price of an item on a day, in one store (null: all stores), as
-- ZallevexInventoryAccounting_CalculationClass replays it: the moves in date order (within a day
-- by dbo.GetDocumentMoveOrder, then qtyout, then document); each move in averages its price with
-- the stock held, a sales return coming back at the running average and a transfer in at the
-- sender's average (the avgbprice stored on the transfer's move out), but the first move at its
-- own price; moves out leave it as it is; a move in on no stock starts the average again at its
-- price.
create function [dbo].[getavgbprice] (@itemcode int, @ondate int, @store int)
returns decimal(18,4)
as
begin
    declare @moves table ([N] int, [Qin] decimal(18,4), [Qout] decimal(18,4), [Price] decimal(18,4), [Doctype] int, [Sentavg] decimal(18,4))
    insert into @moves ([N], [Qin], [Qout], [Price], [Doctype], [Sentavg])
    select row_number() over (order by m.[Movedate], dbo.GetDocumentMoveOrder(d.[Doctype], m.[Serial]), m.[Qtyout], m.[Document], m.[Serial]),
           isnull(m.[Qtyin], 0), isnull(m.[Qtyout], 0), isnull(m.[Price], 0), d.[Doctype],
           case d.[Doctype] when 6 then (select top 1 isnull(o.[Avgbprice], 0) from [Itemmoves] o
                                         where o.[Document] = m.[Document] and o.[Itemcode] = m.[Itemcode] and o.[Qtyin] = 0) end
    from [Itemmoves] m inner join [Documents] d on d.[Serial] = m.[Document]
    where m.[Itemcode] = @itemcode and m.[Movedate] <= @ondate and (@store is null or m.[Store] = @store)
    declare @i int, @count int, @qty decimal(18,6), @avg decimal(18,6), @qin decimal(18,4), @qout decimal(18,4), @price decimal(18,4)
    set @i = 1
    set @qty = 0
    set @avg = 0
    select @count = count(*) from @moves
    while @i <= @count
    begin
        select @qin = [Qin], @qout = [Qout], @price = case when @i = 1 then [Price] when [Doctype] = 5 then @avg when [Doctype] = 6 then isnull([Sentavg], 0) else [Price] end
        from @moves where [N] = @i
        if @qin > @qout
        begin
            if @qty > 0
                set @avg = (@qty * @avg + (@qin - @qout) * @price) / (@qty + @qin - @qout)
            else
                set @avg = @price
            set @qty = @qty + @qin - @qout
        end
        else
            set @qty = @qty - (@qout - @qin)
        set @i = @i + 1
    end
    return @avg
end
GO

-- The same, with the store first, as the reports call it.
create function [dbo].[GetItemAvgBPriceOnDate] (@store int, @itemcode int, @ondate int)
returns decimal(18,4)
as
begin
    return dbo.getavgbprice(@itemcode, @ondate, @store)
end
GO

-- The FIFO unit price of a quantity of an item on a day, in one store (null: all stores). The
-- moves in make the stock layers in date order (priced by dbo.GetFIFOLayerPrice), the moves out
-- use them up from the oldest; the quantity is priced from the oldest layers still held, and what
-- goes beyond them at the last price in.
create function [dbo].[GetFIFOPriceForQty] (@itemcode int, @ondate int, @store int, @qty decimal(18,4))
returns decimal(18,4)
as
begin
    declare @out decimal(18,4), @cost decimal(18,4), @priced decimal(18,4), @last decimal(18,4)
    select @out = isnull(sum([Qtyout] - [Qtyin]), 0) from [Itemmoves]
    where [Itemcode] = @itemcode and [Movedate] <= @ondate and (@store is null or [Store] = @store) and [Qtyout] > [Qtyin]
    select top 1 @last = [Price] from [Itemmoves]
    where [Itemcode] = @itemcode and [Movedate] <= @ondate and (@store is null or [Store] = @store) and [Qtyin] > [Qtyout]
    order by [Movedate] desc, [Serial] desc
    set @last = isnull(@last, 0)
    if @qty <= 0 return @last
    ;with [l] as (
        select [Qtyin] - [Qtyout] as [q], dbo.GetFIFOLayerPrice([Itemcode], [Movedate], @store, [Qtyin] - [Qtyout], [Document], [Price]) as [p],
               sum([Qtyin] - [Qtyout]) over (order by [Movedate], [Serial]) as [c]
        from [Itemmoves]
        where [Itemcode] = @itemcode and [Movedate] <= @ondate and (@store is null or [Store] = @store) and [Qtyin] > [Qtyout])
    select @cost = isnull(sum([p] * ((case when [c] < @out + @qty then [c] else @out + @qty end) - (case when [c] - [q] > @out then [c] - [q] else @out end))), 0),
           @priced = isnull(sum((case when [c] < @out + @qty then [c] else @out + @qty end) - (case when [c] - [q] > @out then [c] - [q] else @out end)), 0)
    from [l] where [c] > @out and [c] - [q] < @out + @qty
    return (isnull(@cost, 0) + (@qty - isnull(@priced, 0)) * @last) / @qty
end
GO

-- The same for the quantity a voucher takes out, without that voucher's own moves.
create function [dbo].[GetFIFOPriceForQtyForDoc] (@itemcode int, @ondate int, @store int, @qty decimal(18,4), @document int)
returns decimal(18,4)
as
begin
    declare @out decimal(18,4), @cost decimal(18,4), @priced decimal(18,4), @last decimal(18,4)
    select @out = isnull(sum([Qtyout] - [Qtyin]), 0) from [Itemmoves]
    where [Itemcode] = @itemcode and [Movedate] <= @ondate and (@store is null or [Store] = @store) and [Qtyout] > [Qtyin] and [Document] <> @document
    select top 1 @last = [Price] from [Itemmoves]
    where [Itemcode] = @itemcode and [Movedate] <= @ondate and (@store is null or [Store] = @store) and [Qtyin] > [Qtyout] and [Document] <> @document
    order by [Movedate] desc, [Serial] desc
    set @last = isnull(@last, 0)
    if @qty <= 0 return @last
    ;with [l] as (
        select [Qtyin] - [Qtyout] as [q], [Price] as [p], sum([Qtyin] - [Qtyout]) over (order by [Movedate], [Serial]) as [c]
        from [Itemmoves]
        where [Itemcode] = @itemcode and [Movedate] <= @ondate and (@store is null or [Store] = @store) and [Qtyin] > [Qtyout] and [Document] <> @document)
    select @cost = isnull(sum([p] * ((case when [c] < @out + @qty then [c] else @out + @qty end) - (case when [c] - [q] > @out then [c] - [q] else @out end))), 0),
           @priced = isnull(sum((case when [c] < @out + @qty then [c] else @out + @qty end) - (case when [c] - [q] > @out then [c] - [q] else @out end)), 0)
    from [l] where [c] > @out and [c] - [q] < @out + @qty
    return (isnull(@cost, 0) + (@qty - isnull(@priced, 0)) * @last) / @qty
end
GO

-- The price of a FIFO layer (a move in): a sales return's at the FIFO cost of its quantity on its
-- day, without its own voucher, as InventoryAccounting re-prices it; any other move's its own.
create function [dbo].[GetFIFOLayerPrice] (@itemcode int, @ondate int, @store int, @qty decimal(18,4), @document int, @price decimal(18,4))
returns decimal(18,4)
as
begin
    return case when (select [Doctype] from [Documents] where [Serial] = @document) in (3, 5, 12)
                then dbo.GetFIFOPriceForQtyForDoc(@itemcode, @ondate, @store, @qty, @document) else @price end
end
GO

-- The FIFO layers of an item still held in a store (0: all stores) on a day: each layer's place
-- in date order (serial, which InventoryAccounting sorts the layers by), its day, its price (a
-- return's as dbo.GetFIFOPriceForQty layers it) and the quantity left of it, oldest first.
create procedure [getfifodetails]
    @codex int = 0,
    @storecode int = 0,
    @tilldate int = 0
as
begin
    declare @out decimal(18,4)
    select @out = isnull(sum([Qtyout] - [Qtyin]), 0) from [Itemmoves]
    where [Itemcode] = @codex and [Movedate] <= @tilldate and (@storecode = 0 or [Store] = @storecode) and [Qtyout] > [Qtyin]
    ;with [l] as (
        select [Serial], [Movedate], dbo.GetFIFOLayerPrice([Itemcode], [Movedate], nullif(@storecode, 0), [Qtyin] - [Qtyout], [Document], [Price]) as [Price],
               [Qtyin] - [Qtyout] as [q], sum([Qtyin] - [Qtyout]) over (order by [Movedate], [Serial]) as [c]
        from [Itemmoves]
        where [Itemcode] = @codex and [Movedate] <= @tilldate and (@storecode = 0 or [Store] = @storecode) and [Qtyin] > [Qtyout])
    select row_number() over (order by [Movedate], [Serial]) as [serial], [Movedate] as [movedate], [Price] as [price],
           case when [c] - [q] >= @out then [q] else [c] - @out end as [qty]
    from [l] where [c] > @out
    order by [Movedate], [Serial]
end
GO

-- The item itself, the packs it is part of and the parts it holds (itemsrelations).
create procedure [GetRelatedItemCodes]
    @serial int = 0
as
begin
    select @serial as [itemcode]
    union
    select [Father] from [itemsrelations] where [Son] = @serial
    union
    select [Son] from [itemsrelations] where [Father] = @serial
end
GO

-- ============================================================================================
-- A worker's leave
-- ============================================================================================
create function [dbo].[getallstock] (@worker int)
returns decimal(18,4)
as
begin
    declare @d decimal(18,4)
    select @d = isnull(sum([Days]), 0) from [workersholidaysstock] where [Worker] = @worker
    return @d
end
GO

create function [dbo].[getvacancies] (@worker int)
returns decimal(18,4)
as
begin
    declare @d decimal(18,4)
    select @d = isnull(sum(v.[Days]), 0)
    from [workersvacancies] v inner join [holidays] h on h.[Serial] = v.[Holiday]
    where v.[Worker] = @worker and h.[Fromcredit] = 1
    return @d
end
GO

-- ============================================================================================
-- Posting procedures
-- ============================================================================================
create procedure [addclient]
    @name nvarchar(255) = '',
    @phone nvarchar(255) = '',
    @fax nvarchar(255) = '',
    @mobile nvarchar(255) = '',
    @address nvarchar(max) = '',
    @person nvarchar(255) = '',
    @status int = 1,
    @city int = 0,
    @area int = 0,
    @ctype int = 0,
    @branch int = 0,
    @salesman int = 0,
    @paymenttype int = 0,
    @freedays int = 0,
    @climit decimal(18,4) = 0,
    @taxesno nvarchar(255) = '',
    @commercialno nvarchar(255) = '',
    @email nvarchar(255) = '',
    @code int = 0,
    @scode int = 0,
    @manualcode nvarchar(255) = '',
    @newcode int = 0 output
as
begin
    insert into [Clients] ([Name], [Phone], [Fax], [Mobile], [Address], [Person], [Status], [City], [Area], [ctype], [Branch], [Salesman],
                           [Paymenttype], [Freedays], [Climit], [Taxesno], [Commercialno], [Email], [Code], [Scode], [ManualCode], [Allowcoin],
                           [MaxAllowedUnpaidChecks], [MaxAllowedChecksCreditDays])
    values (@name, @phone, @fax, @mobile, @address, @person, @status, @city, @area, @ctype, @branch, @salesman,
            @paymenttype, @freedays, @climit, @taxesno, @commercialno, @email, @code, @scode, @manualcode, 0, 0, 0)
    set @newcode = scope_identity()
end
GO

create procedure [addcmove]
    @movedate int = 0,
    @client int = 0,
    @document int = 0,
    @safemove int = 0,
    @movetext nvarchar(max) = '',
    @invoices decimal(18,4) = 0,
    @payments decimal(18,4) = 0,
    @returned decimal(18,4) = 0,
    @discount decimal(18,4) = 0,
    @movecode int = 0,
    @guard int = 0,
    @bankmove int = 0,
    @sourcedoc int = 0,
    @recno int = 0,
    @groupkey int = 0,
    @coin int = 0,
    @coinrate decimal(18,4) = 1,
    @cc int = 0,
    @activity int = 0,
    @scode int = 0,
    @adjustment int = 0,
    @newcode int = 0 output
as
begin
    insert into [Cmoves] ([Movedate], [Client], [Document], [Safemove], [Movetext], [Invoices], [Payments], [Returned], [Discount], [Movecode],
                          [Guard], [Bankmove], [SourceDoc], [Recno], [Groupkey], [Coin], [Coinrate], [Cc], [Activity], [Scode], [Adjustment])
    values (@movedate, @client, @document, @safemove, @movetext, @invoices, @payments, @returned, @discount, @movecode,
            @guard, @bankmove, @sourcedoc, @recno, @groupkey, @coin, @coinrate, @cc, @activity, @scode, @adjustment)
    set @newcode = scope_identity()
end
GO

create procedure [addsupplier]
    @name nvarchar(255) = '',
    @phone nvarchar(255) = '',
    @fax nvarchar(255) = '',
    @mobile nvarchar(255) = '',
    @address nvarchar(max) = '',
    @person nvarchar(255) = '',
    @status int = 1,
    @branch int = 0,
    @code int = 0,
    @workingHours nvarchar(255) = '',
    @WeekEndDays nvarchar(255) = '',
    @newcode int = 0 output
as
begin
    insert into [suppliers] ([Name], [Phone], [Fax], [Mobile], [Address], [Person], [Status], [Branch], [Code], [Workinghours], [Weekenddays],
                             [Commercialno], [Taxesno], [Climit], [Freedays], [Allowcoin])
    values (@name, @phone, @fax, @mobile, @address, @person, @status, @branch, @code, @workingHours, @WeekEndDays, '', '', 0, 0, 0)
    set @newcode = scope_identity()
end
GO

create procedure [addsuppmove]
    @movedate int = 0,
    @supplier int = 0,
    @document int = 0,
    @safemove int = 0,
    @movetext nvarchar(max) = '',
    @invoices decimal(18,4) = 0,
    @payments decimal(18,4) = 0,
    @returned decimal(18,4) = 0,
    @discount decimal(18,4) = 0,
    @movecode int = 0,
    @guard int = 0,
    @bankmove int = 0,
    @sourcedoc int = 0,
    @recno int = 0,
    @groupkey int = 0,
    @coin int = 0,
    @coinrate decimal(18,4) = 1,
    @cc int = 0,
    @activity int = 0,
    @scode int = 0,
    @adjustment int = 0,
    @newcode int = 0 output
as
begin
    insert into [Suppmoves] ([Movedate], [Supplier], [Document], [Safemove], [Movetext], [Invoices], [Payments], [Returned], [Discount], [Movecode],
                             [Guard], [Bankmove], [Sourcedoc], [Recno], [Groupkey], [Coin], [Coinrate], [Cc], [Activity], [Scode], [Adjustment])
    values (@movedate, @supplier, @document, @safemove, @movetext, @invoices, @payments, @returned, @discount, @movecode,
            @guard, @bankmove, @sourcedoc, @recno, @groupkey, @coin, @coinrate, @cc, @activity, @scode, @adjustment)
    set @newcode = scope_identity()
end
GO

-- A cash move: a new one when @serial is 0, else the move @serial rewritten.
create procedure [addsafemove]
    @serial int = 0,
    @safe int = 0,
    @movedate int = 0,
    @qtyin decimal(18,4) = 0,
    @qtyout decimal(18,4) = 0,
    @scode int = 0,
    @movetext nvarchar(max) = '',
    @flag int = 0,
    @movecode int = 0,
    @sidecode int = 0,
    @code int = 0,
    @check int = 0,
    @bankmove int = 0,
    @sidename nvarchar(255) = '',
    @pos int = 0,
    @cc int = 0,
    @coin int = 0,
    @coinrate decimal(18,4) = 1,
    @groupkey int = 0,
    @adjustment int = 0,
    @collector int = 0,
    @PaidToPersonName nvarchar(255) = '',
    @PaidToIDNo nvarchar(255) = '',
    @newcode int = 0 output
as
begin
    if @serial = 0
    begin
        insert into [Safemoves] ([Safe], [Movedate], [Qtyin], [Qtyout], [Scode], [Movetext], [Flag], [Movecode], [Sidecode], [Code], [Check],
                                 [Bankmove], [Sidename], [Pos], [Cc], [Coin], [Coinrate], [Groupkey], [Adjustment], [Collector], [PaidToPersonName], [PaidToIDNo])
        values (@safe, @movedate, @qtyin, @qtyout, @scode, @movetext, @flag, @movecode, @sidecode, @code, @check,
                @bankmove, @sidename, @pos, @cc, @coin, @coinrate, @groupkey, @adjustment, @collector, @PaidToPersonName, @PaidToIDNo)
        set @newcode = scope_identity()
    end
    else
    begin
        update [Safemoves] set [Safe] = @safe, [Movedate] = @movedate, [Qtyin] = @qtyin, [Qtyout] = @qtyout, [Scode] = @scode, [Movetext] = @movetext,
               [Flag] = @flag, [Movecode] = @movecode, [Sidecode] = @sidecode, [Code] = @code, [Check] = @check, [Bankmove] = @bankmove,
               [Sidename] = @sidename, [Pos] = @pos, [Cc] = @cc, [Coin] = @coin, [Coinrate] = @coinrate, [Groupkey] = @groupkey,
               [Adjustment] = @adjustment, [Collector] = @collector, [PaidToPersonName] = @PaidToPersonName, [PaidToIDNo] = @PaidToIDNo
        where [Serial] = @serial
        set @newcode = @serial
    end
end
GO

-- The highest voucher code of one safe in one direction (flag 1 in, 0 out); the caller adds 1.
create procedure [getmaxsafemovecode]
    @flag int = 0,
    @safe int = 0
as
begin
    select isnull(max([Code]), 0) from [Safemoves] where [Flag] = @flag and [Safe] = @safe
end
GO

create procedure [addguard]
    @movedate int = 0,
    @gtype int = 0,
    @code int = 0,
    @scode int = 0,
    @movecode int = 0,
    @sidecode int = 0,
    @sidename nvarchar(255) = '',
    @movename nvarchar(255) = '',
    @movetext nvarchar(max) = '',
    @safe int = 0,
    @cc int = 0,
    @activity int = 0,
    @coin int = 0,
    @coinrate decimal(18,4) = 1,
    @remarks nvarchar(max) = '',
    @newcode int = 0 output
as
begin
    insert into [Guards] ([Movedate], [Gtype], [Code], [Scode], [Movecode], [Sidecode], [Sidename], [Movename], [Movetext], [Safe], [Cc], [Activity],
                          [Coin], [Coinrate], [Remarks])
    values (@movedate, @gtype, @code, @scode, @movecode, @sidecode, @sidename, @movename, @movetext, @safe, @cc, @activity, @coin, @coinrate, @remarks)
    set @newcode = scope_identity()
end
GO

create procedure [addcheck]
    @paydate int = 0,
    @amount decimal(18,4) = 0,
    @person nvarchar(255) = '',
    @bankname nvarchar(255) = '',
    @status int = 0,
    @checktype int = 0,
    @manualno nvarchar(255) = '',
    @safe int = 0,
    @coin int = 0,
    @coinrate decimal(18,4) = 1,
    @bank int = 0,
    @remarks nvarchar(max) = '',
    @newcode int = 0 output
as
begin
    insert into [Checks] ([Paydate], [Amount], [Person], [Bankname], [Status], [Rejected], [Checktype], [Remarks], [Manualno], [Safe], [Bank],
                          [Closetext], [Closedate], [Coin], [Coinrate])
    values (@paydate, @amount, @person, @bankname, @status, 0, @checktype, @remarks, @manualno, @safe, @bank, '', 0, @coin, @coinrate)
    set @newcode = scope_identity()
end
GO

-- A voucher header: a new one when @serial is 0, else the header @serial rewritten.
create procedure [adddocument]
    @serial int = 0,
    @movedate int = 0,
    @code int = 0,
    @doctype int = 0,
    @store int = 0,
    @sidecode int = 0,
    @amount decimal(18,4) = 0,
    @salestaxes decimal(18,4) = 0,
    @discount decimal(18,4) = 0,
    @additions decimal(18,4) = 0,
    @remarks nvarchar(max) = '',
    @scode int = 0,
    @movetext nvarchar(max) = '',
    @basedocument int = 0,
    @salesman int = 0,
    @hasmovement int = 0,
    @pos int = 0,
    @safemove int = 0,
    @discount1 decimal(18,4) = 0,
    @discount2 decimal(18,4) = 0,
    @duedate int = 0,
    @docclass int = 0,
    @discount3 decimal(18,4) = 0,
    @shift int = 0,
    @cc int = 0,
    @coin int = 0,
    @coinrate decimal(18,4) = 1,
    @activity int = 0,
    @VisaType int = 0,
    @VisaNo nvarchar(255) = '',
    @VisaCustomerName nvarchar(255) = '',
    @VisaCommission decimal(18,4) = 0,
    @InventorySideCode int = 0,
    @visapayment decimal(18,4) = 0,
    @PosUnPaid decimal(18,4) = 0,
    @newcode int = 0 output
as
begin
    if @serial = 0
    begin
        insert into [Documents] ([Movedate], [Code], [Doctype], [Store], [Sidecode], [Amount], [Salestaxes], [Discount], [Additions], [Remarks], [Scode],
                                 [Movetext], [Basedocument], [Salesman], [Hasmovement], [Pos], [Safemove], [Discount1], [Discount2], [Duedate], [Docclass],
                                 [Discount3], [Shift], [Cc], [Coin], [Coinrate], [Activity], [Visatype], [Visano], [Visacustomername], [Visacommission],
                                 [InventorySideCode], [Vehicle], [VisaPayment], [PosUnPaid])
        values (@movedate, @code, @doctype, @store, @sidecode, @amount, @salestaxes, @discount, @additions, @remarks, @scode,
                @movetext, @basedocument, @salesman, @hasmovement, @pos, @safemove, @discount1, @discount2, @duedate, @docclass,
                @discount3, @shift, @cc, @coin, @coinrate, @activity, @VisaType, @VisaNo, @VisaCustomerName, @VisaCommission,
                @InventorySideCode, 0, @visapayment, @PosUnPaid)
        set @newcode = scope_identity()
    end
    else
    begin
        update [Documents] set [Movedate] = @movedate, [Code] = @code, [Doctype] = @doctype, [Store] = @store, [Sidecode] = @sidecode, [Amount] = @amount,
               [Salestaxes] = @salestaxes, [Discount] = @discount, [Additions] = @additions, [Remarks] = @remarks, [Scode] = @scode,
               [Movetext] = @movetext, [Basedocument] = @basedocument, [Salesman] = @salesman, [Hasmovement] = @hasmovement, [Pos] = @pos,
               [Safemove] = @safemove, [Discount1] = @discount1, [Discount2] = @discount2, [Duedate] = @duedate, [Docclass] = @docclass,
               [Discount3] = @discount3, [Shift] = @shift, [Cc] = @cc, [Coin] = @coin, [Coinrate] = @coinrate, [Activity] = @activity,
               [Visatype] = @VisaType, [Visano] = @VisaNo, [Visacustomername] = @VisaCustomerName, [Visacommission] = @VisaCommission,
               [InventorySideCode] = @InventorySideCode, [VisaPayment] = @visapayment, [PosUnPaid] = @PosUnPaid
        where [Serial] = @serial
        set @newcode = @serial
    end
end
GO

-- The highest code of one voucher type in one store; the caller adds 1.
create procedure [getmaxdoccode]
    @doctype int = 0,
    @store int = 0
as
begin
    select isnull(max([Code]), 0) from [Documents] where [Doctype] = @doctype and [Store] = @store
end
GO

create procedure [AddDocRemark]
    @serial int = 0,
    @document int = 0,
    @scode int = 0,
    @details nvarchar(max) = '',
    @newcode int = 0 output
as
begin
    if @serial = 0
    begin
        insert into [docremarks] ([Document], [Scode], [Details]) values (@document, @scode, @details)
        set @newcode = scope_identity()
    end
    else
    begin
        update [docremarks] set [Document] = @document, [Scode] = @scode, [Details] = @details where [Serial] = @serial
        set @newcode = @serial
    end
end
GO

-- A stock move of a voucher line. Its avgbprice is the item's average buy price in the store on
-- the move's day, with the move itself counted.
create procedure [additemmove]
    @itemcode int = 0,
    @movedate int = 0,
    @store int = 0,
    @qtyin decimal(18,4) = 0,
    @qtyout decimal(18,4) = 0,
    @price decimal(18,4) = 0,
    @document int = 0,
    @posdoc int = 0,
    @movecode int = 0,
    @salestaxes decimal(18,4) = 0,
    @movetext nvarchar(max) = '',
    @addvalue decimal(18,4) = 0,
    @batchno nvarchar(255) = '',
    @discount decimal(18,4) = 0,
    @discountprecentage decimal(18,4) = 0,
    @remarks nvarchar(max) = '',
    @qty2in decimal(18,4) = 0,
    @qty2out decimal(18,4) = 0,
    @relateditem int = 0,
    @packsize decimal(18,4) = 1,
    @packcode int = 0,
    @worker int = 0,
    @rentalcontract int = 0,
    @linkedtranstype int = 0,
    @LinkedTransid int = 0,
    @c1 int = 0,
    @c2 int = 0,
    @optionalValue1 nvarchar(255) = '',
    @optionalValue2 nvarchar(255) = '',
    @optionalValue3 nvarchar(255) = '',
    @newcode int = 0 output
as
begin
    insert into [Itemmoves] ([Movedate], [Store], [Itemcode], [Qtyin], [Qtyout], [Price], [Document], [Posdoc], [Movecode], [Salestaxes], [Movetext],
                             [Addvalue], [Batchno], [Discount], [Discountprecentage], [Remarks], [Qty2in], [Qty2out], [Relateditem], [Packsize],
                             [Packcode], [Worker], [Rentalcontract], [LinkedTransType], [LinkedTransID], [C1], [C2],
                             [OptionalValue1], [OptionalValue2], [OptionalValue3])
    values (@movedate, @store, @itemcode, @qtyin, @qtyout, @price, @document, @posdoc, @movecode, @salestaxes, @movetext,
            @addvalue, @batchno, @discount, @discountprecentage, @remarks, @qty2in, @qty2out, @relateditem, @packsize,
            @packcode, @worker, @rentalcontract, @linkedtranstype, @LinkedTransid, @c1, @c2,
            @optionalValue1, @optionalValue2, @optionalValue3)
    set @newcode = scope_identity()
    declare @avg decimal(18,4)
    set @avg = dbo.getavgbprice(@itemcode, @movedate, @store)
    update [Itemmoves] set [Avgbprice] = @avg where [Serial] = @newcode
end
GO

-- A line of a voucher that moves no stock (orders, offers ...), in its voucher's store.
create procedure [adddoc]
    @itemcode int = 0,
    @qty decimal(18,4) = 0,
    @qty2 decimal(18,4) = 0,
    @price decimal(18,4) = 0,
    @document int = 0,
    @salestaxes decimal(18,4) = 0,
    @batchno nvarchar(255) = '',
    @discount decimal(18,4) = 0,
    @discountprecentage decimal(18,4) = 0,
    @remarks nvarchar(max) = '',
    @packsize decimal(18,4) = 1,
    @packcode int = 0,
    @worker int = 0,
    @c1 int = 0,
    @c2 int = 0,
    @optionalValue1 nvarchar(255) = '',
    @optionalValue2 nvarchar(255) = '',
    @optionalValue3 nvarchar(255) = '',
    @newcode int = 0 output
as
begin
    declare @store int, @sidecode int
    select @store = [Store], @sidecode = [InventorySideCode] from [Documents] where [Serial] = @document
    insert into [docs] ([Document], [Store], [Itemcode], [Qty], [Qty2], [Price], [Salestaxes], [Discount], [Discountprecentage], [Movetext], [Batchno],
                        [Remarks], [Packsize], [Packcode], [Worker], [C1], [C2], [InventorySideCode], [OptionalValue1], [OptionalValue2], [OptionalValue3])
    values (@document, isnull(@store, 0), @itemcode, @qty, @qty2, @price, @salestaxes, @discount, @discountprecentage, '', @batchno,
            @remarks, @packsize, @packcode, @worker, @c1, @c2, isnull(@sidecode, 0), @optionalValue1, @optionalValue2, @optionalValue3)
    set @newcode = scope_identity()
end
GO

-- A new item. @newcode is its serial, or -1 when its part number, -2 when its code, -3 when its
-- name is already taken (nothing is added then).
create procedure [additem]
    @name nvarchar(255) = '',
    @unit nvarchar(255) = '',
    @code nvarchar(255) = '',
    @supplier int = 0,
    @maingroup int = 0,
    @subgroup int = 0,
    @group3 int = 0,
    @group4 int = 0,
    @buyprice decimal(18,4) = 0,
    @sellprice decimal(18,4) = 0,
    @sellprice2 decimal(18,4) = 0,
    @sellprice3 decimal(18,4) = 0,
    @sellprice4 decimal(18,4) = 0,
    @minsellprice decimal(18,4) = 0,
    @hasbatchno int = 0,
    @minstock decimal(18,4) = 0,
    @maxstock decimal(18,4) = 0,
    @salestaxes decimal(18,4) = 0,
    @status int = 1,
    @partno nvarchar(255) = '',
    @orderqty decimal(18,4) = 0,
    @remarks nvarchar(max) = '',
    @branch int = 0,
    @israw int = 0,
    @isproduct int = 0,
    @itemtype int = 1,
    @treegroup int = 0,
    @updatecache int = 0,
    @newcode int = 0 output
as
begin
    if isnull(@partno, '') <> '' and exists (select 1 from [Items] where [Partno] = @partno)
    begin
        set @newcode = -1
        return
    end
    if isnull(@code, '') <> '' and dbo.GetItemStringCodeHeadCount(@code) > 0
    begin
        set @newcode = -2
        return
    end
    if exists (select 1 from [Items] where [Name] = @name)
    begin
        set @newcode = -3
        return
    end
    insert into [Items] ([Name], [Unit], [Code], [Supplier], [Maingroup], [Subgroup], [Group3], [Group4], [Buyprice], [Sellprice], [Sellprice2],
                         [Sellprice3], [Sellprice4], [Minsellprice], [Hasbatchno], [Minstock], [Maxstock], [Salestaxes], [Status], [Partno],
                         [Orderqty], [Remarks], [Branch], [Israw], [Isproduct], [Itemtype], [Treegroup], [Packsize], [Lastupdate], [Showonline],
                         [Internetprice], [Weight], [Volume], [Costcoin], [Exwork])
    values (@name, @unit, @code, @supplier, @maingroup, @subgroup, @group3, @group4, @buyprice, @sellprice, @sellprice2,
            @sellprice3, @sellprice4, @minsellprice, @hasbatchno, @minstock, @maxstock, @salestaxes, @status, @partno,
            @orderqty, @remarks, @branch, @israw, @isproduct, @itemtype, @treegroup, 1, getdate(), 0, 0, 0, 0, 0, 0)
    set @newcode = scope_identity()
    if @updatecache = 1
    begin
        delete from [SyncKeys] where [TableName] = 'items'
        insert into [SyncKeys] ([TableName], [KeyValue]) values ('items', convert(nvarchar(50), newid()))
    end
end
GO

-- An item's price offer: a new one when @serial is 0, else the offer @serial rewritten.
create procedure [AddItemPrice]
    @serial int = 0,
    @startdatetime int = 0,
    @enddatetime int = 0,
    @itemcode int = 0,
    @status int = 0,
    @price decimal(18,4) = 0,
    @fromqty decimal(18,4) = 0,
    @toqty decimal(18,4) = 0,
    @packname nvarchar(255) = '',
    @discount decimal(18,4) = 0,
    @offertype int = 0,
    @c1 int = 0,
    @c2 int = 0,
    @newcode int = 0 output
as
begin
    if @serial = 0
    begin
        insert into [ItemPrices] ([Startdatetime], [Enddatetime], [Itemcode], [Status], [Price], [Fromqty], [Toqty], [Packname], [Discount], [Offertype], [C1], [C2])
        values (@startdatetime, @enddatetime, @itemcode, @status, @price, @fromqty, @toqty, @packname, @discount, @offertype, @c1, @c2)
        set @newcode = scope_identity()
    end
    else
    begin
        update [ItemPrices] set [Startdatetime] = @startdatetime, [Enddatetime] = @enddatetime, [Itemcode] = @itemcode, [Status] = @status,
               [Price] = @price, [Fromqty] = @fromqty, [Toqty] = @toqty, [Packname] = @packname, [Discount] = @discount,
               [Offertype] = @offertype, [C1] = @c1, [C2] = @c2
        where [Serial] = @serial
        set @newcode = @serial
    end
end
GO

create procedure [addposdeletelog]
    @supervisor int = 0,
    @supervisorName nvarchar(255) = '',
    @cashierUser int = 0,
    @cashierUserName nvarchar(255) = '',
    @MachineName nvarchar(255) = '',
    @item int = 0,
    @qty float = 0,
    @price float = 0,
    @newcode int = 0 output
as
begin
    insert into [posdeletelog] ([Supervisor], [SupervisorName], [CashierUser], [CashierUserName], [MachineName], [Item], [Qty], [Price])
    values (@supervisor, @supervisorName, @cashierUser, @cashierUserName, @MachineName, @item, @qty, @price)
    set @newcode = scope_identity()
end
GO

-- A store: a new one when @serial is 0, else the store @serial rewritten.
create procedure [Addstore]
    @serial int = 0,
    @name nvarchar(255) = '',
    @status int = 1,
    @address nvarchar(max) = '',
    @remarks nvarchar(max) = '',
    @branch int = 0,
    @allowpurchases int = 0,
    @allowsales int = 0,
    @allowpurchasesreturn int = 0,
    @allowsalesreturn int = 0,
    @allowconsume int = 0,
    @allowproduce int = 0,
    @allowproduceout int = 0,
    @allowconsumeout int = 0,
    @code int = 0,
    @startcode int = 0,
    @endcode int = 0,
    @newcode int = 0 output
as
begin
    if @serial = 0
    begin
        insert into [stores] ([Name], [Status], [Address], [Remarks], [Branch], [Allowpurchases], [Allowsales], [Allowpurchasesreturn], [Allowsalesreturn],
                              [Allowconsume], [Allowproduce], [Allowproduceout], [Allowconsumeout], [Code], [Startcode], [Endcode])
        values (@name, @status, @address, @remarks, @branch, @allowpurchases, @allowsales, @allowpurchasesreturn, @allowsalesreturn,
                @allowconsume, @allowproduce, @allowproduceout, @allowconsumeout, @code, @startcode, @endcode)
        set @newcode = scope_identity()
    end
    else
    begin
        update [stores] set [Name] = @name, [Status] = @status, [Address] = @address, [Remarks] = @remarks, [Branch] = @branch,
               [Allowpurchases] = @allowpurchases, [Allowsales] = @allowsales, [Allowpurchasesreturn] = @allowpurchasesreturn,
               [Allowsalesreturn] = @allowsalesreturn, [Allowconsume] = @allowconsume, [Allowproduce] = @allowproduce,
               [Allowproduceout] = @allowproduceout, [Allowconsumeout] = @allowconsumeout, [Code] = @code, [Startcode] = @startcode, [Endcode] = @endcode
        where [Serial] = @serial
        set @newcode = @serial
    end
end
GO
