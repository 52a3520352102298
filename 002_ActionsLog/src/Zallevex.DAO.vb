' Serves as the base for table data-access classes, holding a connection string and a database
' name. Its helpers turn an EnumOperation into SQL operator text and a list of integers into a
' parenthesized list for "in" clauses. Nested enums and classes describe query conditions
' (operator, brackets, And/Or, data type, range) and the outcome of a save. LogError sends an
' exception either to ExceptionLogs as detailed text, when the web-environment flag is set, or to
' the library's LogError.
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.mod_lang
Imports System.Text
Imports SoftexEngine

Public Class ZallevexDAO

#Region "Variable"
    'Base class for all tables DAO

    Protected ConStr As String = ""
    ''' <summary>
    ''' Because this is Shared, every constructor call overwrites it for all instances, so it holds
    ''' the name passed to the most recently constructed DAO.
    ''' </summary>
    Protected Shared DBName As String = ""

#End Region

#Region "Class_Initialization"

    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        ConStr = _ConStr
        DBName = _DBName
    End Sub

#End Region

#Region "COMMON_Routines"
    ''' <summary>
    ''' Word operators come back padded with spaces, while symbol operators do not, so callers must
    ''' supply their own spacing around those. NO_Operation and any other value give "".
    ''' </summary>
    Protected Function GetOperation(ByVal Operation As EnumOperation) As String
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

    Protected Function GetSerialsStrFromList(ByVal Serials As List(Of Integer)) As String
        ' The list starts with -1 so an empty list still yields "(-1)", which is valid in an "in"
        ' clause. Example: [3, 7] gives "(-1, 3, 7)".
        Dim Str As New StringBuilder("(-1")
        For Each Se As Integer In Serials
            Str.Append(", ").Append(Se)
        Next
        Str.Append(")")
        Return Str.ToString
    End Function
    'ExceptionLogs moved from ExceptionLogs.dll to ActionsLog.dll
    Public Shared Sub LogError(ByVal ExceptionStr As Exception, ByVal LocationStr As String)
        If WebAccess.Working_Under_WebEnvironment = True Then
            ' Builds one text block from ToString, the stack trace and the message, and adds only
            ' the inner exception's message when there is one.
            Dim WholeInfoStr As String = Environment.NewLine & "Exception ToString: " & ExceptionStr.ToString & Environment.NewLine & "Exception Call Tracing: " & ExceptionStr.StackTrace & Environment.NewLine & "Exception Message: " & ExceptionStr.Message & Environment.NewLine
            If Not IsNothing(ExceptionStr.InnerException) Then
                WholeInfoStr = WholeInfoStr & "Inner Exception: " & ExceptionStr.InnerException.Message
            End If
            ExceptionLogs.ThrowException(WholeInfoStr & Environment.NewLine & Environment.NewLine & "-------------------- Remarks By Zallevex Operator: " & LocationStr, "ActionsLog DLL")
        Else
            ' In this branch the location text is appended directly after ToString, with no
            ' separator.
            Softex_Library_Variables_and_Routines.LogError(ExceptionStr.ToString & LocationStr)
        End If
    End Sub
    'Class used for save result
    Public Class SaveResult
        ''' <summary>
        ''' Until Finish is called, a SaveResult reads NewCode 0, Success and an empty error text.
        ''' </summary>
        Public NewCode As Integer = 0
        Public Result_ As Result = Result.Success
        Public ErrTxt As String = ""

        ''' <summary>
        ''' Friend, so only code in this assembly can set the outcome.
        ''' </summary>
        Friend Sub Finish(ByVal _NewCode As Integer, ByVal _Result As Result, ByVal ErrorTxt As String)
            NewCode = _NewCode
            Result_ = _Result
            ErrTxt = ErrorTxt
        End Sub
    End Class

#End Region

#Region "Shared_Class"
    Public Enum EnumOperation
        Equal
        LessThan
        LessThanAndEqual
        GreaterThan
        GreaterThanAndEqual
        NotEqual
        Like_
        EqualList 'Like One of the values in a list Serials In (1,2,3,4,5,10)
        NotEqualList 'Like Serials Not In (1,2,3,4,5,10)
        Between
        Contains
        NO_Operation
    End Enum
    Public Enum EnumConditionPosition
        NoBrackets
        OpenBracket
        CloseBracket
    End Enum
    'If And/Or is Required
    Public Enum EnumCondition_And_Or
        And_
        OR_
        Empty_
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
    ''' <summary>
    ''' Holds the two bounds as untyped Objects, with the Enable flag carried alongside them.
    ''' </summary>
    Public Class RangeInfo
        Public Enable As Boolean = False
        Public FromValue As Object = Nothing
        Public ToValue As Object = Nothing

        Public Sub New()
        End Sub

        Public Sub New(ByVal Enable_ As Boolean, ByVal FromValue_ As Object, ByVal ToValue_ As Object)
            Enable = Enable_
            FromValue = FromValue_
            ToValue = ToValue_
        End Sub
    End Class
    'Result of a save operation
    Public Enum Result
        ''' <summary>
        ''' Error_ is listed first, so an unset Result is Error_ (0); SaveResult sets Success
        ''' explicitly.
        ''' </summary>
        Error_
        Success
        SavedBefore
    End Enum

#End Region

End Class
