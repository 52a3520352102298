-- 003's report queries (ReportsDB*.vb) and inventory costing (InventoryAccounting,
-- ZallevexInventoryAccounting_CalculationClass): the views and the scalar dbo.* functions they read,
-- the FIFO layers procedure, and the few tables and columns they read that no other script ships.
-- Plainest working form, with the behaviour their names and callers imply.
-- Conventions the callers fix: dates are day numbers (dbo.gdatex, days since 1 Jan 1900); a client's
-- or supplier's balance is invoices - payments - discount - returned; a store of 0 or null means
-- every store; stock is qtyin - qtyout.

-- ============================================================================================
-- Tables the reports read that no other script ships
-- ============================================================================================
-- Outer stations' ledger (GetOuterStationsActivityReport, dbo.GetStationBalanceOn).
create table [stationmoves] (
    [Serial] int identity(1,1) not null primary key,
    [Movedate] int null,
    [Station] int null,
    [Document] int null,
    [Safemove] int null,
    [Movetext] nvarchar(max) null,
    [Invoices] decimal(18,4) not null default 0,
    [Payments] decimal(18,4) not null default 0,
    [Returned] decimal(18,4) not null default 0,
    [Discount] decimal(18,4) not null default 0,
    [Movecode] int null,
    [Adjustment] int null,
    [Servernow] datetime not null default getdate()
)
GO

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
-- Columns the reports read on tables other scripts ship (one column a batch, so a column that
-- the table's own script adds later only makes that one batch fail)
-- ============================================================================================
-- Partners' drawings (GetDrawersBalancesReport, GetDrawerDetailedAccountStatment_DataTable,
-- GetDrawersActivitySummary_DataTable); DrawerAccount writes the same columns.
alter table [drawings] add [Drawer] int null
GO
alter table [drawings] add [Deposits] decimal(18,4) not null default 0
GO
alter table [drawings] add [Withdrawals] decimal(18,4) not null default 0
GO
-- Expenses with their cost centre, activity and expense voucher (ccview,
-- GetRelatedExpensesDetailsDataTable); EtypeAccount writes the same columns.
alter table [expenses] add [Cc] int not null default 0
GO
alter table [expenses] add [Activity] int not null default 0
GO
alter table [expenses] add [Expmove] int not null default 0
GO
alter table [expenses] add [Adjustment] int not null default 0
GO
-- Suppliers' tax and commercial numbers (GetPurchasesTaxesDiscountLegalReportFullDataTable).
alter table [suppliers] add [Taxesno] nvarchar(255) null
GO
alter table [suppliers] add [Commercialno] nvarchar(255) null
GO
-- A rental contract's status (GetRentalContractsSummaryReport filters on it).
alter table [RentalContracts] add [Status] int not null default 0
GO
-- Fixed assets' cost, type, start day and yearly depreciation % (FixedAssetsEvalDataTable,
-- dbo.getassetvalue).
alter table [FixedAssets] add [Totalvalue] decimal(18,4) not null default 0
GO
alter table [FixedAssets] add [Assettype] int not null default 0
GO
alter table [FixedAssets] add [Startdate] int not null default 0
GO
alter table [FixedAssets] add [Deprrate] decimal(18,4) not null default 0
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

