' Nested enums for the data-access class: column selectors that GetColumnName turns into SQL
' names, an event-type enum with three values, and DeleteItem's two outcomes.
Partial Public Class GeneralEvents_DAO
    Public Enum EnumColumns
        Serial
        EntityType
        EntityCode
        Scode
        Name
        Remarks
        Isactive
        Servernow
        EventDate
        Remindtype
        NoColumnName
    End Enum

    Public Enum EnumGeneralEventType
        Daily
        Monthly
        Yearly
    End Enum

    Public Enum EnumDeleteGeneralEvent
        Error_
        Success
    End Enum

End Class
