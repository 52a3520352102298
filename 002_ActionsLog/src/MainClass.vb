' Abstract base whose constructor writes db, Scode and UserName into Initilization's module-wide
' fields. It then calls BuildActionsTBl, which by default replaces actionTypeTbl with an empty
' name, serial and parent table. Each new instance therefore resets that shared state.
Imports System
Imports SoftexEngine

Public MustInherit Class MainClass
    Implements IDisposable

    Public Sub New(DB_ As SoftexSQLDB, Scode_ As Integer, UserName_ As String)
        db = DB_
        Scode = Scode_
        UserName = UserName_
        BuildActionsTBl()
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private disposedValue As Boolean


    Public Overridable Sub BuildActionsTBl()
        actionTypeTbl = New DataTable("A")
        With actionTypeTbl.Columns
            .Add("name", GetType(String))
            .Add("serial", GetType(Int32))
            .Add("parent", GetType(Int32))
        End With
    End Sub
End Class