-- How many items carry this code (more than 1: a duplicated code).
create function [dbo].[GetItemStringCodeHeadCount] (@code nvarchar(255))
returns int
as
begin
    declare @r int
    select @r = count(*) from items where code = @code
    return @r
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
-- Costs: FIFO. The receipts (moves with qtyin) up to the day are layers in day and move order;
-- the issues up to the day (moves with only qtyout) use them up oldest first.
-- ============================================================================================
-- The FIFO layers still in stock on a day: serial (the layer's order), price, qty.
create procedure [getfifodetails]
    @codex int,
    @storecode int,
    @tilldate int
as
begin
    declare @out decimal(18,4)
    select @out = isnull(sum(qtyout), 0) from itemmoves
    where itemcode = @codex and movedate <= @tilldate and (isnull(@storecode, 0) = 0 or store = @storecode)
      and isnull(qtyin, 0) = 0 and isnull(qtyout, 0) <> 0
    select row_number() over (order by movedate, imserial) as serial, price,
           case when cum - qtyin >= @out then qtyin else cum - @out end as qty
    from (select serial as imserial, movedate, isnull(price, 0) as price, qtyin,
                 sum(qtyin) over (order by movedate, serial) as cum
          from itemmoves
          where itemcode = @codex and movedate <= @tilldate and (isnull(@storecode, 0) = 0 or store = @storecode)
            and isnull(qtyin, 0) <> 0 and qtyin <> isnull(qtyout, 0)) layers
    where cum > @out
    order by movedate, imserial
end
GO

-- The FIFO cost of the stock left on a day: its layers' value over their quantity.
create function [dbo].[GetFIFOPrice] (@itemcode int, @datex int, @store int)
returns decimal(18,4)
as
begin
    declare @out decimal(18,4), @v decimal(18,4), @q decimal(18,4)
    select @out = isnull(sum(qtyout), 0) from itemmoves
    where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store)
      and isnull(qtyin, 0) = 0 and isnull(qtyout, 0) <> 0
    select @v = sum(price * rest), @q = sum(rest)
    from (select price, case when cum - qtyin >= @out then qtyin else cum - @out end as rest
          from (select isnull(price, 0) as price, qtyin, sum(qtyin) over (order by movedate, serial) as cum
                from itemmoves
                where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store)
                  and isnull(qtyin, 0) <> 0 and qtyin <> isnull(qtyout, 0)) layers
          where cum > @out) r
    if isnull(@q, 0) = 0 return 0
    return @v / @q
end
GO

-- The FIFO cost of issuing @qty on a day: the next @qty units of the oldest layers, per unit.
create function [dbo].[GetFIFOPriceForQty] (@itemcode int, @datex int, @store int, @qty decimal(18,4))
returns decimal(18,4)
as
begin
    declare @out decimal(18,4), @v decimal(18,4), @q decimal(18,4)
    select @out = isnull(sum(qtyout), 0) from itemmoves
    where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store)
      and isnull(qtyin, 0) = 0 and isnull(qtyout, 0) <> 0
    select @v = sum(price * (hi - lo)), @q = sum(hi - lo)
    from (select price,
                 case when cum < @out + @qty then cum else @out + @qty end as hi,
                 case when cum - qtyin > @out then cum - qtyin else @out end as lo
          from (select isnull(price, 0) as price, qtyin, sum(qtyin) over (order by movedate, serial) as cum
                from itemmoves
                where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store)
                  and isnull(qtyin, 0) <> 0 and qtyin <> isnull(qtyout, 0)) layers) r
    where hi > lo
    if isnull(@q, 0) = 0 return 0
    return @v / @q
end
GO

-- The same for a document's own issue: the stock as it stood without that document's moves.
create function [dbo].[GetFIFOPriceForQtyForDoc] (@itemcode int, @datex int, @store int, @qty decimal(18,4), @document int)
returns decimal(18,4)
as
begin
    declare @out decimal(18,4), @v decimal(18,4), @q decimal(18,4)
    select @out = isnull(sum(qtyout), 0) from itemmoves
    where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store)
      and isnull(qtyin, 0) = 0 and isnull(qtyout, 0) <> 0 and isnull(document, 0) <> @document
    select @v = sum(price * (hi - lo)), @q = sum(hi - lo)
    from (select price,
                 case when cum < @out + @qty then cum else @out + @qty end as hi,
                 case when cum - qtyin > @out then cum - qtyin else @out end as lo
          from (select isnull(price, 0) as price, qtyin, sum(qtyin) over (order by movedate, serial) as cum
                from itemmoves
                where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store)
                  and isnull(qtyin, 0) <> 0 and qtyin <> isnull(qtyout, 0) and isnull(document, 0) <> @document) layers) r
    where hi > lo
    if isnull(@q, 0) = 0 return 0
    return @v / @q
end
GO

