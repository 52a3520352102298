-- What 003's screens read beside the core and DAO schemas, each in the plainest form its callers
-- need.

-- FrmFindItem filters the items it is given by the picked group's treetext (the item's place in
-- the group tree, as treegroups.treetext spells it).
alter table [items] add [Treetext] nvarchar(max) null
GO
