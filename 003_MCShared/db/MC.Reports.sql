-- 003's report queries (ReportsDB*.vb) and inventory costing (InventoryAccounting,
-- ZallevexInventoryAccounting_CalculationClass): the views and the scalar dbo.* functions they read
-- that MC.Ledgers.sql (the accounts' balances, invoice settlement, average and FIFO prices,
-- getfifodetails) does not ship, and the few tables they read that no other script ships.
-- Plainest working form, with the behaviour their names and callers imply. Loads after
-- MC.Core, MC.Daos* and MC.Ledgers, whose tables it reads.
-- Conventions the callers fix: dates are day numbers (dbo.gdatex, days since 1 Jan 1900); a client's
-- or supplier's balance is invoices - payments - discount - returned; a store of 0 or null means
-- every store; stock is qtyin - qtyout.

-- ============================================================================================
-- Tables the reports read that no other script ships
-- ============================================================================================
-- Adjustment (journal) vouchers and their lines (GetAdjustmentsPrintReport_*).
create table [adjustments] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Movetext] nvarchar(max) null,
    [Scode] int null,
    [Servernow] datetime not null default getdate()
)
GO

create table [adjmoves] (
    [Serial] int identity(1,1) not null primary key,
    [Adjustment] int null,
    [Movetext] nvarchar(max) null,
    [Debit] decimal(18,4) not null default 0,
    [Debitmovecode] int null,
    [Debitsidecode] int null,
    [Credit] decimal(18,4) not null default 0,
    [Creditmovecode] int null,
    [Creditsidecode] int null,
    [Coin] int null,
    [Coinrate] decimal(18,6) not null default 1,
    [Cc] int null,
    [Activity] int null
)
GO

-- ============================================================================================
-- Dates
-- ============================================================================================
-- The date of a day number (dbo.gdatex's inverse).
create function [dbo].[gdate] (@datex int)
returns datetime
as
begin
    return cast(@datex as datetime)
end
GO

-- ============================================================================================
-- Stock
-- ============================================================================================
-- Stock of an item on a day (moves up to and on it), in one store or, for store 0, in all.
create function [dbo].[GetStockat] (@itemcode int, @store int, @datex int)
returns decimal(18,4)
as
begin
    declare @r decimal(18,4)
    select @r = sum(isnull(qtyin, 0) - isnull(qtyout, 0)) from itemmoves
    where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store)
    return isnull(@r, 0)
end
GO

-- An item's own minimum, maximum and re-order quantities, or the store's where one is set.
create function [dbo].[GetItemMinQtyPerStore] (@itemcode int, @store int)
returns decimal(18,4)
as
begin
    declare @r decimal(18,4)
    if isnull(@store, 0) <> 0
        select top 1 @r = minqty from StoresCustomItemLimits where itemcode = @itemcode and store = @store
    if @r is null select @r = minstock from items where serial = @itemcode
    return isnull(@r, 0)
end
GO

create function [dbo].[GetItemMaxQtyPerStore] (@itemcode int, @store int)
returns decimal(18,4)
as
begin
    declare @r decimal(18,4)
    if isnull(@store, 0) <> 0
        select top 1 @r = maxqty from StoresCustomItemLimits where itemcode = @itemcode and store = @store
    if @r is null select @r = maxstock from items where serial = @itemcode
    return isnull(@r, 0)
end
GO

create function [dbo].[GetItemReOrderQtyPerStore] (@itemcode int, @store int)
returns decimal(18,4)
as
begin
    declare @r decimal(18,4)
    if isnull(@store, 0) <> 0
        select top 1 @r = reorderlimit from StoresCustomItemLimits where itemcode = @itemcode and store = @store
    if @r is null select @r = orderqty from items where serial = @itemcode
    return isnull(@r, 0)
end
GO

