-- Data for the 003 example (MCSharedExample --data sample-data.sql ...): setup keys, a few lookup
-- rows in two branches. The setup keys are replaced; the rows are added on each run.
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
