Imports System.Data.SqlClient
Imports SoftexEngine

''' <summary>
''' The events log in the database (table EventsLog): adds an event for the registered user,
''' moves events from one side code to another, and reads them back for FrmSecurityLogs. Errors
''' are not caught here; the callers decide whether to log them or pass them on.
''' </summary>
Public Class BusinessLogic
    Implements IDisposable

#Region "Members"
    Private ConStr As String = ""
#End Region

#Region "Class_Initialization"
    ''' <summary>Works on the database that GetConStr gives (the web session's or the registered db).</summary>
    Public Sub New()
        ConStr = GlobalFunctions.GetConStr()
    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Adds one event, stamped with the server's time and the registered user's Scode, on its own
    ''' connection. Serial is 0 for a new event (the log only adds events). Returns the new
    ''' event's serial.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal ActionType As Integer, ByVal Description As String, ByVal SideCode As Integer, ByVal TransID As Integer,
                             ByVal RawData() As Byte, ByVal RawDataType As GlobalFunctions.EnumRawDataType, ByVal Details() As Byte) As Integer
        Using Conn As New SqlConnection(ConStr)
            Conn.Open()
            Using Cmd As SqlCommand = GetSaveCommand(Conn, ActionType, Description, SideCode, TransID, RawData, RawDataType, Details)
                Cmd.ExecuteNonQuery()
                Return CInt(Cmd.Parameters("@newcode").Value)
            End Using
        End Using
    End Function

    ''' <summary>The same as SaveData, inside the caller's transaction, whose connection stays open.</summary>
    Public Function SaveDataInTrans(ByVal Serial As Integer, ByVal ActionType As Integer, ByVal Description As String, ByVal SideCode As Integer, ByVal TransID As Integer,
                                    ByVal RawData() As Byte, ByVal RawDataType As GlobalFunctions.EnumRawDataType, ByVal Details() As Byte, ByRef DBTrans As SqlTransaction) As Integer
        Using Cmd As SqlCommand = GetSaveCommand(DBTrans.Connection, ActionType, Description, SideCode, TransID, RawData, RawDataType, Details)
            Cmd.Transaction = DBTrans
            Cmd.ExecuteNonQuery()
            Return CInt(Cmd.Parameters("@newcode").Value)
        End Using
    End Function

    Private Function GetSaveCommand(ByVal Conn As SqlConnection, ByVal ActionType As Integer, ByVal Description As String, ByVal SideCode As Integer, ByVal TransID As Integer,
                                    ByVal RawData() As Byte, ByVal RawDataType As GlobalFunctions.EnumRawDataType, ByVal Details() As Byte) As SqlCommand
        Dim Cmd As New SqlCommand("AddEventLog", Conn)
        Cmd.CommandType = CommandType.StoredProcedure
        With Cmd.Parameters
            .AddWithValue("@ActionType", ActionType)
            .AddWithValue("@Description", If(Description, ""))
            .AddWithValue("@sidecode", SideCode)
            .AddWithValue("@transid", TransID)
            .AddWithValue("@scode", Initilization.Scode)
            ' A missing snapshot or detail list is kept as NULL, which the viewers read as "none".
            .Add("@RawData", SqlDbType.VarBinary, -1).Value = If(RawData Is Nothing, CObj(DBNull.Value), RawData)
            .AddWithValue("@RawDataType", CInt(RawDataType))
            .Add("@Details", SqlDbType.VarBinary, -1).Value = If(Details Is Nothing, CObj(DBNull.Value), Details)
            .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
        End With
        Return Cmd
    End Function
#End Region

#Region "Move"
    ''' <summary>
    ''' The serials of the events of one action type that belong to OldSideCode, read on the
    ''' caller's transaction when it gives one. SideCode is where MoveActionData will put them.
    ''' </summary>
    Public Function GetActionData(ByVal SideCode As Integer, ByVal OldSideCode As Integer, ByVal ActionType As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataTable
        Dim Tbl As New DataTable("Events")
        Dim Conn As SqlConnection = If(DBTrans Is Nothing, New SqlConnection(ConStr), DBTrans.Connection)
        Try
            Using Cmd As New SqlCommand("select Serial from EventsLog where sidecode=@OldSideCode and ActionType=@ActionType", Conn)
                Cmd.Parameters.AddWithValue("@OldSideCode", OldSideCode)
                Cmd.Parameters.AddWithValue("@ActionType", ActionType)
                If DBTrans IsNot Nothing Then Cmd.Transaction = DBTrans
                Using Da As New SqlDataAdapter(Cmd)
                    Da.Fill(Tbl)
                End Using
            End Using
        Finally
            If DBTrans Is Nothing Then Conn.Dispose()
        End Try
        Return Tbl
    End Function

    ''' <summary>
    ''' Gives each event that GetActionData found the side code SideCode. True when every one of
    ''' them was moved (also when there were none).
    ''' </summary>
    Public Function MoveActionData(ByVal Events As DataTable, ByVal SideCode As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Moved As Integer = 0
        Dim Conn As SqlConnection = If(DBTrans Is Nothing, New SqlConnection(ConStr), DBTrans.Connection)
        Try
            If DBTrans Is Nothing Then Conn.Open()
            For Each R As DataRow In Events.Rows
                Using Cmd As New SqlCommand("update EventsLog set sidecode=@SideCode where Serial=@Serial", Conn)
                    Cmd.Parameters.AddWithValue("@SideCode", SideCode)
                    Cmd.Parameters.AddWithValue("@Serial", CInt(R("Serial")))
                    If DBTrans IsNot Nothing Then Cmd.Transaction = DBTrans
                    Moved += Cmd.ExecuteNonQuery()
                End Using
            Next
        Finally
            If DBTrans Is Nothing Then Conn.Dispose()
        End Try
        Return Moved = Events.Rows.Count
    End Function
#End Region

#Region "View"
    ''' <summary>
    ''' Loads into Tbl the newest events (at most MaxCount; 0 means no limit) that match the
    ''' filters: ActionType 0 is every type, otherwise the type and its direct children in
    ''' Initilization.actionTypeTbl; User 0 is every user, otherwise that Scode; FromDay and ToDay
    ''' are getdatex day numbers, both days included; Description is a part of the text (blank: any).
    ''' Restricted limits the events to SideCode. Tbl gets the columns Serial, ActionType, scode,
    ''' Description, ServerNow, RawData, RawDataType, Details and transid.
    ''' </summary>
    Public Sub ViewData(ByVal Tbl As DataTable, ByVal ActionType As Integer, ByVal User As Integer, ByVal Restricted As Boolean, ByVal FromDay As Integer, ByVal ToDay As Integer,
                        ByVal Description As String, ByVal SideCode As Integer, ByVal MaxCount As Long)
        Dim Str As New System.Text.StringBuilder
        Using Conn As New SqlConnection(ConStr)
            Using Cmd As New SqlCommand()
                Cmd.Connection = Conn
                With Str
                    .Append("select ")
                    If MaxCount > 0 Then
                        .Append("top (@MaxCount) ")
                        Cmd.Parameters.AddWithValue("@MaxCount", MaxCount)
                    End If
                    .Append("Serial,ActionType,scode,Description,ServerNow,RawData,RawDataType,Details,transid from EventsLog")
                    .Append(" where ServerNow>=@FromDate and ServerNow<@ToDate")
                    Cmd.Parameters.AddWithValue("@FromDate", getdate(FromDay))
                    Cmd.Parameters.AddWithValue("@ToDate", getdate(ToDay + 1))

                    If ActionType <> 0 Then
                        Dim Types As New List(Of Integer) From {ActionType}
                        If Not IsNothing(Initilization.actionTypeTbl) Then
                            For Each Child As DataRow In Initilization.actionTypeTbl.Rows
                                If CInt(Child("parent")) = ActionType AndAlso Not Types.Contains(CInt(Child("serial"))) Then Types.Add(CInt(Child("serial")))
                            Next
                        End If
                        .Append(" and ActionType in (")
                        For i As Integer = 0 To Types.Count - 1
                            .Append(If(i = 0, "", ",")).Append("@Type").Append(i)
                            Cmd.Parameters.AddWithValue("@Type" & i, Types(i))
                        Next
                        .Append(")")
                    End If
                    If User <> 0 Then
                        .Append(" and scode=@scode")
                        Cmd.Parameters.AddWithValue("@scode", User)
                    End If
                    If Restricted Then
                        .Append(" and sidecode=@sidecode")
                        Cmd.Parameters.AddWithValue("@sidecode", SideCode)
                    End If
                    If Not IsNothing(Description) AndAlso Description.Trim.Length > 0 Then
                        .Append(" and Description like @Description")
                        Cmd.Parameters.AddWithValue("@Description", "%" & Description.Trim & "%")
                    End If
                    .Append(" order by Serial desc")
                End With
                Cmd.CommandText = Str.ToString
                Using Da As New SqlDataAdapter(Cmd)
                    Da.Fill(Tbl)
                End Using
            End Using
        End Using
    End Sub
#End Region

#Region "IDisposable Support"
    Public Sub Dispose() Implements IDisposable.Dispose
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
