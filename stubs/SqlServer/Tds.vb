' Stand-in for SQL Server (which can't be had): the TDS protocol (7.x) as Mono's System.Data.SqlClient
' speaks it: PRELOGIN (no encryption), LOGIN7, SQL batches, RPC, transaction manager requests and
' attention; answered with LOGINACK, ENVCHANGE, COLMETADATA, ROW, DONE*, RETURNSTATUS, RETURNVALUE, ERROR.
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text

''' <summary>The TDS type of a parameter or column: the TYPE_INFO of the protocol.</summary>
Public Class TypeInfo
    Public TdsType As Byte
    Public MaxLen As Integer
    Public Precision As Byte
    Public Scale As Byte
    ''' <summary>
    ''' Every string column and string return value goes out with this one collation, whereas SQL
    ''' Server sends the collation that each column or parameter really has.
    ''' </summary>
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}  ' SQL_Latin1_General_CP1_CI_AS

    Public ReadOnly Property IsPlp As Boolean
        Get
            Return MaxLen = &HFFFF AndAlso (TdsType = &HE7 OrElse TdsType = &HA7 OrElse TdsType = &HA5 OrElse TdsType = &HEF OrElse TdsType = &HAF OrElse TdsType = &HAD)
        End Get
    End Property

    ''' <summary>The SQL Server type that a parameter of this TDS type declares.</summary>
    Public Function SqlType() As SqlType
        Select Case TdsType
            Case &H26 : Return New SqlType(Choose(If(MaxLen = 8, 4, If(MaxLen = 4, 3, MaxLen)), "tinyint", "smallint", "int", "bigint"))
            Case &H68 : Return SqlType.Bit
            Case &H6A, &H6C : Return New SqlType(If(TdsType = &H6A, "decimal", "numeric"), 0, Precision, Scale)
            Case &H6E : Return New SqlType(If(MaxLen = 4, "smallmoney", "money"))
            Case &H6D : Return New SqlType(If(MaxLen = 4, "real", "float"))
            Case &H6F : Return New SqlType(If(MaxLen = 4, "smalldatetime", "datetime"))
            Case &H28 : Return New SqlType("date")
            Case &H29 : Return New SqlType("time", 0, 0, Scale)
            Case &H2A : Return New SqlType("datetime2", 0, 0, Scale)
            Case &H2B : Return New SqlType("datetimeoffset", 0, 0, Scale)
            Case &H24 : Return SqlType.UniqueIdentifier
            Case &HE7, &HEF : Return New SqlType(If(TdsType = &HE7, "nvarchar", "nchar"), If(IsPlp, -1, MaxLen \ 2))
            Case &HA7, &HAF : Return New SqlType(If(TdsType = &HA7, "varchar", "char"), If(IsPlp, -1, MaxLen))
            Case &HA5, &HAD : Return New SqlType(If(TdsType = &HA5, "varbinary", "binary"), If(IsPlp, -1, MaxLen))
            Case &H63 : Return New SqlType("ntext")
            Case &H23 : Return New SqlType("text")
            Case &H22 : Return New SqlType("image")
        End Select
        Return SqlType.NVarCharMax
    End Function

    ''' <summary>The TDS type that carries a column of a SQL Server type; long values need the max (PLP) form.</summary>
    Public Shared Function ForType(t As SqlType, longValues As Boolean) As TypeInfo
        Dim i As New TypeInfo
        Select Case t.Name
            Case "tinyint" : i.TdsType = &H26 : i.MaxLen = 1
            Case "smallint" : i.TdsType = &H26 : i.MaxLen = 2
            Case "int" : i.TdsType = &H26 : i.MaxLen = 4
            Case "bigint" : i.TdsType = &H26 : i.MaxLen = 8
            Case "bit" : i.TdsType = &H68 : i.MaxLen = 1
            ' MaxLen is always 17 here, whatever the precision. SQL Server sends 5, 9, 13 or 17
            ' bytes according to the precision.
            Case "decimal", "numeric" : i.TdsType = &H6A : i.MaxLen = 17 : i.Precision = CByte(Math.Min(38, Math.Max(1, t.Precision))) : i.Scale = CByte(Math.Min(t.Scale, i.Precision))
            Case "money" : i.TdsType = &H6E : i.MaxLen = 8
            Case "smallmoney" : i.TdsType = &H6E : i.MaxLen = 4
            Case "float" : i.TdsType = &H6D : i.MaxLen = 8
            Case "real" : i.TdsType = &H6D : i.MaxLen = 4
            ' All five date and time types go out as the 8-byte datetime (0x6F), so clients read
            ' them as datetime. SQL Server sends date, datetime2 and datetimeoffset as their own
            ' types to TDS 7.3+ clients, and smalldatetime in the 4-byte form.
            Case "datetime", "smalldatetime", "date", "datetime2", "datetimeoffset" : i.TdsType = &H6F : i.MaxLen = 8
            ' Time columns always carry scale 7 here. SQL Server sends the column's declared
            ' scale.
            Case "time" : i.TdsType = &H29 : i.Scale = 7
            Case "uniqueidentifier" : i.TdsType = &H24 : i.MaxLen = 16
            ' Binary and varbinary both go out as varbinary of 8000 or max, not with the declared
            ' length that SQL Server sends.
            Case "binary", "varbinary", "image" : i.TdsType = &HA5 : i.MaxLen = If(longValues OrElse t.Length < 0 OrElse t.Name = "image", &HFFFF, 8000)
            ' Every remaining type, char, varchar and nchar included, goes out as nvarchar with a
            ' byte length of 8000 or max. SQL Server keeps char, varchar and nchar as their own
            ' types with the declared length.
            Case Else : i.TdsType = &HE7 : i.MaxLen = If(longValues OrElse t.Length < 0 OrElse t.Name.EndsWith("text"), &HFFFF, 8000)
        End Select
        Return i
    End Function
End Class

''' <summary>A parameter of an RPC request: its name, type, value and whether it is OUTPUT.</summary>
Public Class RpcParam
    Public Name As String
    Public Info As TypeInfo
    Public Value As Object
    Public IsOutput As Boolean
