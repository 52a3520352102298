-- Data for the 003 example (MCSharedExample --data sample-data.sql ...): setup keys, a few lookup
-- rows in two branches, stores, items, clients and stock. The setup keys are replaced; the rows are
-- added on each run.
delete from softexsetup where keyname in ('industrial', 'Importing', 'localcoinname', 'd_stock_policy', 'LF:1')
insert into softexsetup (keyname, keyvalue) values ('industrial', '1')
insert into softexsetup (keyname, keyvalue) values ('Importing', '1')
insert into softexsetup (keyname, keyvalue) values ('localcoinname', 'EGP')
insert into softexsetup (keyname, keyvalue) values ('d_stock_policy', 'fifo')
insert into softexsetup (keyname, keyvalue) values ('LF:1', 'Fabric Family')
GO
insert into coins (code, name, rate, status, smallname) values (1, 'US Dollar', 48.5, 1, 'Cent')
insert into coins (code, name, rate, status, smallname) values (2, 'Euro', 52.1, 1, 'Cent')
GO
insert into branches (name) values ('Cairo')
insert into branches (name) values ('Alexandria')
GO
insert into safes (name, status, code, allowcoin, startcode, endcode, branch) values ('Main safe', 1, 1, 0, 1, 1000, -1)
insert into safes (name, status, code, allowcoin, startcode, endcode, branch) values ('Cairo safe', 1, 2, 0, 1, 1000, 1)
insert into safes (name, status, code, allowcoin, startcode, endcode, branch) values ('Alexandria safe', 1, 3, 0, 1, 1000, 2)
GO
insert into entities (name, type, branch) values ('Head office', 6, -1)
insert into entities (name, type, branch) values ('Exports', 0, -1)
GO
insert into stores (name, status, branch) values ('Main store', 1, -1)
insert into stores (name, status, branch) values ('Branch store', 1, -1)
GO
insert into items (name, code, status, itemtype, sellprice) values ('Copper cable 2mm', 'CC-2', 1, 1, 6)
insert into items (name, code, status, itemtype, sellprice) values ('Copper cable 4mm', 'CC-4', 1, 1, 9)
insert into items (name, code, status, itemtype, sellprice) values ('Wall socket', 'WS-1', 1, 1, 3)
GO
insert into clients (name, status, branch, phone) values ('Nile Traders', 1, -1, '0100200300')
insert into clients (name, status, branch, phone) values ('Delta Foods', 1, -1, '0100200301')
GO
-- Stock of the 2mm cable: 40 in the main store, 15 in the branch store; Nile Traders bought 5 of it
-- from the main store three days ago (a sales invoice).
declare @main int, @branch int, @item int, @client int, @doc int, @today int
select @main = max(serial) from stores where name = 'Main store'
select @branch = max(serial) from stores where name = 'Branch store'
select @item = max(serial) from items where code = 'CC-2'
select @client = max(serial) from clients where name = 'Nile Traders'
set @today = dbo.gdatex(getdate())
insert into itemmoves (movedate, store, itemcode, qtyin, qtyout, price, document) values (@today - 10, @main, @item, 40, 0, 4, 0)
insert into itemmoves (movedate, store, itemcode, qtyin, qtyout, price, document) values (@today - 10, @branch, @item, 15, 0, 4, 0)
insert into Documents (code, doctype, store, movedate, sidecode, amount, coin, coinrate) values (1, 4, @main, @today - 3, @client, 30, 0, 1)
set @doc = scope_identity()
insert into itemmoves (movedate, store, itemcode, qtyin, qtyout, price, document) values (@today - 3, @main, @item, 0, 5, 6, @doc)
GO
