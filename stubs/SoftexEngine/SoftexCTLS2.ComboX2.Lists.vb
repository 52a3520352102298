' Stand-in for the maker's engine library (SoftexEngine): ComboX2's other ways of filling and
' resetting its list (the rest of ComboX2 is in SoftexCTLS2.ComboX2.vb).
' Only the members that the project's files call, written from those callers.
Imports System.Windows.Forms

Namespace SoftexEngine.SoftexCTLS2

    Partial Public Class ComboX2

        ''' <summary>Fills the list from a table's "serial" and "name" columns, with no first item.</summary>
        Public Sub LoadData(ByVal Data As DataView)
            FillList(Data, "", False, "", 0)
        End Sub

        ''' <summary>Fills the list from the rows of the table that pass Filter (a RowFilter, "" for all).</summary>
        Public Sub LoadData(ByVal Data As DataView, ByVal Filter As String)
            FillList(Data, Filter, False, "", 0)
        End Sub

        ''' <summary>Fills the list from the rows that pass Filter, after a first item (FirstItemText, FirstItemKey).</summary>
        Public Sub LoadData(ByVal Data As DataView, ByVal Filter As String, ByVal FirstItemText As String, ByVal FirstItemKey As Integer)
            FillList(Data, Filter, True, FirstItemText, FirstItemKey)
        End Sub

        ''' <summary>Selects the item keyed 0 (the "all" item the lists start with).</summary>
        Public Function LockOnKey() As Boolean
            Return LockOnKey(0)
        End Function

        ''' <summary>Empties the list and the selection; the next Enter loads the list again (IsListLoaded False).</summary>
        Public Sub ClearAll()
            Me.Items.Clear()
            Me.SelectedIndex = -1
            IsListLoaded = False
        End Sub

        Private Sub FillList(ByVal Data As DataView, ByVal Filter As String, ByVal WithFirstItem As Boolean, ByVal FirstItemText As String, ByVal FirstItemKey As Integer)
            Dim Selected As Integer = GetCodex()
            Dim RowFilter As String = If(Data.RowFilter.Length > 0 AndAlso Filter.Length > 0, "(" & Data.RowFilter & ") and (" & Filter & ")", Data.RowFilter & Filter)
            Dim Rows As New DataView(Data.Table, RowFilter, Data.Sort, DataViewRowState.CurrentRows)
            Me.BeginUpdate()
            Me.Items.Clear()
            If WithFirstItem Then AddItem(FirstItemText, FirstItemKey)
            For Each R As DataRowView In Rows
                AddItem(R("name").ToString, R("serial"))
            Next
            Me.EndUpdate()
            IsListLoaded = True
            If Not LockOnKey(Selected) AndAlso Me.Items.Count > 0 Then Me.SelectedIndex = 0
        End Sub

    End Class

End Namespace