-- -1 when the item's stock in the store is below zero on some day of the interval, else 1.
create function [dbo].[ValidateItemTransOverStore_NegativeBalance] (@itemcode int, @store int, @fromdatex int, @todatex int)
returns int
as
begin
    if dbo.GetStockat(@itemcode, @store, @fromdatex) < 0 return -1
    if exists (select 1 from itemmoves m
               where m.itemcode = @itemcode and m.store = @store and m.movedate between @fromdatex and @todatex
                 and (select sum(isnull(x.qtyin, 0) - isnull(x.qtyout, 0)) from itemmoves x
                      where x.itemcode = @itemcode and x.store = @store and x.movedate <= m.movedate) < 0)
        return -1
    return 1
end
GO

-- The number of sub-groups under an item tree group (FrmFindItem shows the expand mark by it).
create function [dbo].[gettreechildnodes] (@serial int)
returns int
as
begin
    declare @r int
    select @r = count(*) from treegroups where father = @serial
    return @r
end
GO

-- ============================================================================================
-- Costs (the FIFO layers as MC.Ledgers.sql's getfifodetails makes them: the moves in, in day and
-- move order, a return at the FIFO cost of its quantity; the moves out use them up from the oldest)
-- ============================================================================================
-- The FIFO cost of the stock left on a day: its layers' value over their quantity.
create function [dbo].[GetFIFOPrice] (@itemcode int, @datex int, @store int)
returns decimal(18,4)
as
begin
    declare @out decimal(18,4), @v decimal(18,4), @q decimal(18,4)
    select @out = isnull(sum(qtyout - qtyin), 0) from itemmoves
    where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store) and qtyout > qtyin
    select @v = sum(price * rest), @q = sum(rest)
    from (select price, case when cum - q >= @out then q else cum - @out end as rest
          from (select dbo.GetFIFOLayerPrice(itemcode, movedate, nullif(@store, 0), qtyin - qtyout, document, isnull(price, 0)) as price,
                       qtyin - qtyout as q, sum(qtyin - qtyout) over (order by movedate, serial) as cum
                from itemmoves
                where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store) and qtyin > qtyout) layers
          where cum > @out) r
    if isnull(@q, 0) = 0 return 0
    return @v / @q
end
GO

-- The receipts' average price of a batch up to a day, as the average cost takes them
-- (dbo.getavgbprice): a sales return comes back at the average, so it leaves the average as it
-- is and is left out; a transfer in comes at the sender's average (the avgbprice stored on the
-- transfer's move out).
create function [dbo].[GetBatchAVGBPrice] (@batchno nvarchar(255), @datex int, @store int)
returns decimal(18,4)
as
begin
    declare @r decimal(18,4)
    select @r = sum(m.qtyin * case d.doctype when 6 then isnull((select top 1 isnull(o.avgbprice, 0) from itemmoves o
                                                               where o.document = m.document and o.itemcode = m.itemcode and o.qtyin = 0), 0)
                                             else isnull(m.price, 0) end) / nullif(sum(m.qtyin), 0)
    from itemmoves m inner join documents d on d.serial = m.document
    where m.batchno = @batchno and m.movedate <= @datex and (isnull(@store, 0) = 0 or m.store = @store)
      and isnull(m.qtyin, 0) > 0 and m.qtyin <> isnull(m.qtyout, 0) and d.doctype <> 5
    return isnull(@r, 0)
end
GO

-- The last sale price.
create function [dbo].[GetLastSPrice] (@itemcode int)
returns decimal(18,4)
as
begin
    declare @r decimal(18,4)
    select top 1 @r = m.price from itemmoves m inner join documents d on d.serial = m.document
    where m.itemcode = @itemcode and d.doctype in (4, 8) and isnull(m.qtyout, 0) > 0
    order by m.movedate desc, m.serial desc
    return isnull(@r, 0)
end
GO

