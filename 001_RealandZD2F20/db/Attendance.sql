-- The time clock's attendance database (database Attendance), in its plainest form: the log of
-- punches that the clock records, which FrmMain lists (RealandDatabaseUtilities.GetAttendanceLog)
-- and empties (RealandDatabaseUtilities.ClearTable).
--   WorkerCode     the worker's number on the clock
--   VerifyMode     how the worker was verified (the clock's code)
--   InOutMode      the kind of punch (the clock's code: in, out ...)
--   LogDate        the date and time of the punch
--   AutoIdentified 1 when the clock identified the worker by itself
CREATE TABLE AttendanceLog (
    LogID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    WorkerCode int NOT NULL,
    VerifyMode int NOT NULL DEFAULT 0,
    InOutMode int NOT NULL DEFAULT 0,
    LogDate datetime NOT NULL,
    AutoIdentified bit NOT NULL DEFAULT 0
)
GO
CREATE INDEX IX_AttendanceLog_LogDate ON AttendanceLog (LogDate)
GO