-- ============================================================================================
-- Costs: average buy price. Once the moves carry their average price (itemmoves.avgbprice, which
-- ZallevexInventoryAccounting_CalculationClass recalculates), the running average on a day is
-- the stock's value at those prices over its quantity; before that, the receipts' average.
-- ============================================================================================
create function [dbo].[GetItemAvgBPriceOnDate] (@store int, @itemcode int, @datex int)
returns decimal(18,4)
as
begin
    declare @r decimal(18,4)
    if exists (select 1 from itemmoves where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store)
                 and isnull(qtyin, 0) <> isnull(qtyout, 0) and avgbprice is null)
        select @r = sum(qtyin * isnull(price, 0)) / nullif(sum(qtyin), 0) from itemmoves
        where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store)
          and isnull(qtyin, 0) > 0 and qtyin <> isnull(qtyout, 0)
    else
        select @r = sum((isnull(qtyin, 0) - isnull(qtyout, 0)) * avgbprice) / nullif(sum(isnull(qtyin, 0) - isnull(qtyout, 0)), 0) from itemmoves
        where itemcode = @itemcode and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store)
          and isnull(qtyin, 0) <> isnull(qtyout, 0)
    return isnull(@r, 0)
end
GO

create function [dbo].[GetAVGBPrice] (@itemcode int, @datex int, @store int)
returns decimal(18,4)
as
begin
    return dbo.GetItemAvgBPriceOnDate(@store, @itemcode, @datex)
end
GO

-- The receipts' average price of a batch up to a day.
create function [dbo].[GetBatchAVGBPrice] (@batchno nvarchar(255), @datex int, @store int)
returns decimal(18,4)
as
begin
    declare @r decimal(18,4)
    select @r = sum(qtyin * isnull(price, 0)) / nullif(sum(qtyin), 0) from itemmoves
    where batchno = @batchno and movedate <= @datex and (isnull(@store, 0) = 0 or store = @store)
      and isnull(qtyin, 0) > 0 and qtyin <> isnull(qtyout, 0)
    return isnull(@r, 0)
end
GO

-- The last purchase price up to a day, and the last sale price.
create function [dbo].[GetLastBPrice] (@itemcode int, @datex int)
returns decimal(18,4)
as
begin
    declare @r decimal(18,4)
    select top 1 @r = m.price from itemmoves m inner join documents d on d.serial = m.document
    where m.itemcode = @itemcode and m.movedate <= @datex and d.doctype in (2, 7) and isnull(m.qtyin, 0) > 0
    order by m.movedate desc, m.serial desc
    return isnull(@r, 0)
end
GO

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

