' Holds an in-memory table of setup key/value rows and reads or writes the same keys in the
' softexsetup database table. Reads go to the database when WebAccess.Working_Under_WebEnvironment
' is true; otherwise they use the cached table, which SetSoftexSetupDataTable must supply first.
' Writes change the database first, then mirror the change into the cache only if one is loaded,
' calling AcceptChanges so rows aren't left marked as pending.
Imports SoftexEngine.Softex_Library_Variables_and_Routines

Public Module SoftexSetupCode
  ''' <summary>
  ''' Shared cache, Nothing until SetSoftexSetupDataTable runs; rows are matched on the "keyname"
  ''' column and carry "keyvalue" and "details".
  ''' </summary>
  Private SoftexSetup As DataTable
  Public ReadOnly Property GetSoftexSetupKeysDatatable As DataTable
    Get
      If IsNothing(SoftexSetup) Then Return Nothing
      ' Callers get a separate copy, so their edits never reach the shared cache.
      Return SoftexSetup.Copy
    End Get
  End Property
  Public Function IsSoftexSetupDataTableLoaded() As Boolean
    If IsNothing(SoftexSetup) Then Return False
    Return True
  End Function
  Public Sub SetSoftexSetupDataTable(Tbl As DataTable)
    ' Stores the caller's reference, so later changes the caller makes to Tbl show up in the
    ' cache.
    SoftexSetup = Tbl
  End Sub
  Public Function CheckKey(keyname_ As String) As Boolean
    ' In the web environment the local table is never consulted.
    If WebAccess.Working_Under_WebEnvironment Then Return CheckSoftexSetupKeyExistanceOnServer(keyname_)
    For Each R As DataRow In SoftexSetup.Rows
      ' Stops at the first matching row; duplicates don't change the result.
      If R("keyname") = keyname_ Then
        Return True
      End If
    Next
    Return False
  End Function
  Public Function GetKeyValue(Keyname_ As String) As String
    If WebAccess.Working_Under_WebEnvironment Then
      Return GetSoftexSetupKeyValueFromServer(Keyname_)
    End If
    Dim Val As String = ""
    For Each R As DataRow In SoftexSetup.Rows
      If R("keyname") = Keyname_ Then
        ' A DBNull keyvalue fails the conversion to String; the error is logged and Val stays "".
        Try
          Val = R("keyvalue")
        Catch ex As Exception
          LogError(ex.ToString)
        End Try
        Exit For
      End If
    Next
    ' A missing key and an unreadable value both give "", so this result can't tell them apart.
    Return Val
  End Function
  Public Function GetSoftexSetupKeyValueFromServer(KeyName As String) As String

    Using dbc As New SqlClient.SqlConnection(GetConStr)
      Try
        ' isnull turns a NULL value into ''; when no row matches, ExecuteScalar returns Nothing,
        ' which is mapped to "" below.
        Using sqlcmd As New SqlClient.SqlCommand("select isnull(keyvalue,'') from softexsetup where keyname=@keyname", dbc)
          With sqlcmd.Parameters
            .AddWithValue("@keyname", KeyName)
          End With
          dbc.Open()
          Dim Val As String = sqlcmd.ExecuteScalar
          dbc.Close()
          If IsNothing(Val) Then Return "" Else Return Val
        End Using
      Catch ex As Exception
        ThrowError(ex.ToString & " :: MC_shared.SoftexsetupCode.GetSoftexSetupKeyValueFromServer")
        ' Reached only if ThrowError returns normally.
        Return Nothing
      End Try
    End Using
  End Function
  Public Function CheckSoftexSetupKeyExistanceOnServer(KeyName As String) As Boolean
    Using dbc As New SqlClient.SqlConnection(GetConStr)
      Try
        Using sqlcmd As New SqlClient.SqlCommand("select count(*) from softexsetup where keyname=@keyname", dbc)
          With sqlcmd.Parameters
            .AddWithValue("@keyname", KeyName)
          End With
          dbc.Open()
          Dim Exists As Boolean
          ' Any positive count, including duplicate rows for one key, counts as existing.
          If sqlcmd.ExecuteScalar = 0 Then
            Exists = False
          Else
            Exists = True
          End If
          dbc.Close()
          Return Exists
        End Using
      Catch ex As Exception
        ' A query failure is reported as False, the same result as a missing key.
        LogError(ex.ToString & " :: MC_shared.SoftexsetupCode.CheckSoftexSetupKeyExistanceOnServer")
        Return False
      End Try
    End Using
  End Function
  Public Function DeleteSoftexSetup(KeyName As String) As Boolean
    Using dbc As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
      Using sqlcmd As New SqlClient.SqlCommand("delete from softexsetup where keyname=@keyname", dbc)
        With sqlcmd.Parameters
          .AddWithValue("@keyname", KeyName)
        End With
        Try
          dbc.Open()
          sqlcmd.ExecuteNonQuery()
          dbc.Close()
          If Not IsNothing(SoftexSetup) Then
            ' Walks backward so RemoveAt doesn't shift rows not yet checked, which lets it remove
            ' every duplicate.
            For i As Integer = SoftexSetup.Rows.Count - 1 To 0 Step -1
              If SoftexSetup.Rows(i)("keyname") = KeyName Then SoftexSetup.Rows.RemoveAt(i)
            Next
            SoftexSetup.AcceptChanges()
          End If
          ' Returns True even when no row matched the key.
          Return True
        Catch ex As Exception
          LogError(ex.ToString & "  : MCShared.SoftexSetupCode.DeleteSoftexSetup")
          Return False
        End Try
      End Using
    End Using
  End Function
  Public Function GetKeyDetails(KeyName As String) As Byte()
    Dim DView As New DataView(SoftexSetup)
    ' Apostrophes are doubled, so key a'b becomes the filter keyname='a''b'.
    DView.RowFilter = "keyname='" & Replace(KeyName, "'", "''") & "'"
    ' Only the first matching row's details are returned.
    If DView.Count > 0 Then Return DView(0)("details")
    Return Nothing
  End Function
  ''' <summary>
  ''' Changes only the cache; it sets every matching row, or adds one row when none matches.
  ''' </summary>
  Public Sub UpdateSoftexSetupKeyinLocalCache(Keyname As String, KeyValue As String)
    Dim Found As Boolean = False
    For Each R As DataRow In SoftexSetup.Rows
      If R("keyname") = Keyname Then
        R("keyvalue") = KeyValue
        Found = True
      End If
    Next
    If Not Found Then
      Dim R As DataRow = SoftexSetup.NewRow
      With R
        .Item("keyname") = Keyname
        .Item("keyvalue") = KeyValue
      End With
      SoftexSetup.Rows.Add(R)
    End If
    SoftexSetup.AcceptChanges()
  End Sub
  Public Sub UpdateSoftexKey(KeyName As String, KeyValue As String)
    Using dbc As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
      Dim TRX As SqlClient.SqlTransaction = Nothing
      Try
        dbc.Open()
        TRX = dbc.BeginTransaction
        ' The delete and insert share one transaction, so all rows for the key are replaced by a
        ' single row, or nothing changes.
        Dim sqlcmd As New SqlClient.SqlCommand("delete from softexsetup where keyname=@keyname", dbc, TRX)
        With sqlcmd.Parameters
          .AddWithValue("@keyname", KeyName)
        End With
        sqlcmd.ExecuteNonQuery()
        ' Reuses the command, so @keyname is still bound and only @keyvalue is added.
        sqlcmd.CommandText = "insert into softexsetup (keyname,keyvalue) values (@keyname,@keyvalue)"
        With sqlcmd.Parameters
          .AddWithValue("@keyvalue", KeyValue)
        End With
        sqlcmd.ExecuteNonQuery()
        TRX.Commit()
        ' Cleared after commit so a later failure doesn't roll back a committed transaction.
        TRX = Nothing
        dbc.Close()
        If IsNothing(SoftexSetup) Then Return
        Dim Found As Boolean = False
        For Each R As DataRow In SoftexSetup.Rows
          If R("keyname") = KeyName Then
            R("keyvalue") = KeyValue
            Found = True
          End If
        Next
        If Not Found Then
          Dim R As DataRow = SoftexSetup.NewRow
          With R
            .Item("keyname") = KeyName
            .Item("keyvalue") = KeyValue
          End With
          SoftexSetup.Rows.Add(R)
        End If
        SoftexSetup.AcceptChanges()
      Catch ex As Exception
        LogError(ex.ToString)
        ' The exception is not rethrown, so the caller isn't told the update failed.
        If Not IsNothing(TRX) Then TRX.Rollback()
      End Try
    End Using
  End Sub
End Module
