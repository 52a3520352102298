-- ActionsLog (002) in database MC: the events log behind BusinessLogic and the exception log
-- behind ExceptionLogs_DAO, in their plainest working form.

-- One row per recorded event. ServerNow is the server's time; RawData and Details are the
-- serialized snapshot (RawDataClass; RawDataType 0 DataRow, 1 DataTable, 2 DataSet) and the
-- key/value details (PairsList), NULL when the event has none.
create table EventsLog (
    Serial int identity(1,1) not null,
    ActionType int not null,
    scode int not null,
    sidecode int not null,
    transid int not null,
    Description nvarchar(max) not null,
    ServerNow datetime not null default getdate(),
    RawData varbinary(max) null,
    RawDataType int not null,
    Details varbinary(max) null
)
GO
create unique clustered index IX_EventsLog_Serial on EventsLog (Serial)
GO
create index IX_EventsLog_ServerNow on EventsLog (ServerNow)
GO

-- Adds one event and returns its serial in @newcode.
create procedure AddEventLog
    @ActionType int,
    @Description nvarchar(max),
    @sidecode int,
    @transid int,
    @scode int,
    @RawData varbinary(max),
    @RawDataType int,
    @Details varbinary(max),
    @newcode int output
as
begin
    insert into EventsLog (ActionType, scode, sidecode, transid, Description, ServerNow, RawData, RawDataType, Details)
    values (@ActionType, @scode, @sidecode, @transid, @Description, getdate(), @RawData, @RawDataType, @Details)
    set @newcode = scope_identity()
end
GO

-- One row per exception that ExceptionLogs.ThrowException records on the web.
create table ExceptionsLog (
    Serial int identity(1,1) not null,
    Servernow datetime not null default getdate(),
    Description nvarchar(max) not null,
    Source nvarchar(200) not null
)
GO
-- The unique key of the table (a duplicate gives error 2601, which SaveData reports as
-- SavedBefore); the full-text index below uses it as its key.
create unique clustered index IX_ExceptionsLog_Serial on ExceptionsLog (Serial)
GO
-- contains(Description, ...) and contains(Source, ...) in ExceptionLogs_DAO.GetDataTable need it.
create fulltext catalog ActionsLogCatalog
GO
create fulltext index on ExceptionsLog (Description, Source) key index IX_ExceptionsLog_Serial on ActionsLogCatalog
GO

-- Adds one exception, stamped with the server's time.
create procedure AddExceptionLog
    @Description nvarchar(max),
    @Source nvarchar(200)
as
begin
    insert into ExceptionsLog (Servernow, Description, Source) values (getdate(), @Description, @Source)
end
GO
