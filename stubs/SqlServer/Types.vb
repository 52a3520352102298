' Stand-in for SQL Server (which can't be had): SQL Server's data types, and the conversions
' between its values, the .NET values that SqlClient gets, and the values SQLite stores.
Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>A SQL Server data type: its name (lower case), length (-1 for max), precision and scale.</summary>
Public Class SqlType
    Public Name As String
    Public Length As Integer
    Public Precision As Integer
    Public Scale As Integer

    Public Sub New(name As String, Optional length As Integer = 0, Optional precision As Integer = 0, Optional scale As Integer = 0)
        Me.Name = name : Me.Length = length : Me.Precision = precision : Me.Scale = scale
        Select Case name
            Case "decimal", "numeric"
                If precision = 0 Then Me.Precision = 18
            Case "money" : Me.Precision = 19 : Me.Scale = 4
            Case "smallmoney" : Me.Precision = 10 : Me.Scale = 4
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
                ' A missing length gives 30 for varchar, nvarchar and varbinary and 1 for char,
                ' nchar and binary in every context, whereas SQL Server gives all six 1 in a
                ' declaration and 30 in CAST or CONVERT.
                If length = 0 Then Me.Length = If(name.StartsWith("var") OrElse name = "nvarchar", 30, 1)
        End Select
    End Sub

    Public Shared ReadOnly Int As New SqlType("int")
    Public Shared ReadOnly BigInt As New SqlType("bigint")
    Public Shared ReadOnly Bit As New SqlType("bit")
    Public Shared ReadOnly Float As New SqlType("float")
    Public Shared ReadOnly DateTime As New SqlType("datetime")
    Public Shared ReadOnly NVarChar As New SqlType("nvarchar", 4000)
    Public Shared ReadOnly VarChar As New SqlType("varchar", 8000)
    Public Shared ReadOnly NVarCharMax As New SqlType("nvarchar", -1)
    Public Shared ReadOnly VarBinaryMax As New SqlType("varbinary", -1)
    Public Shared ReadOnly UniqueIdentifier As New SqlType("uniqueidentifier")

    ''' <summary>Reads a type name as written in T-SQL or in a SQLite declaration: "NVARCHAR(50)", "decimal(18, 2)", "INTEGER".</summary>
    Public Shared Function Parse(text As String) As SqlType
        If String.IsNullOrWhiteSpace(text) Then Return Nothing
        Dim m = Regex.Match(text.Trim.ToLowerInvariant, "^\[?([a-z][a-z_0-9 ]*?)\]?\s*(\(\s*(max|\d+)\s*(,\s*(\d+)\s*)?\))?(\s|$)")
        If Not m.Success Then Return Nothing
        Dim n = m.Groups(1).Value.Trim
        Dim a = m.Groups(3).Value, b = m.Groups(5).Value
        n = Canonical(n)
        If n Is Nothing Then Return Nothing
        ' A length of six or more digits is read as max, and no limit is checked, whereas SQL
        ' Server refuses varchar(9000) or nvarchar(100000) with an error.
        Dim len = If(a = "max" OrElse (a.Length > 5 AndAlso n <> "decimal" AndAlso n <> "numeric"), -1, If(a = "", 0, CInt(Math.Min(CLng(a), 100000))))
        Select Case n
            Case "decimal", "numeric"
                Return New SqlType(n, 0, If(len > 0, len, 18), If(b = "", 0, CInt(b)))
            Case "float"
                Return If(len > 0 AndAlso len <= 24, New SqlType("real"), New SqlType("float"))
            Case "datetime2", "time", "datetimeoffset"
                Return New SqlType(n, 0, 0, If(a = "", 7, len))
            Case Else
                Return New SqlType(n, len)
        End Select
    End Function

    ''' <summary>The SQL Server name for a type name or its synonyms; Nothing for a name SQL Server doesn't have.</summary>
    Public Shared Function Canonical(n As String) As String
        Select Case n
            Case "integer" : Return "int"
            Case "dec" : Return "decimal"
            Case "double precision" : Return "float"
            Case "character", "char" : Return "char"
            Case "character varying", "char varying" : Return "varchar"
            Case "national character", "national char" : Return "nchar"
            Case "national character varying", "national char varying", "sysname" : Return "nvarchar"
            ' rowversion and timestamp come out as binary with the default length 1, whereas SQL
            ' Server's are 8 bytes; the types on the next line become plain nvarchar here, whereas
            ' SQL Server keeps them as distinct types.
            Case "rowversion", "timestamp" : Return "binary"
            Case "xml", "sql_variant", "hierarchyid", "geography", "geometry" : Return "nvarchar"
            Case "int", "bigint", "smallint", "tinyint", "bit", "decimal", "numeric", "money", "smallmoney", "float", "real",
                 "datetime", "smalldatetime", "date", "datetime2", "datetimeoffset", "time", "varchar", "nchar", "nvarchar",
                 "text", "ntext", "binary", "varbinary", "image", "uniqueidentifier"
                Return n
        End Select
        Return Nothing
    End Function

    ''' <summary>The declaration written into SQLite, which SQLite hands back as the column's declared type (max as 2147483647).</summary>
    Public Overrides Function ToString() As String
        Select Case Name
            Case "decimal", "numeric" : Return Name.ToUpperInvariant & "(" & Precision & "," & Scale & ")"
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
                Return Name.ToUpperInvariant & "(" & If(Length < 0, "2147483647", Length.ToString) & ")"
            Case Else : Return Name.ToUpperInvariant
        End Select
    End Function

    Public ReadOnly Property IsInteger As Boolean
        Get
            Return Name = "int" OrElse Name = "bigint" OrElse Name = "smallint" OrElse Name = "tinyint"
        End Get
    End Property
    Public ReadOnly Property IsString As Boolean
        Get
            Return Name.EndsWith("char") OrElse Name = "text" OrElse Name = "ntext"
        End Get
    End Property
    Public ReadOnly Property IsBinary As Boolean
        Get
            Return Name = "binary" OrElse Name = "varbinary" OrElse Name = "image"
        End Get
    End Property
    Public ReadOnly Property IsDate As Boolean
        Get
            Return Name.StartsWith("date") OrElse Name = "smalldatetime"
        End Get
    End Property
    Public ReadOnly Property IsExact As Boolean
        Get
            Return Name = "decimal" OrElse Name = "numeric" OrElse Name = "money" OrElse Name = "smallmoney"
        End Get
    End Property
    Public ReadOnly Property IsNumber As Boolean
        Get
            Return IsInteger OrElse IsExact OrElse Name = "float" OrElse Name = "real" OrElse Name = "bit"
        End Get
    End Property

    ''' <summary>SQL Server's data type precedence: the higher wins in an expression of two types.</summary>
    Public ReadOnly Property Rank As Integer
        Get
            Dim order = {"binary", "varbinary", "char", "varchar", "nchar", "nvarchar", "uniqueidentifier", "image", "text", "ntext",
                         "bit", "tinyint", "smallint", "int", "bigint", "smallmoney", "money", "decimal", "numeric", "real", "float",
                         "time", "date", "smalldatetime", "datetime", "datetime2", "datetimeoffset"}
            Return Array.IndexOf(order, Name)
        End Get
    End Property

    Public Shared Function Higher(a As SqlType, b As SqlType) As SqlType
        If a Is Nothing Then Return b
        If b Is Nothing Then Return a
        Dim h = If(b.Rank > a.Rank, b, a)
        If a.IsString AndAlso b.IsString Then Return New SqlType(h.Name, If(a.Length < 0 OrElse b.Length < 0, -1, Math.Max(a.Length, b.Length)))
        Return h
    End Function

    ''' <summary>The type of a +, -, *, / or % of two numbers, with SQL Server's precision and scale rules for decimals.</summary>
    Public Shared Function Arithmetic(op As String, a As SqlType, b As SqlType) As SqlType
        Dim h = Higher(a, b)
        If Not (a.IsNumber AndAlso b.IsNumber) OrElse Not h.IsExact Then Return h
        If h.Name.EndsWith("money") AndAlso a.Name = b.Name AndAlso (op = "+" OrElse op = "-") Then Return h
        Dim ps = Function(t As SqlType) If(t.IsExact, {t.Precision, t.Scale}, {Choose(Array.IndexOf({"bit", "tinyint", "smallint", "int", "bigint"}, t.Name) + 1, 1, 3, 5, 10, 19), 0})
        Dim x = ps(a), y = ps(b)
        Dim p, s As Integer
        Select Case op
            Case "*" : p = x(0) + y(0) + 1 : s = x(1) + y(1)
            Case "/" : s = Math.Max(6, x(1) + y(0) + 1) : p = x(0) - x(1) + y(1) + s
            ' % takes the + and - rule here, whereas SQL Server gives a modulo the precision
            ' min(p1 - s1, p2 - s2) + max(s1, s2).
            Case Else : s = Math.Max(x(1), y(1)) : p = Math.Max(x(0) - x(1), y(0) - y(1)) + s + 1
        End Select
        If p > 38 Then s = Math.Max(Math.Min(s, 6), s - (p - 38)) : p = 38
        Return New SqlType("decimal", 0, p, s)
    End Function
End Class

''' <summary>A SQL Server error: the number, severity and message that go back to the client in an ERROR token.</summary>
Public Class SqlError
    Inherits Exception
    Public Number As Integer
    Public Severity As Byte
    Public State As Byte = 1
    Public Proc As String = ""
    Public LineNumber As Integer = 1

    Public Sub New(number As Integer, message As String, Optional severity As Byte = 16)
        MyBase.New(message)
        Me.Number = number : Me.Severity = severity
    End Sub
