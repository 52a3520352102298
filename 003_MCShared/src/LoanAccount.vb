' Records a loan movement inside a caller's transaction by handing its fields to LoanMoves_DAO. It
' turns a failed save into an exception. Instances only keep a loan account serial and a
' connection string.
Imports System.Data.SqlClient
Imports SoftexDAO
Imports StartupRoutines
Public Class LoanAccount
    Implements IDisposable
    Private Serial As Integer = 0
    Private ConnStr As String = ""
    Public Sub New(ByVal LoanAccount_ As Integer)
        Serial = LoanAccount_
        ConnStr = DB.ExposeDbCnString(1234)
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------------------------

 
    '---------------------------------------------------------------------------------------------------------------------------------------
    Public Shared Sub AddLoanMoveinTrans(ByVal LoanAccountCode As Integer, ByVal _MoveDate As Integer _
                                         , ByVal _Movetext As String, _
                                         ByVal _SafeMove As Integer, _
                                         ByVal _LoanAmount As Decimal, ByVal _PayBack As Decimal, ByVal _MoveCode As SystemEnums.EnumLoans_and_Cares_MoveCodes, _
                                         ByVal _Adjustment As Integer, ByVal CN As SqlConnection, ByVal DBTrans As SqlTransaction)

        ' The DAO is built from the caller's connection string and database name. DBTrans is
        ' passed to SaveData, so the save belongs to the caller's transaction.
        Using LoanMoveDaoObj As New LoanMoves_DAO(CN.ConnectionString, CN.Database)


            Dim ResultObj As SoftexDAO.SaveResult
            Dim NewDocCode As Integer
            ' Movetext is trimmed before saving, and the move code enum is passed as its integer
            ' value.
            ResultObj = LoanMoveDaoObj.SaveData(0, _MoveDate, _Movetext.Trim, _SafeMove, _LoanAmount, _PayBack, LoanAccountCode, CInt(_MoveCode), _Adjustment, DBTrans)
            NewDocCode = ResultObj.NewCode
            ' Throwing makes the caller's transaction handling roll back the whole operation. The
            ' new code read above is not returned to the caller.
            If ResultObj.Result_ <> Result.Success Then Throw New Exception("Internal Dao Error at LoanMoves_DAO.savedata , Returned Error")
            ResultObj = Nothing
        End Using
    End Sub
#Region " IDisposable Support "
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' There is nothing to release; the flag only marks that Dispose has run.
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class
