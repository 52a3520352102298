''' <summary>
''' Base class for data-access objects: it keeps a connection string and database name for derived
''' DAOs and gives them helpers. These helpers check that a loaded record exists, turn an operation
''' enum into SQL operator text and build a parenthesised list of serials. Errors are logged through
''' one of two routes depending on whether the web environment is active. Nested types carry a save
''' outcome, an optional value range and the enums used to describe conditions.
''' </summary>
Public Class SoftexDAO

    ''' <summary>
    ''' Both fields are set by the constructor for derived DAOs to read; until then they hold empty
    ''' strings.
    ''' </summary>
    Protected ConStr As String = ""
    Protected DBName As String = ""
    Public Sub New(ConStr_ As String, DBName_ As String)
        ConStr = ConStr_
        DBName = DBName_
    End Sub

    ''' <summary>
    ''' Gives a column property getter the record that its DAO's LoadItem gave for Serial. A failed
    ''' load gives Nothing, and this then throws, naming the DAO and the Serial.
    ''' </summary>
    Protected Function CheckLoaded(Of T As Class)(ByVal Item As T, ByVal Serial As Integer) As T
        If IsNothing(Item) Then Throw New Exception(Me.GetType().Name & ".LoadItem failed for Serial " & Serial.ToString())
        Return Item
    End Function
    ''' <summary>
    ''' Word operators come back padded with spaces on both sides, while symbol operators come back
    ''' bare. Either way the result can be joined directly between a column name and a value.
    ''' NO_Operation and any unmatched value give an empty string.
    ''' </summary>
    Protected Function GetOperation(Operation As EnumOperation) As String
        Select Case Operation
            Case EnumOperation.Equal
                Return "="
            Case EnumOperation.LessThan
                Return "<"
            Case EnumOperation.LessThanAndEqual
                Return "<="
            Case EnumOperation.GreaterThan
                Return ">"
            Case EnumOperation.GreaterThanAndEqual
                Return ">="
            Case EnumOperation.NotEqual
                Return "<>"
            Case EnumOperation.Like_
                Return " like "
            Case EnumOperation.EqualList
                Return " in "
            Case EnumOperation.NotEqualList
                Return " not in "
            Case EnumOperation.Between
                Return " between "
            Case EnumOperation.Contains
                Return " contains "
            Case EnumOperation.NO_Operation
                Return ""
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Seeding the list with -1 means an empty input still yields "(-1)", which stays valid inside
    ''' an IN clause. For example, {3, 7} becomes "(-1, 3, 7)".
    ''' </summary>
    Protected Function GetSerialsStrFromList(Serials As List(Of Integer)) As String

        Dim StringBuilder As Text.StringBuilder = New Text.StringBuilder("(-1")
        For Each Value As Integer In Serials
            StringBuilder.Append(", " + Value.ToString())
        Next
        StringBuilder.Append(")")
        Return StringBuilder.ToString()
    End Function

    Public Shared Sub LogError(ExceptionStr As Exception, LocationStr As String)
        ' In the web environment the text also carries the stack trace and, when present, the
        ' inner exception's message, and goes to ActionsLog's exception log (as ZallevexDAO does).
        If WebAccess.Working_Under_WebEnvironment = True Then
            ' Stack trace and message are added explicitly, although ToString usually already
            ' includes them.
            Dim WholeInfoStr As String = Environment.NewLine & "Exception ToString: " & ExceptionStr.ToString & Environment.NewLine & "Exception Call Tracing: " & ExceptionStr.StackTrace & Environment.NewLine & "Exception Message: " & ExceptionStr.Message & Environment.NewLine
            If Not IsNothing(ExceptionStr.InnerException) Then
                WholeInfoStr = WholeInfoStr & "Inner Exception: " & ExceptionStr.InnerException.Message
            End If
            ' The caller's location text goes after two blank lines as a remark. The Return below
            ' keeps the message from also reaching the library logger.
            ActionsLog.ExceptionLogs.ThrowException(WholeInfoStr & Environment.NewLine & Environment.NewLine & "-------------------- Remarks By Zallevex Operator: " & LocationStr, "ActionsLog DLL")
            Return
        End If
        ' Outside the web environment the log text is the exception's ToString, then " :: @", then
        ' the location.
        Dim ErrTxt As String = ExceptionStr.ToString() + " :: @" + LocationStr
        SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ErrTxt)
    End Sub

    ''' <summary>
    ''' Passes the text unchanged to the library logger, with no web-environment check.
    ''' </summary>
    Public Shared Sub LogError(ExString As String)
        SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ExString)
    End Sub

    ''' <summary>
    ''' Holds the outcome of a save. A new instance reads 0, Success and empty text.
    ''' </summary>
    Public Class SaveResult
        Public NewCode As Integer = 0
        Public Result_ As Result = Result.Success
        Public ErrTxt As String = ""
        Public Sub New()
            NewCode = 0
            Result_ = Result.Success
            ErrTxt = ""
        End Sub

        ''' <summary>
        ''' Finish overwrites all three fields together, so omitting the optional arguments resets
        ''' Result_ to Success and ErrTxt to empty.
        ''' </summary>
        Public Sub Finish(NewCode_ As Integer, Optional Result_ As Result = Result.Success, Optional ErrorTxt As String = "")
            Me.NewCode = NewCode_
            Me.Result_ = Result_
            Me.ErrTxt = ErrorTxt
        End Sub
    End Class

    ''' <summary>
    ''' Bounds are held as untyped Objects, so callers must cast them to the type they expect.
    ''' </summary>
    Public Class RangeInfo
        Public Enable As Boolean = False
        Public FromValue As Object = Nothing
        Public ToValue As Object = Nothing
        Public Sub New()
            Enable = False
            FromValue = Nothing
            ToValue = Nothing
        End Sub

        Public Sub New(Enable_ As Boolean, FromValue_ As Object, ToValue_ As Object)
            Me.Enable = Enable_
            Me.FromValue = FromValue_
            Me.ToValue = ToValue_
        End Sub
    End Class

    Public Enum EnumCondition_And_Or
        And_
        OR_
        Empty_
    End Enum

    Public Enum EnumConditionPosition
        NoBrackets
        OpenBracket
        CloseBracket
    End Enum

    ''' <summary>
    ''' Each member maps to operator text in GetOperation.
    ''' </summary>
    Public Enum EnumOperation
        Equal
        LessThan
        LessThanAndEqual
        GreaterThan
        GreaterThanAndEqual
        NotEqual
        Like_
        EqualList
        NotEqualList
        Between
        Contains
        NO_Operation
    End Enum

    Public Enum EnumDataType
        Int
        Dec
        Txt
        Date_
        Boolean_
        ListOfInteger
        RangeValues
        No_DATA
    End Enum

    Public Enum Result
        Error_
        Success
        SavedBefore
    End Enum

End Class
