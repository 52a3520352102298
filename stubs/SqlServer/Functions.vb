' Stand-in for SQL Server (which can't be had): the T-SQL built-in functions that SQLite lacks, given to
' SQLite as one function "ss(name, args...)", and the scalar user functions (dbo.*) run by the engine.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>SQLite's view of the T-SQL functions: ss('datediff', 'day', a, b) and so on.</summary>
<SqliteFunction(Name:="ss", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Public Class SsFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(args As Object()) As Object
        Try
            Return ToSqlite(Functions.Invoke(CStr(args(0)), args.Skip(1).ToArray))
        Catch ex As SqlError
            Throw New InvalidOperationException(ex.Message, ex)
        End Try
    End Function
End Class

Public Module Functions
    Private ReadOnly Names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "cast", "trycast", "add", "sub", "div", "replace", "datediff", "isnumeric", "newid", "contains", "udf", "avg"}

    Public Function Known(name As String) As Boolean
        Return Names.Contains(name)
    End Function

    Private Function Num(v As Object) As Double
        If TypeOf v Is String Then Return CDbl(ToType(v, SqlType.Float))
        Return Convert.ToDouble(v, Inv)
    End Function

    Private Function Int(v As Object) As Integer
        Return CInt(ToType(v, SqlType.Int))
    End Function

    Private Function Txt(v As Object) As String
        Return ToText(v)
    End Function

    Public Function Invoke(name As String, a As Object()) As Object
        Dim anyNull = a.Any(Function(x) IsNull(x))
        Select Case name.ToLowerInvariant
            Case "cast", "trycast"
                Dim t = SqlType.Parse(CStr(a(0)))
                Dim style = If(a.Length > 2 AndAlso Not IsNull(a(2)), Int(a(2)), -1)
                Dim v = a(1)
                If TypeOf v Is String AndAlso style >= 0 AndAlso t.IsString AndAlso Regex.IsMatch(CStr(v), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$") Then v = ToDate(v)
                If TypeOf v Is String AndAlso t.IsDate AndAlso style >= 0 Then v = DateFromStyle(CStr(v), style)
                If name = "trycast" Then
                    Try
                        Return ToType(v, t, style)
                    Catch ex As SqlError
                        Return DBNull.Value
                    End Try
                End If
                Return ToType(v, t, style)
            Case "add"
                If anyNull Then Return DBNull.Value
                Dim x = a(0), y = a(1)
                If TypeOf x Is Byte() AndAlso TypeOf y Is Byte() Then Return CType(x, Byte()).Concat(CType(y, Byte())).ToArray
                If TypeOf x Is String AndAlso TypeOf y Is String Then Return CStr(x) & CStr(y)
                If TypeOf x Is String AndAlso IsDateText(x) Then Return ToDate(x).AddDays(Num(y))
                If TypeOf y Is String AndAlso IsDateText(y) Then Return ToDate(y).AddDays(Num(x))
                If TypeOf x Is String OrElse TypeOf y Is String Then
                    Dim d As Double
                    If Double.TryParse(Txt(If(TypeOf x Is String, x, y)), NumberStyles.Float, Inv, d) Then Return Num(x) + Num(y)
                    Return Txt(x) & Txt(y)
                End If
                If TypeOf x Is Long AndAlso TypeOf y Is Long Then Return CLng(x) + CLng(y)
                Return Num(x) + Num(y)
            Case "sub"
                If anyNull Then Return DBNull.Value
                If TypeOf a(1) Is String AndAlso IsDateText(a(1)) Then Return BaseDate.AddDays((ToDate(a(0)) - ToDate(a(1))).TotalDays)
                Return ToDate(a(0)).AddDays(-Num(a(1)))
            Case "div"
                If anyNull Then Return DBNull.Value
                If Num(a(1)) = 0 Then Throw New SqlError(8134, "Divide by zero error encountered.")
                Dim whole = If(a.Length > 2, Convert.ToInt64(a(2)) = 0, TypeOf a(0) Is Long AndAlso TypeOf a(1) Is Long)
                If whole Then Return Decimal.Truncate(CDec(Num(a(0))) / CDec(Num(a(1))))
                If a.Length > 2 Then Return CDec(Num(a(0))) / CDec(Num(a(1)))
                Return Num(a(0)) / Num(a(1))
            Case "replace"
                If anyNull Then Return DBNull.Value
                If Txt(a(1)) = "" Then Return Txt(a(0))
                Return Regex.Replace(Txt(a(0)), Regex.Escape(Txt(a(1))), Txt(a(2)).Replace("$", "$$"), RegexOptions.IgnoreCase)
            Case "datediff"
                If anyNull Then Return DBNull.Value
                Return DateDiff(CStr(a(0)), ToDate(a(1)), ToDate(a(2)))
            Case "isnumeric"
                If anyNull Then Return 0
                Dim d As Double
                Return If(TypeOf a(0) Is Long OrElse TypeOf a(0) Is Double OrElse Double.TryParse(Txt(a(0)).Trim, NumberStyles.Float Or NumberStyles.AllowThousands Or NumberStyles.AllowCurrencySymbol, Inv, d), 1, 0)
            Case "newid" : Return Guid.NewGuid
            Case "contains" : Return If(anyNull, 0, If(FullText.Matches(Txt(a(0)), Txt(a(1))), 1, 0))
            Case "udf" : Return Session.Current.CallFunction(CStr(a(0)), a.Skip(1).ToArray)
        End Select
        Throw New SqlError(195, "'" & name & "' is not a recognized built-in function name.", 15)
    End Function

    Private Function IsDateText(v As Object) As Boolean
        Return Regex.IsMatch(CStr(v), "^\d{4}-\d\d-\d\d( \d\d:\d\d(:\d\d(\.\d+)?)?)?$")
    End Function

    ''' <summary>Reads a date written in one of CONVERT's styles (103 dd/mm/yyyy and the like).</summary>
    Private Function DateFromStyle(s As String, style As Integer) As Object
        Dim fmt As String = Nothing
        ' Only styles 1, 3, 4 and 5, with or without the century (101, 103, 104, 105), are read as
        ' dates here; any other style, such as 112, leaves the text unchanged for ToType to
        ' handle, whereas SQL Server's CONVERT also reads those styles directly.
        Select Case style Mod 100
            Case 3 : fmt = If(style >= 100, "dd/MM/yyyy", "dd/MM/yy")
            Case 4 : fmt = If(style >= 100, "dd.MM.yyyy", "dd.MM.yy")
            Case 5 : fmt = If(style >= 100, "dd-MM-yyyy", "dd-MM-yy")
            Case 1 : fmt = If(style >= 100, "MM/dd/yyyy", "MM/dd/yy")
        End Select
        Dim d As Date
        If fmt IsNot Nothing AndAlso Date.TryParseExact(s.Trim.Split(" "c)(0), fmt, Inv, DateTimeStyles.None, d) Then Return d
        Return s
    End Function

    ''' <summary>DATEDIFF counts the boundaries crossed between the two dates, as SQL Server does.</summary>
    Private Function DateDiff(part As String, a As Date, b As Date) As Long
        ' The part name is matched exactly as given, so only these lower-case full names are
        ' recognised; any other name, including abbreviations such as yy, mm or dd and upper-case
        ' forms, falls through to a millisecond count, whereas SQL Server accepts those
        ' abbreviations in any letter case.
        Select Case part
            Case "year" : Return b.Year - a.Year
            Case "quarter" : Return (b.Year - a.Year) * 4 + (b.Month - 1) \ 3 - (a.Month - 1) \ 3
            Case "month" : Return (b.Year - a.Year) * 12 + b.Month - a.Month
            Case "dayofyear", "day", "weekday" : Return (b.Date - a.Date).Days
            Case "week" : Return CLng(((b.Date.AddDays(-CInt(b.DayOfWeek))) - a.Date.AddDays(-CInt(a.DayOfWeek))).TotalDays / 7)
            Case "hour" : Return CLng(Math.Floor((Trunc(b, TimeSpan.TicksPerHour) - Trunc(a, TimeSpan.TicksPerHour)).TotalHours))
            Case "minute" : Return CLng(Math.Floor((Trunc(b, TimeSpan.TicksPerMinute) - Trunc(a, TimeSpan.TicksPerMinute)).TotalMinutes))
            Case "second" : Return CLng(Math.Floor((Trunc(b, TimeSpan.TicksPerSecond) - Trunc(a, TimeSpan.TicksPerSecond)).TotalSeconds))
            Case Else : Return CLng((b - a).TotalMilliseconds)
        End Select
    End Function

    Private Function Trunc(d As Date, unit As Long) As Date
        Return New Date(d.Ticks - d.Ticks Mod unit)
    End Function

End Module

''' <summary>
''' CONTAINS and FREETEXT without a full-text index: the search condition (words and "phrases" joined by
''' And, Or, And Not, with near inside phrases, and prefix terms "word*") is matched against the column's words.
''' </summary>
Public Module FullText
    Public Function Words(s As String) As List(Of String)
        Return Regex.Matches(s, "[\w*]+").Cast(Of Match).Select(Function(m) m.Value).ToList
    End Function

    Public Function HasWord(text As String, word As String) As Boolean
        If word.EndsWith("*") Then Return Regex.IsMatch(text, "\b" & Regex.Escape(word.TrimEnd("*"c)), RegexOptions.IgnoreCase)
        Return Regex.IsMatch(text, "\b" & Regex.Escape(word) & "\b", RegexOptions.IgnoreCase)
    End Function

    Public Function Matches(text As String, condition As String) As Boolean
        Dim tokens As New List(Of String)
        For Each m As Match In Regex.Matches(condition, """[^""]*""|\(|\)|&|\||~|[^\s()""&|~]+")
            tokens.Add(m.Value)
        Next
        Dim pos = 0
        Return OrExpr(text, tokens, pos)
    End Function

    Private Function OrExpr(text As String, t As List(Of String), ByRef pos As Integer) As Boolean
        Dim v = AndExpr(text, t, pos)
        While pos < t.Count AndAlso (t(pos).Equals("or", StringComparison.OrdinalIgnoreCase) OrElse t(pos) = "|")
            pos += 1
            Dim r = AndExpr(text, t, pos)
            v = v Or r
        End While
        Return v
    End Function

    Private Function AndExpr(text As String, t As List(Of String), ByRef pos As Integer) As Boolean
        Dim v = Term(text, t, pos)
        While pos < t.Count AndAlso t(pos) <> ")" AndAlso Not t(pos).Equals("or", StringComparison.OrdinalIgnoreCase) AndAlso t(pos) <> "|"
            Dim neg = False
            If t(pos).Equals("and", StringComparison.OrdinalIgnoreCase) OrElse t(pos) = "&" OrElse t(pos).Equals("near", StringComparison.OrdinalIgnoreCase) OrElse t(pos) = "~" Then pos += 1
            If pos < t.Count AndAlso t(pos).Equals("not", StringComparison.OrdinalIgnoreCase) Then neg = True : pos += 1
            If pos >= t.Count Then Exit While
            Dim r = Term(text, t, pos)
            v = v And (r Xor neg)
        End While
        Return v
    End Function

    Private Function Term(text As String, t As List(Of String), ByRef pos As Integer) As Boolean
        If pos >= t.Count Then Return True
        Dim tok = t(pos)
        pos += 1
        If tok = "(" Then
            Dim v = OrExpr(text, t, pos)
            If pos < t.Count AndAlso t(pos) = ")" Then pos += 1
            Return v
        End If
        If tok.StartsWith("""") Then
            Dim inner = tok.Trim(""""c)
            Dim ws = Words(inner).Where(Function(w) Not w.Equals("near", StringComparison.OrdinalIgnoreCase)).ToList
            ' Words joined by near inside a phrase only need to appear somewhere in the text, in
            ' any order and at any distance, whereas SQL Server's NEAR also requires the terms to
            ' lie close together.
            If Regex.IsMatch(inner, "\bnear\b", RegexOptions.IgnoreCase) Then Return ws.All(Function(w) HasWord(text, w))
            If ws.Count = 0 Then Return True
            Return Regex.IsMatch(text, "\b" & String.Join("\W+", ws.Select(Function(w) Regex.Escape(w.TrimEnd("*"c)))) & If(inner.EndsWith("*"), "", "\b"), RegexOptions.IgnoreCase)
        End If
        Return HasWord(text, tok)
    End Function
End Module
