-- Database MC: what 003_MCShared's printed documents read beside the DAOs' tables: genericpics, the
-- header and footer pictures (GenericPic.vb) that the invoices and store documents print, keyed by
-- the picture's type (SystemEnums.EnumGenericPicType) and a side code. T-SQL for SQL Server; the
-- SQL Server stand-in (stubs/SqlServer) loads it at start.
create table [genericpics] (
    [serial] int identity(1,1) not null primary key,
    [pic] image null,
    [pictype] int null,
    [sidecode] int null,
    [servernow] datetime not null default getdate()
)
GO
