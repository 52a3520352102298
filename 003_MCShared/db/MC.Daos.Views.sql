-- Views that 003's DAOs read in their own SQL but that no DAO keeps. They load after MC.Daos.Others.sql and
-- MC.Daos.Tables.sql, whose tables they join.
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
-- Portfolio vouchers with their safe's name (blank with no safe) and the count and total of their cheques.
create view [GuardsView] as
select g.[Movedate], g.[Serial], g.[Gtype], g.[Code], g.[Movecode], g.[Sidecode], g.[Sidename], g.[Movename],
       isnull((select sum(k.[Amount]) from [guardchecks] gc inner join [Checks] k on k.[Serial] = gc.[check] where gc.[guard] = g.[Serial]), 0) as [Amount],
       (select count(*) from [guardchecks] gc where gc.[guard] = g.[Serial]) as [Qty],
       g.[Safe], g.[Movetext], isnull(s.[Name], '') as [Safename], g.[Cc], g.[Scode], g.[Servernow], g.[Activity], g.[Coin], g.[Coinrate], g.[Remarks]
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
select e.[Movedate], e.[Movetext], isnull(e.[Amount], 0) as [Expense], cast(0 as decimal(18,4)) as [Valuein],
       e.[Lc], 'E' as [Flag], e.[IMExpClassType] as [imexpclasstype]
from [IMExpMoves] e
union all
select d.[Movedate], convert(nvarchar(50), d.[Code]), cast(0 as decimal(18,4)),
       isnull(d.[Amount], 0) + isnull(d.[Additions], 0) + isnull(d.[Salestaxes], 0) - isnull(d.[Discount], 0),
       d.[Basedocument], case d.[Doctype] when 0 then 'itemsin' else 'exworkinvoice' end, cast(null as int)
from [Documents] d
where d.[Doctype] in (0, 32) and d.[Basedocument] <> 0
GO
