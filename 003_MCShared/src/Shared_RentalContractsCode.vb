' Defines the four states of a rental contract plus a show-all value, and maps each of the four
' states to an Arabic label.
Imports ElvaTra
Imports ActionsLog.Log

Public Module Shared_RentalContractsCode

    Public Enum EnumRentalContractStatus
        Booked = 0
        Running = 1
        Completed = 2
        Cancelled = 3

        ''' <summary>
        ''' Not a contract state; GetContractStatusName returns Nothing for it.
        ''' </summary>
        _ShowAll = 4
    End Enum

    Function GetContractStatusName(ByVal _Status As EnumRentalContractStatus) As String
        Select Case _Status
            Case EnumRentalContractStatus.Booked
                Return "حجز"
            Case EnumRentalContractStatus.Running
                Return "جارى التنفيذ"
            Case EnumRentalContractStatus.Completed
                Return "تم التنفيذ"
            Case EnumRentalContractStatus.Cancelled
                Return "تم الإلغاء"
            ' Any other value, such as _ShowAll (4) or a cast integer like 7, yields Nothing, so
            ' callers must handle a null label.
            Case Else
                Return Nothing
        End Select
    End Function

End Module
