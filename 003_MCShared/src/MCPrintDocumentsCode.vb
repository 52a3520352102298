''' <summary>
''' Holds the print entry points for safe moves and bank moves, each identified by its serial.
''' </summary>
Public Module MCPrintDocumentsCode
#Region " SafeMoves"
    Public Sub PrintSafeMove(ByVal SafeMoveSerial As Integer)

    End Sub
#End Region

#Region " BankMoves"
    Public Sub PrintBankMove(ByVal BankMoveSerial As Integer)

    End Sub
#End Region
End Module
