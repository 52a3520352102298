' Stand-in for Telerik UI for WinForms (Telerik.WinControls.Data), which can't be had here.
' Written from the project's callers: the sort and group descriptors a grid template applies to
' its rows, and the collection-change arguments of the grid's RowsChanged event.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Telerik.WinControls.Data

    ''' <summary>Sorts rows by the value of one property (a column name or a data field).</summary>
    Partial Public Class SortDescriptor
        Public Property PropertyName As String = ""
        Public Property Direction As ListSortDirection = ListSortDirection.Ascending

        Public Sub New()
        End Sub

        Public Sub New(ByVal propertyName As String, ByVal direction As ListSortDirection)
            Me.PropertyName = propertyName
            Me.Direction = direction
        End Sub
    End Class

    ''' <summary>The sort descriptors of a template, applied in order (the first is the main key).</summary>
    Partial Public Class SortDescriptorCollection
        Inherits Collection(Of SortDescriptor)

        ''' <summary>Raised after any change, so the owner re-sorts its rows.</summary>
        Public Event CollectionChanged As EventHandler

        Public Overloads Sub Add(ByVal propertyName As String, ByVal direction As ListSortDirection)
            Add(New SortDescriptor(propertyName, direction))
        End Sub

        Public Sub AddRange(ByVal ParamArray descriptors() As SortDescriptor)
            For Each d As SortDescriptor In descriptors
                Items.Add(d)
            Next
            OnChanged()
        End Sub

        Public Overloads Function Contains(ByVal propertyName As String) As Boolean
            Return IndexOf(propertyName) >= 0
        End Function

        Public Overloads Function IndexOf(ByVal propertyName As String) As Integer
            For i As Integer = 0 To Count - 1
                If String.Equals(Items(i).PropertyName, propertyName, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Overloads Function Remove(ByVal propertyName As String) As Boolean
            Dim i As Integer = IndexOf(propertyName)
            If i < 0 Then Return False
            RemoveAt(i)
            Return True
        End Function

        Default Public Overloads ReadOnly Property Item(ByVal propertyName As String) As SortDescriptor
            Get
                Dim i As Integer = IndexOf(propertyName)
                Return If(i < 0, Nothing, Items(i))
            End Get
        End Property

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As SortDescriptor)
            MyBase.InsertItem(index, item)
            OnChanged()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            OnChanged()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As SortDescriptor)
            MyBase.SetItem(index, item)
            OnChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            OnChanged()
        End Sub

        ''' <summary>
        ''' The stub raises CollectionChanged with EventArgs.Empty, so a handler learns only that
        ''' something changed. Telerik's descriptor collections report the action and the items in
        ''' NotifyCollectionChangedEventArgs.
        ''' </summary>
        Private Sub OnChanged()
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Groups rows by the values of one or more properties.</summary>
    Partial Public Class GroupDescriptor
        Public ReadOnly Property GroupNames As New SortDescriptorCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal propertyName As String)
            GroupNames.Add(propertyName, ListSortDirection.Ascending)
        End Sub

        Public Sub New(ByVal propertyName As String, ByVal direction As ListSortDirection)
            GroupNames.Add(propertyName, direction)
        End Sub
    End Class

    ''' <summary>The group descriptors of a template, outermost group first.</summary>
    Partial Public Class GroupDescriptorCollection
        Inherits Collection(Of GroupDescriptor)

        ''' <summary>
        ''' As with the sort descriptors, this stub's event carries no action or items, unlike
        ''' Telerik's.
        ''' </summary>
        Public Event CollectionChanged As EventHandler

        Public Overloads Sub Add(ByVal propertyName As String, ByVal direction As ListSortDirection)
            Add(New GroupDescriptor(propertyName, direction))
        End Sub

        ''' <summary>Whether a descriptor groups by the property.</summary>
        Public Overloads Function Contains(ByVal propertyName As String) As Boolean
            Return Contains(propertyName, False)
        End Function

        Public Overloads Function Contains(ByVal propertyName As String, ByVal caseSensitive As Boolean) As Boolean
            Dim cmp As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            For Each g As GroupDescriptor In Items
                For Each s As SortDescriptor In g.GroupNames
                    If String.Equals(s.PropertyName, propertyName, cmp) Then Return True
                Next
            Next
            Return False
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As GroupDescriptor)
            MyBase.InsertItem(index, item)
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As GroupDescriptor)
            MyBase.SetItem(index, item)
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Keeps the items whose property contains the value (an empty value keeps all).</summary>
    Partial Public Class FilterDescriptor
        Public Property PropertyName As String = ""
        Public Property Value As Object

        ''' <summary>Whether a text passes this filter.</summary>
        Public Function Matches(ByVal text As String) As Boolean
            ' The stub matches only by a case-insensitive "contains" on the text. Telerik's
            ' FilterDescriptor also has an Operator that picks the comparison (equal, starts with
            ' and others), which this stub lacks.
            Dim v As String = If(Value Is Nothing, "", Value.ToString())
            Return v.Length = 0 OrElse If(text, "").IndexOf(v, StringComparison.CurrentCultureIgnoreCase) >= 0
        End Function
    End Class

    Partial Public Class FilterDescriptorCollection
        Inherits Collection(Of FilterDescriptor)
    End Class

    ''' <summary>What happened to a collection.</summary>
    Public Enum NotifyCollectionChangedAction
        ''' <summary>
        ''' The stub declares only these five actions; Telerik's NotifyCollectionChangedAction also
        ''' has Replace, Batch and ItemChanging, which fill the gaps at 2, 5 and 6.
        ''' </summary>
        Add = 0
        Remove = 1
        Move = 3
        Reset = 4
        ItemChanged = 7
    End Enum

    ''' <summary>A change of a collection, with the index where it happened.</summary>
    Partial Public Class NotifyCollectionChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Action As NotifyCollectionChangedAction
        Public ReadOnly Property NewItems As IList
        Public ReadOnly Property OldItems As IList
        Public ReadOnly Property NewStartingIndex As Integer = -1
        Public ReadOnly Property OldStartingIndex As Integer = -1

        Public Sub New(ByVal action As NotifyCollectionChangedAction)
            Me.Action = action
        End Sub

        Public Sub New(ByVal action As NotifyCollectionChangedAction, ByVal newItems As IList, ByVal newStartingIndex As Integer, ByVal oldItems As IList, ByVal oldStartingIndex As Integer)
            Me.Action = action
            Me.NewItems = newItems
            Me.NewStartingIndex = newStartingIndex
            Me.OldItems = oldItems
            Me.OldStartingIndex = oldStartingIndex
        End Sub
    End Class

End Namespace