End Class

''' <summary>A column of a result set: its name and SQL Server type.</summary>
Public Class ResultColumn
    Public Name As String
    Public Type As SqlType
    Public Sub New(name As String, type As SqlType)
        Me.Name = name : Me.Type = type
    End Sub
End Class

''' <summary>Reads the body of a TDS message.</summary>
Public Class TdsReader
    Public Data As Byte()
    Public Pos As Integer
    Public Shared ReadOnly Ansi As Encoding = GetAnsi()

    Private Shared Function GetAnsi() As Encoding
        Try
            Return Encoding.GetEncoding(1252)
        Catch ex As Exception
            Return Encoding.GetEncoding(28591)
        End Try
    End Function

    Public Sub New(data As Byte())
        Me.Data = data
    End Sub
    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= Data.Length
        End Get
    End Property
    Public Function U8() As Byte
        Pos += 1 : Return Data(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(Data, Pos - 2)
    End Function
    Public Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(Data, Pos - 4)
    End Function
    Public Function U32() As UInteger
        Pos += 4 : Return BitConverter.ToUInt32(Data, Pos - 4)
    End Function
    Public Function I64() As Long
        Pos += 8 : Return BitConverter.ToInt64(Data, Pos - 8)
    End Function
    Public Function Bytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(Data, Pos, b, 0, n) : Pos += n
        Return b
    End Function
    Public Function Unicode(chars As Integer) As String
        Dim s = Encoding.Unicode.GetString(Data, Pos, chars * 2)
        Pos += chars * 2
        Return s
    End Function
    Public Function BVarChar() As String
        Return Unicode(U8())
    End Function

    ''' <summary>Skips the ALL_HEADERS that TDS 7.2+ puts before a batch, RPC or transaction request.</summary>
    Public Sub SkipAllHeaders()
        Dim total = BitConverter.ToInt32(Data, Pos)
        If total >= 4 AndAlso total <= Data.Length - Pos AndAlso total < 1024 Then Pos += total
    End Sub

    Public Function ReadTypeInfo() As TypeInfo
        Dim i As New TypeInfo With {.TdsType = U8()}
        Select Case i.TdsType
            ' Fixed-length types become their nullable forms.
            Case &H30 : i.TdsType = &H26 : i.MaxLen = 1
            Case &H34 : i.TdsType = &H26 : i.MaxLen = 2
            Case &H38 : i.TdsType = &H26 : i.MaxLen = 4
            Case &H7F : i.TdsType = &H26 : i.MaxLen = 8
            Case &H32 : i.TdsType = &H68 : i.MaxLen = 1
            Case &H3B : i.TdsType = &H6D : i.MaxLen = 4
            Case &H3E : i.TdsType = &H6D : i.MaxLen = 8
            Case &H7A : i.TdsType = &H6E : i.MaxLen = 4
            Case &H3C : i.TdsType = &H6E : i.MaxLen = 8
            Case &H3A : i.TdsType = &H6F : i.MaxLen = 4
            Case &H3D : i.TdsType = &H6F : i.MaxLen = 8
            Case &H1F : i.TdsType = &H26 : i.MaxLen = 4
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 : i.MaxLen = U8()
            Case &H6A, &H6C, &H37, &H3F
                i.MaxLen = U8() : i.Precision = U8() : i.Scale = U8()
                If i.TdsType = &H37 Then i.TdsType = &H6A
                If i.TdsType = &H3F Then i.TdsType = &H6C
            Case &H28
            Case &H29, &H2A, &H2B : i.Scale = U8()
            Case &HA5, &HAD : i.MaxLen = U16()
            Case &HA7, &HAF, &HE7, &HEF : i.MaxLen = U16() : Pos += 5
            Case &H22 : i.MaxLen = I32()
            Case &H23, &H63 : i.MaxLen = I32() : Pos += 5
            Case &HF1 : If U8() <> 0 Then BVarChar() : BVarChar() : Unicode(U16())
                i.TdsType = &HE7 : i.MaxLen = &HFFFF
            Case Else
                Throw New SqlError(8009, "The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. Parameter type 0x" & i.TdsType.ToString("X2") & " is unknown.")
        End Select
        Return i
    End Function

    Private Function Plp() As Byte()
        Dim total = I64()
        If total = -1 Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = I32()
            If n = 0 Then Exit Do
            ms.Write(Data, Pos, n) : Pos += n
        Loop
        Return ms.ToArray
    End Function

    ''' <summary>Reads a value of the given TDS type as the .NET value (DBNull for null).</summary>
    Public Function ReadValue(i As TypeInfo) As Object
        Dim b As Byte()
        Select Case i.TdsType
            Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF
                If i.IsPlp Then
                    b = Plp()
                Else
                    Dim n = U16()
                    b = If(n = &HFFFF, Nothing, Bytes(n))
                End If
                If b Is Nothing Then Return DBNull.Value
                If i.TdsType = &HE7 OrElse i.TdsType = &HEF Then Return Encoding.Unicode.GetString(b)
                If i.TdsType = &HA7 OrElse i.TdsType = &HAF Then Return Ansi.GetString(b)
                Return b
            Case &H22, &H23, &H63
                Dim n = I32()
                If n = -1 Then Return DBNull.Value
                b = Bytes(n)
                If i.TdsType = &H63 Then Return Encoding.Unicode.GetString(b)
                If i.TdsType = &H23 Then Return Ansi.GetString(b)
                Return b
        End Select
        Dim len As Integer = U8()
        If len = 0 Then Return DBNull.Value
        Select Case i.TdsType
            Case &H26
                Select Case len
                    Case 1 : Return CByte(U8())
                    Case 2 : Return CShort(BitConverter.ToInt16(Bytes(2), 0))
                    Case 4 : Return I32()
                    Case Else : Return I64()
                End Select
            Case &H68 : Return U8() <> 0
            Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(Bytes(4), 0)), BitConverter.ToDouble(Bytes(8), 0))
            Case &H6E
                If len = 4 Then Return CDec(I32()) / 10000D
                Dim hi As Long = I32(), lo As Long = U32()
                Return CDec((hi << 32) Or lo) / 10000D
            Case &H6A, &H6C
                Dim positive = U8() = 1
                Dim mag = Bytes(len - 1)
                Dim v As Decimal = CType(New BigInteger(mag.Concat({CByte(0)}).ToArray), Decimal)
                v = v / CDec(Math.Pow(10, i.Scale))
                Return If(positive, v, -v)
            Case &H6F
                If len = 4 Then
                    Dim days = U16(), mins = U16()
                    Return BaseDate.AddDays(days).AddMinutes(mins)
                End If
                Dim d = I32()
                Dim t = U32()
                Return BaseDate.AddDays(d).AddMilliseconds(Math.Round(t * 10.0 / 3.0))
            Case &H24 : Return New Guid(Bytes(16))
            Case &H28 : Return ReadDate()
            Case &H29 : Return New Date(1, 1, 1) + ReadTime(len, i.Scale)
            Case &H2A
                Dim t = ReadTime(len - 3, i.Scale)
                Return ReadDate() + t
            Case &H2B
                Dim t = ReadTime(len - 5, i.Scale)
                Dim d = ReadDate() + t
                Dim offset = CShort(U16())
                Return d.AddMinutes(offset)
        End Select
        Pos += len
        Return DBNull.Value
    End Function

    Private Function ReadDate() As Date
        Dim b = Bytes(3)
        Return New Date(1, 1, 1).AddDays(CInt(b(0)) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16))
    End Function

    Private Function ReadTime(len As Integer, scale As Integer) As TimeSpan
        Dim b = Bytes(len)
        Dim v As Long = 0
        For k = len - 1 To 0 Step -1
            v = (v << 8) Or b(k)
        Next
        Return TimeSpan.FromTicks(CLng(v * Math.Pow(10, 7 - scale)))
    End Function
