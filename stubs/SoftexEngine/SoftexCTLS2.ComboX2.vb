' Stand-in for the maker's engine library (SoftexEngine): ComboX2, a drop-down list of ListItems
' (text and key) that the code fills, selects and reads by key.
' Only the members that the project's files call, written from those callers.
Imports System.Windows.Forms

Namespace SoftexEngine.SoftexCTLS2

    ''' <summary>
    ''' A combo box whose items are ListItems. The code adds items with their keys (AddItem, or a
    ''' whole table with LoadData), selects one by key (LockOnKey) and reads the selected key
    ''' (GetCodex). IsListLoaded tells whether the full list was filled yet.
    ''' </summary>
    Partial Public Class ComboX2
        Inherits ComboBox

        ''' <summary>True once the full list has been filled.</summary>
        Public Property IsListLoaded As Boolean = False

        Public Sub New()
            MyBase.New()
            Me.DropDownStyle = ComboBoxStyle.DropDownList
        End Sub

        ''' <summary>Adds one item at the end of the list.</summary>
        Public Sub AddItem(ByVal Text As String, ByVal Key As Object)
            Me.Items.Add(New ListItem(Text, Key))
        End Sub

        ''' <summary>
        ''' Fills the list from a table's "serial" and "name" columns, after a first item
        ''' (FirstItemText, FirstItemKey) such as "All Users" with key 0. The selected key stays
        ''' selected when the new list has it, else the first item is selected.
        ''' </summary>
        Public Sub LoadData(ByVal Data As DataView, ByVal FirstItemText As String, ByVal FirstItemKey As Integer)
            Dim Selected As Integer = GetCodex()
            Me.BeginUpdate()
            Me.Items.Clear()
            AddItem(FirstItemText, FirstItemKey)
            For Each R As DataRowView In Data
                AddItem(CStr(R("name")), R("serial"))
            Next
            Me.EndUpdate()
            IsListLoaded = True
            If Not LockOnKey(Selected) Then Me.SelectedIndex = 0
        End Sub

        ''' <summary>Selects the item with this key; False when no item has it.</summary>
        Public Function LockOnKey(ByVal Key As Object) As Boolean
            For i As Integer = 0 To Me.Items.Count - 1
                Dim Item As ListItem = TryCast(Me.Items(i), ListItem)
                If Item IsNot Nothing AndAlso Item.MyValue IsNot Nothing AndAlso CStr(Item.MyValue) = CStr(Key) Then
                    Me.SelectedIndex = i
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>The selected item's key as a number; 0 when nothing is selected.</summary>
        Public Function GetCodex() As Integer
            Dim Item As ListItem = TryCast(Me.SelectedItem, ListItem)
            If Item Is Nothing OrElse Item.MyValue Is Nothing OrElse IsDBNull(Item.MyValue) Then Return 0
            Return CInt(Item.MyValue)
        End Function

    End Class

End Namespace