-- A sale move's unit price net of the discounts asked for (1 = apply): the line's price already
-- has its inline discount off (itemmoves.discount is the unit's inline discount); the document's
-- discounts 1-3 and its other discount are shared over its lines by their part of its amount.
create function [dbo].[GetItemMoveNetPrice] (@serial bigint, @discount1 int, @discount2 int, @discount3 int, @inline int, @other int)
returns decimal(18,4)
as
begin
    declare @price decimal(18,4), @line decimal(18,4), @amount decimal(18,4), @off decimal(18,4)
    select @price = isnull(m.price, 0), @line = isnull(m.discount, 0), @amount = isnull(d.amount, 0),
           @off = case when @discount1 = 1 then isnull(d.discount1, 0) else 0 end
                + case when @discount2 = 1 then isnull(d.discount2, 0) else 0 end
                + case when @discount3 = 1 then isnull(d.discount3, 0) else 0 end
                + case when @other = 1 then isnull(d.discount, 0) else 0 end
    from itemmoves m left join documents d on d.serial = m.document
    where m.serial = @serial
    declare @r decimal(18,4)
    set @r = case when @inline = 1 then @price else @price + @line end
    if @amount <> 0 set @r = @r - @price * @off / @amount
    return isnull(@r, 0)
end
GO

-- ============================================================================================
-- Documents: what was paid, discounted and returned against an invoice (client or supplier)
-- ============================================================================================
create function [dbo].[GetInvoicePayment] (@document int)
returns decimal(18,4)
as
begin
    return isnull((select sum(payments) from cmoves where document = @document), 0)
         + isnull((select sum(payments) from suppmoves where document = @document), 0)
end
GO

-- The discount allowed on the invoice (its taxes discount apart).
create function [dbo].[GetInvoiceDiscount] (@document int)
returns decimal(18,4)
as
begin
    return isnull((select sum(discount) from cmoves where document = @document and isnull(movecode, 0) <> 8), 0)
         + isnull((select sum(discount) from suppmoves where document = @document and isnull(movecode, 0) <> 8), 0)
end
GO

-- The taxes discount (move code 8) posted on the invoice.
create function [dbo].[GetInvoiceTaxesDiscount] (@document int)
returns decimal(18,4)
as
begin
    return isnull((select sum(discount) from cmoves where sourcedoc = @document and movecode = 8), 0)
         + isnull((select sum(discount) from suppmoves where sourcedoc = @document and movecode = 8), 0)
end
GO

-- What the return documents made on this invoice (their moves' source document) gave back.
create function [dbo].[GetInvoiceReturn] (@document int)
returns decimal(18,4)
as
begin
    return isnull((select sum(returned) from cmoves where sourcedoc = @document), 0)
         + isnull((select sum(returned) from suppmoves where sourcedoc = @document), 0)
end
GO

create function [dbo].[GetInvoiceUnpaid] (@document int)
returns decimal(18,4)
as
begin
    declare @net decimal(18,4)
    select @net = isnull(amount, 0) + isnull(salestaxes, 0) + isnull(additions, 0) - isnull(discount, 0) from documents where serial = @document
    return isnull(@net, 0) - dbo.GetInvoicePayment(@document) - dbo.GetInvoiceDiscount(@document)
         - dbo.GetInvoiceTaxesDiscount(@document) - dbo.GetInvoiceReturn(@document)
end
GO

-- The inline (line) discounts of a document: each line's unit discount times its quantity.
create function [dbo].[GetDocumentInlineDiscount] (@document int)
returns decimal(18,4)
as
begin
    return isnull((select sum(isnull(discount, 0) * case when isnull(qtyin, 0) = isnull(qtyout, 0) then isnull(qtyin, 0) else isnull(qtyin, 0) + isnull(qtyout, 0) end)
                   from itemmoves where document = @document), 0)
         + isnull((select sum(isnull(discount, 0) * isnull(qty, 0)) from docs where document = @document), 0)
end
GO

-- The card company's commission on what a POS document took by card.
create function [dbo].[GetDocumentVisaDiscountOnPOS] (@document int)
returns decimal(18,4)
as
begin
    declare @r decimal(18,4)
    select @r = isnull(visapayment, 0) * isnull(visacommission, 0) / 100 from documents where serial = @document
    return isnull(@r, 0)
end
GO

-- ============================================================================================
-- Balances on a day
-- ============================================================================================
create function [dbo].[GetClientBalanceOn] (@client int, @datex int)
returns decimal(18,4)
as
begin
    return isnull((select sum(isnull(invoices, 0) - isnull(payments, 0) - isnull(discount, 0) - isnull(returned, 0))
                   from cmoves where client = @client and movedate <= @datex), 0)
end
GO

create function [dbo].[GetSupplierBalanceOn] (@supplier int, @datex int)
returns decimal(18,4)
as
begin
    return isnull((select sum(isnull(invoices, 0) - isnull(payments, 0) - isnull(discount, 0) - isnull(returned, 0))
                   from suppmoves where supplier = @supplier and movedate <= @datex), 0)
end
GO

create function [dbo].[GetStationBalanceOn] (@station int, @datex int)
returns decimal(18,4)
as
begin
    return isnull((select sum(invoices - payments - returned - discount) from stationmoves where station = @station and movedate <= @datex), 0)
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

-- The client types a client is also linked to, with their tree codes.
create view [View_ClientsRelatedCtypes] as
select r.serial, r.client, r.ctype_ as ctype, t.treecode, t.name
from ClientsRelatedCtypes r
inner join ctypes t on t.serial = r.ctype_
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