End Class

''' <summary>Conversions of values between SQL Server types, .NET and SQLite.</summary>
Public Module Conv
    Public ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Public ReadOnly BaseDate As New Date(1900, 1, 1)
    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"

    Public Function IsNull(v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    ''' <summary>The value as SQLite stores it: numbers, text (dates as 'yyyy-MM-dd HH:mm:ss.fff'), blobs or null.</summary>
    Public Function ToSqlite(v As Object) As Object
        If IsNull(v) Then Return DBNull.Value
        Select Case True
            Case TypeOf v Is Date : Return CDate(v).ToString(DateFormat, Inv)
            Case TypeOf v Is Boolean : Return If(CBool(v), 1L, 0L)
            Case TypeOf v Is Decimal
                Dim d = CDec(v)
                If d = Decimal.Truncate(d) AndAlso Math.Abs(d) < 9.2E+18D Then Return CLng(d)
                Return CDbl(d)
            Case TypeOf v Is Guid : Return v.ToString.ToUpperInvariant
            Case TypeOf v Is Integer, TypeOf v Is Short, TypeOf v Is Byte, TypeOf v Is Long : Return CLng(v)
            Case TypeOf v Is Single : Return CDbl(v)
            Case TypeOf v Is TimeSpan : Return CType(v, TimeSpan).ToString("hh\:mm\:ss\.fffffff", Inv)
        End Select
        Return v
    End Function

    ''' <summary>The SQL Server type a .NET value has when nothing else says: the fallback for computed columns.</summary>
    Public Function TypeOfValue(v As Object) As SqlType
        Select Case True
            Case IsNull(v) : Return Nothing
            Case TypeOf v Is Integer, TypeOf v Is Short, TypeOf v Is Byte : Return SqlType.Int
            Case TypeOf v Is Long : Return If(CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue, SqlType.Int, SqlType.BigInt)
            Case TypeOf v Is Boolean : Return SqlType.Bit
            Case TypeOf v Is Decimal : Return New SqlType("decimal", 0, 38, Math.Min(10, (Decimal.GetBits(CDec(v))(3) >> 16) And &HFF))
            Case TypeOf v Is Double, TypeOf v Is Single : Return SqlType.Float
            Case TypeOf v Is Date : Return SqlType.DateTime
            Case TypeOf v Is Byte() : Return SqlType.VarBinaryMax
            Case TypeOf v Is Guid : Return SqlType.UniqueIdentifier
        End Select
        Return SqlType.NVarChar
    End Function

    ''' <summary>Converts a value to the .NET value of a SQL Server type, as an assignment or CAST would.</summary>
    Public Function ToType(v As Object, t As SqlType, Optional style As Integer = -1) As Object
        If IsNull(v) Then Return DBNull.Value
        If t Is Nothing Then Return v
        Try
            Select Case t.Name
                Case "int" : Return CInt(ToWhole(v, t))
                Case "bigint" : Return CLng(ToWhole(v, t))
                Case "smallint" : Return CShort(ToWhole(v, t))
                Case "tinyint" : Return CByte(ToWhole(v, t))
                Case "bit"
                    If TypeOf v Is String Then
                        Dim s = CStr(v).Trim.ToLowerInvariant
                        If s = "true" Then Return True
                        If s = "false" Then Return False
                    End If
                    Return ToDecimal(v, t) <> 0
                Case "decimal", "numeric", "money", "smallmoney"
                    ' Only the scale is enforced, so 12345.6 into decimal(3,1) comes back as
                    ' 12345.6, whereas SQL Server raises an arithmetic overflow error.
                    Return Math.Round(ToDecimal(v, t), t.Scale, MidpointRounding.AwayFromZero)
                ' Empty text fails here with error 245, whereas SQL Server casts '' to float or
                ' real as 0.
                Case "float" : Return If(TypeOf v Is String, Double.Parse(CStr(v).Trim, NumberStyles.Float, Inv), Convert.ToDouble(v, Inv))
                Case "real" : Return If(TypeOf v Is String, Single.Parse(CStr(v).Trim, NumberStyles.Float, Inv), Convert.ToSingle(v, Inv))
                Case "datetime", "smalldatetime", "datetime2", "datetimeoffset"
                    Return ToDate(v, t)
                Case "date" : Return ToDate(v, t).Date
                Case "time"
                    Dim d = ToDate(v, t)
                    Return d.TimeOfDay
                Case "uniqueidentifier"
                    If TypeOf v Is Guid Then Return v
                    If TypeOf v Is Byte() Then Return New Guid(CType(v, Byte()))
                    Return New Guid(CStr(v).Trim)
                Case "binary", "varbinary", "image"
                    If TypeOf v Is Byte() Then Return v
                    If TypeOf v Is Guid Then Return CType(v, Guid).ToByteArray
                    If TypeOf v Is String Then Return Text.Encoding.Default.GetBytes(CStr(v))
                    If TypeOf v Is Integer Then Return BitConverter.GetBytes(CInt(v)).Reverse.ToArray
                    Return BitConverter.GetBytes(CLng(v)).Reverse.ToArray
                Case Else
                    Dim s = ToText(v, style)
                    ' Text over the length is always cut and char(n) is never padded, whereas SQL
                    ' Server pads char(n) with spaces and, on insert into a column, raises a
                    ' truncation error instead of cutting.
                    If t.Length > 0 AndAlso s.Length > t.Length Then s = s.Substring(0, t.Length)
                    Return s
            End Select
        Catch ex As SqlError
            Throw
        Catch ex As Exception
            Throw ConversionError(v, t)
        End Try
    End Function

    Private Function ConversionError(v As Object, t As SqlType) As SqlError
        If TypeOf v Is String Then
            If t.IsDate Then Return New SqlError(241, "Conversion failed when converting date and/or time from character string.")
            ' Every failed text gets 245 here, whereas SQL Server uses 8114 for decimal, numeric,
            ' float and real, and names nvarchar when the value was nvarchar.
            Return New SqlError(245, "Conversion failed when converting the varchar value '" & CStr(v) & "' to data type " & t.Name & ".")
        End If
        Return New SqlError(8114, "Error converting data type " & TypeOfValue(v).Name & " to " & t.Name & ".")
    End Function

    Private Function ToWhole(v As Object, t As SqlType) As Decimal
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim
            Dim l As Long
            If s = "" Then Return 0
            If Long.TryParse(s, NumberStyles.AllowLeadingSign, Inv, l) Then Return l
            Throw ConversionError(v, t)
        End If
        ' The day count is floored here, whereas SQL Server rounds a datetime to the nearest day,
        ' so an evening time casts to the next day's number.
        If TypeOf v Is Date Then Return CDec(Math.Floor((CDate(v) - BaseDate).TotalDays))
        Return Decimal.Truncate(ToDecimal(v, t))
    End Function

    Private Function ToDecimal(v As Object, t As SqlType) As Decimal
        Select Case True
            Case TypeOf v Is Boolean : Return If(CBool(v), 1D, 0D)
            Case TypeOf v Is String
                Dim d As Decimal
                Dim s = CStr(v).Trim
                If s = "" AndAlso Not t.IsExact Then Return 0
                If Decimal.TryParse(s, NumberStyles.Float, Inv, d) Then Return d
                Throw ConversionError(v, t)
            Case TypeOf v Is Double : Return CDec(CDbl(v))
            Case TypeOf v Is Date : Return CDec((CDate(v) - BaseDate).TotalDays)
        End Select
        Return Convert.ToDecimal(v, Inv)
    End Function

    ''' <summary>Reads a date as SQL Server does: text in the usual formats, or a number of days since 1900-01-01.</summary>
    Public Function ToDate(v As Object, Optional t As SqlType = Nothing) As Date
        If TypeOf v Is Date Then Return CDate(v)
        If TypeOf v Is DateTimeOffset Then Return CType(v, DateTimeOffset).DateTime
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim
            Dim d As Date
            Dim formats = {"yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyyMMdd",
                           "yyyyMMdd HH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss",
                           "MM/dd/yyyy", "MM/dd/yyyy HH:mm:ss", "M/d/yyyy", "M/d/yyyy h:mm:ss tt", "MMM d yyyy h:mmtt", "MMM  d yyyy h:mmtt",
                           "HH:mm:ss.FFFFFFF", "HH:mm:ss", "HH:mm"}
            If Date.TryParseExact(s, formats, Inv, DateTimeStyles.AllowWhiteSpaces, d) Then
                If s.Length <= 16 AndAlso s.Contains(":") AndAlso Not s.Contains("-") AndAlso Not s.Contains("/") Then d = BaseDate + d.TimeOfDay
                Return d
            End If
            If Date.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
            Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
        End If
        If TypeOf v Is Boolean OrElse TypeOf v Is Byte() Then Throw ConversionError(v, If(t, SqlType.DateTime))
        ' Numbers become days after 1900-01-01 for every date type here, whereas SQL Server allows
        ' that only for datetime and smalldatetime and refuses it for date, time, datetime2 and
        ' datetimeoffset.
        Return BaseDate.AddDays(Convert.ToDouble(v, Inv))
    End Function

    ''' <summary>The text of a value as CAST/CONVERT to a character type gives it (style as CONVERT's third argument).</summary>
    Public Function ToText(v As Object, Optional style As Integer = -1) As String
        Select Case True
            Case TypeOf v Is String : Return CStr(v)
            Case TypeOf v Is Date : Return DateText(CDate(v), style)
            Case TypeOf v Is Boolean : Return If(CBool(v), "1", "0")
            Case TypeOf v Is Double
                Dim d = CDbl(v)
                ' SQL Server's CAST keeps six significant digits (123.456789 gives '123.457',
                ' 1234567 gives '1.23457e+006'), whereas this keeps five decimals below a million
                ' and up to seven digits with a short exponent above.
                If style < 0 AndAlso Math.Abs(d) < 1000000.0 Then Return d.ToString("0.#####", Inv)
                Return d.ToString("0.######e+0", Inv)
            Case TypeOf v Is Single : Return CSng(v).ToString("0.#####", Inv)
            Case TypeOf v Is Byte() : Return Text.Encoding.Default.GetString(CType(v, Byte()))
            Case TypeOf v Is Guid : Return v.ToString.ToUpperInvariant
            Case TypeOf v Is IFormattable : Return CType(v, IFormattable).ToString(Nothing, Inv)
        End Select
        Return v.ToString
    End Function

    ''' <summary>CONVERT's date styles; -1 (CAST) and 0/100 give SQL Server's "Jan  2 2024 10:11AM".</summary>
    Public Function DateText(d As Date, style As Integer) As String
        Select Case style
            Case 1 : Return d.ToString("MM/dd/yy", Inv)
            Case 101 : Return d.ToString("MM/dd/yyyy", Inv)
            Case 3 : Return d.ToString("dd/MM/yy", Inv)
            Case 103 : Return d.ToString("dd/MM/yyyy", Inv)
            Case 4 : Return d.ToString("dd.MM.yy", Inv)
            Case 104 : Return d.ToString("dd.MM.yyyy", Inv)
            Case 5 : Return d.ToString("dd-MM-yy", Inv)
            Case 105 : Return d.ToString("dd-MM-yyyy", Inv)
            Case 106 : Return d.ToString("dd MMM yyyy", Inv)
            Case 108, 8, 24 : Return d.ToString("HH:mm:ss", Inv)
            Case 110 : Return d.ToString("MM-dd-yyyy", Inv)
            Case 111 : Return d.ToString("yyyy/MM/dd", Inv)
            Case 112 : Return d.ToString("yyyyMMdd", Inv)
            Case 120, 20 : Return d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
            Case 121, 21, 25 : Return d.ToString(DateFormat, Inv)
            Case 126, 127 : Return d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv)
            Case 23 : Return d.ToString("yyyy-MM-dd", Inv)
            ' Any other style gets the default layout here, whereas SQL Server rejects a style it
            ' doesn't know with an error.
            Case Else
                Dim s = d.ToString("MMM ", Inv) & d.Day.ToString.PadLeft(2) & d.ToString(" yyyy ", Inv) &
                        d.ToString("h:mmtt", Inv).PadLeft(7)
                Return s
        End Select
    End Function
End Module