End Class

''' <summary>
''' Writes the tokens of one response and sends them in packets of the negotiated size. DONE tokens are
''' held back one step, so that the last one of a batch goes out without the "more" bit.
''' </summary>
Public Class TdsWriter
    Private ReadOnly Stream As Stream
    Public PacketSize As Integer = 4096
    Private Buf As New MemoryStream
    Private PendingDone As Byte() = Nothing
    Public InProc As Boolean
    Public HadError As Boolean
    Public RowCount As Long

    Public Sub New(stream As Stream)
        Me.Stream = stream
    End Sub

#Region "Primitives"
    Private Sub B(v As Integer)
        Buf.WriteByte(CByte(v And &HFF))
    End Sub
    Private Sub U16(v As Integer)
        B(v) : B(v >> 8)
    End Sub
    Private Sub I32(v As Integer)
        Buf.Write(BitConverter.GetBytes(v), 0, 4)
    End Sub
    Private Sub I64(v As Long)
        Buf.Write(BitConverter.GetBytes(v), 0, 8)
    End Sub
    Private Sub Raw(b As Byte())
        Buf.Write(b, 0, b.Length)
    End Sub
    Private Sub BVarChar(s As String)
        B(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub
    Private Sub UsVarChar(s As String)
        U16(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>Writes a token whose body is built by the action, with its 2-byte length in front.</summary>
    Private Sub LengthToken(token As Byte, body As Action)
        FlushDone(True)
        B(token)
        Dim at = Buf.Position
        U16(0)
        body()
        Dim len = CInt(Buf.Position - at - 2)
        Dim keep = Buf.Position
        Buf.Position = at : U16(len) : Buf.Position = keep
    End Sub
#End Region

#Region "Tokens"
    Public Sub LoginAck(tdsVersion As UInteger, database As String, packetSize As Integer)
        EnvChange(1, database, "master")
        EnvChange(2, "us_english", "")
        LengthToken(&HE3, Sub()
                              B(7) : B(5) : Raw(TypeInfo.Collation) : B(0)
                          End Sub)
        EnvChange(4, packetSize.ToString, "4096")
        LengthToken(&HAD, Sub()
                              B(1)
                              B(CInt(tdsVersion >> 24)) : B(CInt(tdsVersion >> 16)) : B(CInt(tdsVersion >> 8)) : B(CInt(tdsVersion))
                              BVarChar("Microsoft SQL Server")
                              ' LOGINACK always reports version 11.0 with a fixed program name,
                              ' unlike SQL Server, which reports its own version.
                              B(11) : B(0) : B(0) : B(0)
                          End Sub)
        Done(&HFD, 0, 0, 0)
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        LengthToken(&HE3, Sub()
                              B(type) : BVarChar(newValue) : BVarChar(oldValue)
                          End Sub)
    End Sub

    ''' <summary>ENVCHANGE for a transaction: 8 begin, 9 commit, 10 rollback, with the transaction's descriptor.</summary>
    Public Sub TranChange(type As Integer, id As Long)
        LengthToken(&HE3, Sub()
                              B(type)
                              If type = 8 Then
                                  B(8) : I64(id) : B(0)
                              Else
                                  B(0) : B(8) : I64(id)
                              End If
                          End Sub)
    End Sub

    Public Sub ErrorToken(e As SqlError)
        HadError = True
        Message(&HAA, e.Number, e.State, e.Severity, e.Message, e.Proc, e.LineNumber)
    End Sub

    Private Sub Message(token As Byte, number As Integer, state As Byte, severity As Byte, text As String, proc As String, line As Integer)
        LengthToken(token, Sub()
                               I32(number) : B(state) : B(severity)
                               ' Every ERROR token carries a fixed server name, where SQL Server
                               ' sends its own name.
                               UsVarChar(text) : BVarChar("STANDIN") : BVarChar(If(proc, "")) : I32(line)
                           End Sub)
    End Sub

    Public Sub ReturnStatus(v As Integer)
        FlushDone(True)
        B(&H79) : I32(v)
    End Sub

    Public Sub ReturnValue(ordinal As Integer, name As String, info As TypeInfo, value As Object)
        FlushDone(True)
        B(&HAC) : U16(ordinal) : BVarChar(name) : B(1) : I32(0) : U16(0)
        WriteTypeInfo(info)
        WriteValue(info, value)
    End Sub

    ''' <summary>Writes a result set: COLMETADATA, then a ROW per row.</summary>
    Public Sub ResultSet(cols As List(Of ResultColumn), rows As List(Of Object()))
        FlushDone(True)
        Dim infos As New List(Of TypeInfo)
        For c = 0 To cols.Count - 1
            ' Here the values in this result decide whether a string or binary column takes the
            ' max (PLP) form: one value over 4000 characters or 8000 bytes switches the column.
            ' SQL Server decides by the declared type alone.
            Dim longValues = False
            If cols(c).Type.IsString OrElse cols(c).Type.IsBinary Then
                Dim limit = If(cols(c).Type.IsBinary, 8000, 4000)
                For Each r In rows
                    Dim v = r(c)
                    If (TypeOf v Is String AndAlso CStr(v).Length > limit) OrElse (TypeOf v Is Byte() AndAlso CType(v, Byte()).Length > limit) Then longValues = True : Exit For
                Next
            End If
            infos.Add(TypeInfo.ForType(cols(c).Type, longValues))
        Next
        B(&H81) : U16(cols.Count)
        For c = 0 To cols.Count - 1
            ' Every column goes out with user type 0 and flags 1 (nullable only). SQL Server sets
            ' the flags from each column's nullability, identity and updatability.
            I32(0) : U16(1)
            WriteTypeInfo(infos(c))
            BVarChar(cols(c).Name)
        Next
        For Each r In rows
            B(&HD1)
            For c = 0 To cols.Count - 1
                WriteValue(infos(c), r(c))
            Next
        Next
    End Sub

    Private Sub WriteTypeInfo(i As TypeInfo)
        B(i.TdsType)
        Select Case i.TdsType
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 : B(i.MaxLen)
            Case &H6A, &H6C : B(i.MaxLen) : B(i.Precision) : B(i.Scale)
            Case &H29, &H2A, &H2B : B(i.Scale)
            Case &HA5, &HAD : U16(i.MaxLen)
            Case &HA7, &HAF, &HE7, &HEF : U16(i.MaxLen) : Raw(TypeInfo.Collation)
        End Select
    End Sub

    Private Sub WriteValue(i As TypeInfo, v As Object)
        Dim isNull = Conv.IsNull(v)
        Select Case i.TdsType
            Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF
                Dim data As Byte() = Nothing
                If Not isNull Then
                    Select Case i.TdsType
                        Case &HE7, &HEF : data = Encoding.Unicode.GetBytes(ToText(v))
                        Case &HA7, &HAF : data = TdsReader.Ansi.GetBytes(ToText(v))
                        Case Else : data = CType(ToType(v, New SqlType("varbinary", -1)), Byte())
                    End Select
                End If
                If i.IsPlp Then
                    If isNull Then
                        I64(-1)
                    Else
                        I64(data.Length)
                        If data.Length > 0 Then I32(data.Length) : Raw(data)
                        I32(0)
                    End If
                ElseIf isNull Then
                    U16(&HFFFF)
                Else
                    If data.Length > i.MaxLen Then ReDim Preserve data(i.MaxLen - 1)
                    U16(data.Length) : Raw(data)
                End If
                Return
        End Select
        If isNull Then B(0) : Return
        Dim t = i.SqlType
        v = ToType(v, t)
        Select Case i.TdsType
            Case &H26
                B(i.MaxLen)
                Select Case i.MaxLen
                    Case 1 : B(CByte(v))
                    Case 2 : U16(CShort(v))
                    Case 4 : I32(CInt(v))
                    Case Else : I64(CLng(v))
                End Select
            Case &H68 : B(1) : B(If(CBool(v), 1, 0))
            Case &H6D
                B(i.MaxLen)
                If i.MaxLen = 4 Then Raw(BitConverter.GetBytes(CSng(v))) Else Raw(BitConverter.GetBytes(CDbl(v)))
            Case &H6E
                Dim m = CLng(Math.Round(CDec(v) * 10000D))
                B(i.MaxLen)
                If i.MaxLen = 4 Then
                    I32(CInt(m))
                Else
                    I32(CInt(m >> 32)) : I32(CInt(m And &HFFFFFFFFL))
                End If
            Case &H6A, &H6C
                Dim d = Math.Round(CDec(v), i.Scale)
                Dim digits = Math.Abs(d).ToString("F" & i.Scale, Inv).Replace(".", "")
                Dim mag = BigInteger.Parse(digits).ToByteArray
                Dim bytes(15) As Byte
                Array.Copy(mag, bytes, Math.Min(16, mag.Length))
                B(17) : B(If(d < 0, 0, 1)) : Raw(bytes)
            Case &H6F
                Dim d = CDate(v)
                If i.MaxLen = 4 Then
                    B(4) : U16((d.Date - BaseDate).Days) : U16(CInt(d.TimeOfDay.TotalMinutes))
                Else
                    Dim ticks = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                    Dim days = (d.Date - BaseDate).Days
                    If ticks >= 25920000 Then ticks -= 25920000 : days += 1
                    B(8) : I32(days) : I32(CInt(ticks))
                End If
            Case &H24 : B(16) : Raw(CType(v, Guid).ToByteArray)
            Case &H28 : B(3) : WriteDate(CDate(v))
            Case &H29
                B(5) : WriteTime(CType(v, TimeSpan).Ticks)
            Case &H2A
                B(8) : WriteTime(CDate(v).TimeOfDay.Ticks) : WriteDate(CDate(v))
            Case &H2B
                B(10) : WriteTime(CDate(v).TimeOfDay.Ticks) : WriteDate(CDate(v)) : U16(0)
        End Select
    End Sub

    Private Sub WriteDate(d As Date)
        Dim days = (d.Date - New Date(1, 1, 1)).Days
        B(days) : B(days >> 8) : B(days >> 16)
    End Sub
    Private Sub WriteTime(ticks As Long)
        For k = 0 To 4
            B(CInt((ticks >> (8 * k)) And &HFF))
        Next
    End Sub

    ''' <summary>The DONE of a statement: SELECT 0xC1, INSERT 0xC3, DELETE 0xC4, UPDATE 0xC5; count -1 when none.</summary>
    Public Sub StatementDone(curCmd As Integer, count As Long)
        FlushDone(True)
        If count >= 0 Then RowCount = count
        PendingDone = MakeDone(If(InProc, CByte(&HFF), CByte(&HFD)), If(count >= 0, &H10, 0), curCmd, Math.Max(0, count))
    End Sub

    Private Function MakeDone(token As Byte, status As Integer, curCmd As Integer, count As Long) As Byte()
        Dim b(12) As Byte
        b(0) = token
        BitConverter.GetBytes(CUShort(status)).CopyTo(b, 1)
        BitConverter.GetBytes(CUShort(curCmd)).CopyTo(b, 3)
        BitConverter.GetBytes(count).CopyTo(b, 5)
        Return b
    End Function

    Private Sub FlushDone(more As Boolean)
        If PendingDone Is Nothing Then Return
        Dim d = PendingDone
        PendingDone = Nothing
        If more Then d(1) = d(1) Or CByte(1)
        Raw(d)
    End Sub

    Private Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
        FlushDone(True)
        Raw(MakeDone(token, status, curCmd, count))
    End Sub

    ''' <summary>Ends a SQL batch: the last DONE goes out without "more" (and with "error" after an error).</summary>
    Public Sub FinishBatch()
        If PendingDone Is Nothing Then
            Done(&HFD, If(HadError, 2, 0), 0, 0)
        Else
            If HadError Then PendingDone(1) = PendingDone(1) Or CByte(2)
            FlushDone(False)
        End If
        Send()
    End Sub

    ''' <summary>Ends an RPC: after its DONEINPROCs, RETURNSTATUS and RETURNVALUEs, a DONEPROC ("more" when another RPC follows).</summary>
    Public Sub EndRpc(more As Boolean)
        FlushDone(True)
        Raw(MakeDone(&HFE, If(HadError, 2, 0) Or If(more, 1, 0), &HE0, 0))
        HadError = False
    End Sub

    Public Sub Attention()
        Done(&HFD, &H20, 0, 0)
        Send()
    End Sub

    ''' <summary>Sends what was written as a message of the given packet type.</summary>
    Public Sub Send(Optional packetType As Byte = 4)
        Dim data = Buf.ToArray
        Buf = New MemoryStream
        HadError = False
        Dim max = PacketSize - 8
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(max, data.Length - pos)
            Dim last = pos + n >= data.Length
            ' The SPID field of every packet header is 0, where SQL Server puts the session's
            ' SPID.
            Dim h = {packetType, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), CByte(0), CByte(0), CByte(id And &HFF), CByte(0)}
            Stream.Write(h, 0, 8)
            Stream.Write(data, pos, n)
            pos += n : id += 1
            If last Then Exit Do
        Loop
        Stream.Flush()
    End Sub

    ''' <summary>Writes raw bytes (the PRELOGIN answer).</summary>
    Public Sub Bytes(b As Byte())
        Raw(b)
    End Sub
#End Region
End Class

''' <summary>One client connection: reads its requests and hands them to an engine session.</summary>
Public Class TdsConnection
    Private ReadOnly Client As TcpClient
    Private ReadOnly Stream As NetworkStream
    Private ReadOnly W As TdsWriter
    Private Session As Session

    Public Sub New(client As TcpClient)
        Me.Client = client
        client.NoDelay = True
        Stream = client.GetStream
        W = New TdsWriter(Stream)
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte, status As Byte
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                If (status And &H18) <> 0 AndAlso Session IsNot Nothing Then Session.Reset(W)
                Dim r As New TdsReader(msg)
                Select Case type
                    Case 18 : PreLogin()
                    Case 16 : Login(r)
                    Case 1
                        r.SkipAllHeaders()
                        W.InProc = False
                        Dim sql = r.Unicode((msg.Length - r.Pos) \ 2)
                        Session.RunBatch(sql, W)
                        W.FinishBatch()
                    Case 3 : Rpc(r)
                    Case 14 : TransactionRequest(r)
                    Case 6 : W.Attention()
                    Case Else
                        ' The connection stays open after this severity-20 error. SQL Server ends
                        ' a connection after an error of severity 20 or more.
                        W.ErrorToken(New SqlError(4014, "A fatal error occurred while reading the input stream from the network.", 20))
                        W.FinishBatch()
                End Select
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString)
        Finally
            If Session IsNot Nothing Then Session.Close()
            Client.Close()
        End Try
    End Sub

    ''' <summary>Reads one message: the packets up to the one with the end-of-message bit.</summary>
    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream
        Dim first = True
        Do
            Dim h = ReadExactly(8)
            If h Is Nothing Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim len = (CInt(h(2)) << 8) Or h(3)
            Dim body = ReadExactly(len - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Exit Do
        Loop
        Return ms.ToArray
    End Function

    Private Function ReadExactly(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim got = 0
        While got < n
            Dim k = Stream.Read(b, got, n - got)
            If k <= 0 Then Return Nothing
            got += k
        End While
        Return b
    End Function

    ''' <summary>Answers PRELOGIN: version 11.0, encryption not supported, no MARS.</summary>
    Private Sub PreLogin()
        ' Encryption is always answered as not supported, so no TLS handshake follows and LOGIN7
        ' arrives in clear. SQL Server, which can encrypt, answers with its own setting and
        ' encrypts at least the login.
        Dim opts = {({0, 6}), ({1, 1}), ({2, 1}), ({3, 0}), ({4, 1})}
        Dim data = {({11, 0, 0, 0, 0, 0}), ({2}), ({0}), ({}), ({0})}
        Dim offset = opts.Length * 5 + 1
        Dim ms As New MemoryStream
        For k = 0 To opts.Length - 1
            ms.WriteByte(CByte(opts(k)(0)))
            ms.WriteByte(CByte(offset >> 8)) : ms.WriteByte(CByte(offset And &HFF))
            ms.WriteByte(0) : ms.WriteByte(CByte(opts(k)(1)))
            offset += opts(k)(1)
        Next
        ms.WriteByte(&HFF)
        For Each d In data
            For Each x In d : ms.WriteByte(CByte(x)) : Next
        Next
        W.Bytes(ms.ToArray)
        W.Send()
    End Sub

    ''' <summary>LOGIN7: a login and password of the settings; the database named in it is opened (one the scripts made).</summary>
    Private Sub Login(r As TdsReader)
        r.Pos = 4
        Dim tdsVersion = r.U32()
        Dim packetSize = r.I32()
        Dim Str = Function(at As Integer) As String
                      Dim off = BitConverter.ToUInt16(r.Data, at), len = BitConverter.ToUInt16(r.Data, at + 2)
                      Return Encoding.Unicode.GetString(r.Data, off, len * 2)
                  End Function
        Dim user = Str(40)
        ' The password comes with each byte XORed with A5 and its halves swapped.
        Dim password = Encoding.Unicode.GetString(r.Data.Skip(BitConverter.ToUInt16(r.Data, 44)).Take(BitConverter.ToUInt16(r.Data, 46) * 2).
                                                  Select(Function(b) CByte((((b Xor &HA5) >> 4) Or ((b Xor &HA5) << 4)) And &HFF)).ToArray)
        Dim database = Str(68)
        If database = "" Then database = "master"
        If packetSize < 512 OrElse packetSize > 32767 Then packetSize = 4096
        ' A version outside 7.2 to 7.4 is answered as 7.4, so a 7.0 or 7.1 client is told 7.4. SQL
        ' Server answers with the highest version that both sides support.
        If tdsVersion < &H72000000UI OrElse tdsVersion > &H74000004UI Then tdsVersion = &H74000004UI
        W.PacketSize = packetSize
        Try
            ' Every listed login takes the same password, and only the SQL Server authentication
            ' name and password of LOGIN7 are read, with no integrated authentication. SQL Server
            ' checks each login's own password.
            If Not Program.Logins.Contains(user, StringComparer.OrdinalIgnoreCase) OrElse password <> Program.Password Then Throw New SqlError(18456, "Login failed for user '" & user & "'.", 14)
            Session = New Session(database)
            W.LoginAck(tdsVersion, database, packetSize)
        Catch ex As SqlError
            W.ErrorToken(ex)
            W.FinishBatch()
            Return
        End Try
        W.Send()
    End Sub

    ''' <summary>RPC: sp_executesql (ProcID 10 or by name) or a stored procedure by name, with its parameters.</summary>
    Private Sub Rpc(r As TdsReader)
        r.SkipAllHeaders()
        Do
            Dim nameLen = r.U16()
            Dim name As String
            If nameLen = &HFFFF Then
                Dim id = r.U16()
                ' Of the special ProcIDs only 10 gets a name, and the others become "sp_" and the
                ' number. SQL Server maps each ProcID to its procedure, such as 11 to sp_prepare
                ' and 13 to sp_prepexec.
                name = If(id = 10, "sp_executesql", "sp_" & id)
            Else
                name = r.Unicode(nameLen)
            End If
            ' The RPC option flags (with recompile, no metadata) are read and dropped. SQL Server
            ' acts on them.
            r.U16()
            Dim ps As New List(Of RpcParam)
            Dim bad As SqlError = Nothing
            Try
                While Not r.AtEnd
                    If r.Data(r.Pos) = &H80 OrElse r.Data(r.Pos) = &HFF Then Exit While
                    Dim p As New RpcParam With {.Name = r.BVarChar()}
                    ' Only the by-reference (output) bit of the status byte is kept. The
                    ' default-value bit is ignored, whereas SQL Server then uses the parameter's
                    ' default.
                    p.IsOutput = (r.U8() And 1) <> 0
                    p.Info = r.ReadTypeInfo()
                    p.Value = r.ReadValue(p.Info)
                    ps.Add(p)
                End While
            Catch ex As SqlError
                bad = ex
            End Try
            W.InProc = True
            If bad Is Nothing Then Session.RunRpc(name, ps, W) Else W.ErrorToken(bad)
            ' Several RPCs in one request (a batch of commands) are parted by 0x80 or 0xFF.
            Dim more = bad Is Nothing AndAlso Not r.AtEnd
            If more Then r.Pos += 1
            W.EndRpc(more)
            If Not more Then Exit Do
        Loop
        W.Send()
    End Sub

    ''' <summary>Transaction manager request: 5 begin, 7 commit, 8 rollback (SqlConnection.BeginTransaction and SqlTransaction).</summary>
    Private Sub TransactionRequest(r As TdsReader)
        r.SkipAllHeaders()
        Dim kind = r.U16()
        W.InProc = False
        Try
            Select Case kind
                ' The fields after the request type are never read: the isolation level and name
                ' for begin, and the name and the begin-another flag for commit and rollback. SQL
                ' Server acts on them.
                Case 5 : Session.BeginTran(W)
                Case 7 : Session.CommitTran(W)
                Case 8 : Session.RollbackTran(W)
                ' Request 9 (save transaction) is accepted and does nothing, where SQL Server sets
                ' a savepoint.
                Case 9
                Case Else : Throw New SqlError(8009, "The transaction request " & kind & " is not supported.")
            End Select
        Catch ex As SqlError
            W.ErrorToken(ex)
        End Try
        W.FinishBatch()
    End Sub
End Class