-- A fixed asset's value on a day: its cost less straight-line depreciation at its yearly rate
-- from its start day, never below 0; 0 before it started.
create function [dbo].[getassetvalue] (@serial int, @datex int)
returns decimal(18,4)
as
begin
    declare @v decimal(18,4), @start int, @rate decimal(18,4)
    select @v = totalvalue, @start = startdate, @rate = deprrate from fixedassets where serial = @serial
    if @v is null or @datex < @start return 0
    set @v = @v - @v * @rate / 100 * (@datex - @start) / 365
    if @v < 0 return 0
    return @v
end
GO

-- ============================================================================================
-- Cheques
-- ============================================================================================
create function [dbo].[GetGuardChecksCount] (@guard int)
returns int
as
begin
    declare @r int
    select @r = count(*) from guardchecks where guard = @guard
    return @r
end
GO

create function [dbo].[GetGuardTotalAmount] (@guard int)
returns decimal(18,4)
as
begin
    return isnull((select sum(k.amount) from guardchecks gc inner join checks k on k.serial = gc.[check] where gc.guard = @guard), 0)
end
GO

-- A client's receivable cheques (received on client-payment vouchers) still in the safe or under
-- collection in a bank.
create function [dbo].[GetClientUnderChecks] (@client int)
returns decimal(18,4)
as
begin
    return isnull((select sum(k.amount) from checks k
                   where k.checktype = 1 and k.status in (0, 1)
                     and k.serial in (select gc.[check] from guardchecks gc inner join guards g on g.serial = gc.guard
                                      where g.gtype = 0 and g.movecode = 1 and g.sidecode = @client)), 0)
end
GO

-- A client's receivable cheques that were rejected.
create function [dbo].[GetClientRejectedChecks] (@client int)
returns decimal(18,4)
as
begin
    return isnull((select sum(k.amount) from checks k
                   where k.checktype = 1 and isnull(k.rejected, 0) <> 0
                     and k.serial in (select gc.[check] from guardchecks gc inner join guards g on g.serial = gc.guard
                                      where g.gtype = 0 and g.movecode = 1 and g.sidecode = @client)), 0)
end
GO

-- ============================================================================================
-- Views
-- ============================================================================================
-- Item moves with their document's type, code, side, salesman, cost centre and activity.
create view [ItemTransView] as
select m.serial, m.movedate, m.store, m.itemcode, isnull(m.qtyin, 0) as qtyin, isnull(m.qtyout, 0) as qtyout,
       isnull(m.price, 0) as price, isnull(m.discount, 0) as discount, isnull(m.salestaxes, 0) as salestaxes,
       m.batchno, m.document, m.c1, m.c2, m.worker, d.doctype, d.code, d.sidecode, d.salesman, d.cc, d.activity, d.pos, d.store as documentstore
from itemmoves m
inner join documents d on d.serial = m.document
GO

-- Each client with its balance.
create view [ClientsBalances] as
select c.serial, c.name, c.status, c.branch, c.city, c.area, c.ctype, c.salesman,
       isnull((select sum(isnull(m.invoices, 0) - isnull(m.payments, 0) - isnull(m.discount, 0) - isnull(m.returned, 0))
               from cmoves m where m.client = c.serial), 0) as balance
from clients c
GO

-- Each supplier with its balance.
create view [SuppliersBalances] as
select s.serial, s.name, s.status, s.branch,
       isnull((select sum(isnull(m.invoices, 0) - isnull(m.payments, 0) - isnull(m.discount, 0) - isnull(m.returned, 0))
               from suppmoves m where m.supplier = s.serial), 0) as balance
from suppliers s
GO

-- The stock of each item in each store it moved in.
create view [ItemsStocks] as
select itemcode, store, sum(isnull(qtyin, 0) - isnull(qtyout, 0)) as stock
from itemmoves
group by itemcode, store
GO

-- Active stock items with their limits and their stock over all stores.
create view [StockControl] as
select i.serial, i.name, i.code, i.supplier, i.maingroup, i.subgroup, i.group3, i.group4,
       isnull(i.minstock, 0) as minstock, isnull(i.maxstock, 0) as maxstock, isnull(i.orderqty, 0) as orderqty,
       isnull((select sum(isnull(m.qtyin, 0) - isnull(m.qtyout, 0)) from itemmoves m where m.itemcode = i.serial), 0) as stock
