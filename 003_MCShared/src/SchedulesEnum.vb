' Enums for schedule status and schedule type, each member carrying a Description text.
Imports System.ComponentModel
Module SchedulesEnum
    ''' <summary>
    ''' Default values are Reserved 0, Done 1 and Cancelled 2. Done's Description reads "Approved",
    ''' so it differs from the member name.
    ''' </summary>
    Public Enum EnumScheduleStatus
        <Description("Reserved")> Reserved
        <Description("Approved")> Done
        <Description("Cancelled")> Cancelled
    End Enum
    Public Enum EnumScheduleType
        <Description("Schedule, contains operations with rate of resource for each operation")> Worker_OperationSchedule_Over_Resource
    End Enum

End Module