from items i
where i.status = 1 and isnull(i.itemtype, 1) <> 2
GO

-- Each route visit with what the client bought that day (sales invoices and inner sales).
create view [RouteMovesSalesStats_View] as
select rm.serial, rm.movedate, rm.route, rm.client, rm.salesman, rm.supervisor, rm.vehicle, rm.driver,
       1 as clientscount,
       (select count(*) from documents d where d.doctype in (4, 8) and d.sidecode = rm.client and d.movedate = rm.movedate) as SalesDocCount,
       isnull((select sum(isnull(d.amount, 0) - isnull(d.discount, 0) + isnull(d.additions, 0) + isnull(d.salestaxes, 0)) from documents d
               where d.doctype in (4, 8) and d.sidecode = rm.client and d.movedate = rm.movedate), 0) as docnet,
       isnull((select sum(isnull(im.qtyout, 0) * isnull(im.price, 0)) from documents d inner join itemmoves im on im.document = d.serial
               where d.doctype in (4, 8) and d.sidecode = rm.client and d.movedate = rm.movedate), 0) as itemssalesvalue,
       (select count(distinct im.itemcode) from documents d inner join itemmoves im on im.document = d.serial
        where d.doctype in (4, 8) and d.sidecode = rm.client and d.movedate = rm.movedate) as SalesItemsCount
from routemoves rm
GO

-- What each cost centre and activity earned (profit 1: sales, income) and spent (profit -1:
-- purchases, expenses); costtype is the record's source (EnumCostCenterRecordSource: 0 journal
-- entry, 1 purchase bill, 2 sales bill).
create view [CCView] as
select d.serial, d.movedate, convert(nvarchar(50), d.code) as movetext,
       isnull(d.amount, 0) + isnull(d.salestaxes, 0) + isnull(d.additions, 0) - isnull(d.discount, 0) as amount,
       isnull(d.cc, 0) as cc, isnull(d.activity, 0) as activity, 1 as profit, 2 as costtype
from documents d where d.doctype in (4, 8)
union all
select d.serial, d.movedate, convert(nvarchar(50), d.code),
       isnull(d.amount, 0) + isnull(d.salestaxes, 0) + isnull(d.additions, 0) - isnull(d.discount, 0),
       isnull(d.cc, 0), isnull(d.activity, 0), -1, 1
from documents d where d.doctype in (2, 7)
union all
select e.serial, e.movedate, e.movetext, isnull(e.amount, 0), isnull(e.cc, 0), isnull(e.activity, 0), -1, 0
from expenses e
union all
select n.serial, n.movedate, n.movetext, isnull(n.amount, 0) * isnull(n.coinrate, 1), isnull(n.cc, 0), isnull(n.activity, 0), 1, 0
from income n
GO

-- The records charged to a cost centre, with its name.
create view [CCTrans] as
select v.serial, v.movedate, v.movetext, v.amount, v.cc, v.activity, v.profit, v.costtype, e.name as ccname
from CCView v
left join entities e on e.serial = v.cc
where v.cc <> 0
GO

-- Item moves with the values of their average buy price (itemmoves.avgbprice), for the average
-- cost recalculation and reports.
create view [ViewItemMovesAvgBPriceEvaluation] as
select m.serial as imserial, m.itemcode, m.store, m.document, m.movedate, m.movetext, isnull(m.price, 0) as price, m.avgbprice,
       isnull(m.qtyin, 0) as qtyin, isnull(m.qtyout, 0) as qtyout, d.doctype, d.code,
       isnull(m.qtyin, 0) * isnull(m.avgbprice, 0) as valuein, isnull(m.qtyout, 0) * isnull(m.avgbprice, 0) as valueout
from itemmoves m
inner join documents d on d.serial = m.document
GO
