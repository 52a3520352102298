' Stand-in for Telerik UI for WinForms (Telerik.WinControls.UI: grid rows, cells, groups and
' summaries), which can't be had here. Written from the project's callers: a row reads and writes
' its cells through its data-bound item (a DataRowView, or any object by its properties); columns
' with no data field keep their values in the row.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Telerik.WinControls.UI

#Region "Rows"
    ''' <summary>A row of a grid template.</summary>
    Partial Public Class GridViewRowInfo
        Private ReadOnly _template As GridViewTemplate
        Private _dataBoundItem As Object
        Private ReadOnly _unbound As New Dictionary(Of GridViewColumn, Object)
        Private _cells As GridViewCellInfoCollection
        Friend _isExpanded As Boolean
        Friend _index As Integer = -1

        Public Sub New(ByVal viewTemplate As GridViewTemplate)
            _template = viewTemplate
        End Sub

        Friend Sub New(ByVal viewTemplate As GridViewTemplate, ByVal dataBoundItem As Object)
            _template = viewTemplate
            _dataBoundItem = dataBoundItem
        End Sub

        Public ReadOnly Property ViewTemplate As GridViewTemplate
            Get
                Return _template
            End Get
        End Property

        ''' <summary>The item of the data source this row shows (a DataRowView for a DataTable).</summary>
        Public ReadOnly Property DataBoundItem As Object
            Get
                Return _dataBoundItem
            End Get
        End Property

        Friend Sub SetDataBoundItem(ByVal item As Object)
            _dataBoundItem = item
        End Sub

        Public ReadOnly Property Cells As GridViewCellInfoCollection
            Get
                If _cells Is Nothing Then _cells = New GridViewCellInfoCollection(Me)
                Return _cells
            End Get
        End Property

        ''' <summary>The position of the row in its template's Rows (-1 for group, summary, filter rows).</summary>
        Public Overridable ReadOnly Property Index As Integer
            Get
                If _template IsNot Nothing Then _template.Rows.EnsureSynced()
                Return _index
            End Get
        End Property

        ''' <summary>Whether the row's child rows (its group, or its related rows) show.</summary>
        Public Property IsExpanded As Boolean
            Get
                Return _isExpanded
            End Get
            Set(ByVal value As Boolean)
                If _isExpanded = value Then Return
                _isExpanded = value
                If _template IsNot Nothing Then
                    If TypeOf Me Is GridViewGroupRowInfo Then _template.RememberGroupExpanded(DirectCast(Me, GridViewGroupRowInfo))
                    _template.OnViewChanged()
                End If
            End Set
        End Property

        ''' <summary>Whether this is the grid's current row; setting it makes it current.</summary>
        Public Property IsCurrent As Boolean
            Get
                Dim grid As RadGridView = If(_template Is Nothing, Nothing, _template.GridOwner)
                Return grid IsNot Nothing AndAlso grid.CurrentRow Is Me
            End Get
            Set(ByVal value As Boolean)
                Dim grid As RadGridView = If(_template Is Nothing, Nothing, _template.GridOwner)
                If grid Is Nothing Then Return
                If value Then
                    grid.CurrentRow = Me
                ElseIf grid.CurrentRow Is Me Then
                    grid.CurrentRow = Nothing
                End If
            End Set
        End Property

        Public Property IsVisible As Boolean = True

        ''' <summary>The least height of the row on screen (0: the table's row height).</summary>
        Public Property MinHeight As Integer

        ''' <summary>The height of the row on screen (-1: the table's row height).</summary>
        Public Property Height As Integer = -1

        Public Property Tag As Object

        ''' <summary>The rows under this row: a group's rows, or a data row's related child rows.</summary>
        Public Overridable ReadOnly Property ChildRows As IList(Of GridViewRowInfo)
            Get
                If _template Is Nothing Then Return New List(Of GridViewRowInfo)
                Return _template.GetRelatedChildRows(Me).AsReadOnly()
            End Get
        End Property

        ''' <summary>The value of a column in this row: from the data-bound item, or kept here.</summary>
        Friend Overridable Function GetCellValue(ByVal column As GridViewColumn) As Object
            If column Is Nothing Then Return Nothing
            If _dataBoundItem IsNot Nothing AndAlso _template IsNot Nothing Then
                Dim pd As PropertyDescriptor = _template.FindField(column.FieldName)
                If pd IsNot Nothing Then
                    Try
                        Return pd.GetValue(_dataBoundItem)
                    Catch ex As Exception
                        ' A row deleted from its table after the grid read it has no values.
                        Return Nothing
                    End Try
                End If
            End If
            Dim value As Object = Nothing
            _unbound.TryGetValue(column, value)
            Return value
        End Function

        Friend Overridable Sub SetCellValue(ByVal column As GridViewColumn, ByVal value As Object)
            If column Is Nothing Then Return
            If _dataBoundItem IsNot Nothing AndAlso _template IsNot Nothing Then
                Dim pd As PropertyDescriptor = _template.FindField(column.FieldName)
                If pd IsNot Nothing Then
                    If value Is Nothing Then value = DBNull.Value
                    If TypeOf _dataBoundItem Is DataRowView Then
                        ' Written on the DataRow itself, so no edit stays open on the view.
                        DirectCast(_dataBoundItem, DataRowView).Row(pd.Name) = value
                    Else
                        pd.SetValue(_dataBoundItem, value)
                    End If
                    _template.OnViewChanged()
                    Return
                End If
            End If
            _unbound(column) = value
            If _template IsNot Nothing Then _template.OnViewChanged()
        End Sub

        ''' <summary>The value of a data field of the bound item (for sorting and grouping by field name).</summary>
        Friend Function GetFieldValue(ByVal name As String) As Object
            If _template Is Nothing Then Return Nothing
            Dim col As GridViewDataColumn = _template.Columns(name)
            If col IsNot Nothing Then Return GetCellValue(col)
            If _dataBoundItem IsNot Nothing Then
                Dim pd As PropertyDescriptor = _template.FindField(name)
                If pd IsNot Nothing Then Return pd.GetValue(_dataBoundItem)
            End If
            Return Nothing
        End Function
    End Class

    ''' <summary>A row that shows an item of the data (or unbound values).</summary>
    Partial Public Class GridViewDataRowInfo
        Inherits GridViewRowInfo

        Public Sub New(ByVal viewTemplate As GridViewTemplate)
            MyBase.New(viewTemplate)
        End Sub

        Friend Sub New(ByVal viewTemplate As GridViewTemplate, ByVal dataBoundItem As Object)
            MyBase.New(viewTemplate, dataBoundItem)
        End Sub
    End Class

    ''' <summary>The header row of a group: "Column: value", with the group's rows under it.</summary>
    Partial Public Class GridViewGroupRowInfo
        Inherits GridViewRowInfo

        Private ReadOnly _group As DataGroup

        Friend Sub New(ByVal viewTemplate As GridViewTemplate, ByVal group As DataGroup)
            MyBase.New(viewTemplate)
            _group = group
            _isExpanded = viewTemplate IsNot Nothing AndAlso viewTemplate.AutoExpandGroups
        End Sub

        ''' <summary>The group's place ("/value/value"), under which its open state is remembered.</summary>
        Friend GroupPath As String

        Friend Sub SetExpandedSilently(ByVal value As Boolean)
            _isExpanded = value
        End Sub

        Public ReadOnly Property Group As DataGroup
            Get
                Return _group
            End Get
        End Property

        Public ReadOnly Property HeaderText As String
            Get
                Return _group.Header
            End Get
        End Property

        Public Overrides ReadOnly Property Index As Integer
            Get
                Return -1
            End Get
        End Property

        Public Overrides ReadOnly Property ChildRows As IList(Of GridViewRowInfo)
            Get
                Return _group.ChildRowList.AsReadOnly()
            End Get
        End Property
    End Class

    ''' <summary>A row of totals (one GridViewSummaryRowItem) under the data.</summary>
    Partial Public Class GridViewSummaryRowInfo
        Inherits GridViewRowInfo

        Friend ReadOnly SummaryRowItem As GridViewSummaryRowItem

        Friend Sub New(ByVal viewTemplate As GridViewTemplate, ByVal item As GridViewSummaryRowItem)
            MyBase.New(viewTemplate)
            SummaryRowItem = item
        End Sub

        Public Overrides ReadOnly Property Index As Integer
            Get
                Return -1
            End Get
        End Property

        Friend Overrides Function GetCellValue(ByVal column As GridViewColumn) As Object
            Return SummaryRowItem.GetSummaryText(column, ViewTemplate.GetViewDataRows())
        End Function

        Friend Overrides Sub SetCellValue(ByVal column As GridViewColumn, ByVal value As Object)
        End Sub
    End Class

    ''' <summary>The row where the user types a filter per column (EnableFiltering).</summary>
    Partial Public Class GridViewFilteringRowInfo
        Inherits GridViewRowInfo

        Friend Sub New(ByVal viewTemplate As GridViewTemplate)
            MyBase.New(viewTemplate)
        End Sub

        Public Overrides ReadOnly Property Index As Integer
            Get
                Return -1
            End Get
        End Property

        Friend Overrides Function GetCellValue(ByVal column As GridViewColumn) As Object
            Return column.FilterText
        End Function

        Friend Overrides Sub SetCellValue(ByVal column As GridViewColumn, ByVal value As Object)
            column.FilterText = If(value Is Nothing OrElse IsDBNull(value), "", value.ToString())
            ViewTemplate.OnViewChanged()
        End Sub
    End Class

    ''' <summary>The header row: its cells are the column headers.</summary>
    Partial Public Class GridViewTableHeaderRowInfo
        Inherits GridViewRowInfo

        Friend Sub New(ByVal viewTemplate As GridViewTemplate)
            MyBase.New(viewTemplate)
        End Sub

        Public Overrides ReadOnly Property Index As Integer
            Get
                Return -1
            End Get
        End Property

        Friend Overrides Function GetCellValue(ByVal column As GridViewColumn) As Object
            Return column.HeaderText
        End Function

        Friend Overrides Sub SetCellValue(ByVal column As GridViewColumn, ByVal value As Object)
        End Sub
    End Class

    ''' <summary>
    ''' The data rows of a template in the order of its data source. Reading it first takes in any
    ''' change of the data source.
    ''' </summary>
    Partial Public Class GridViewRowCollection
        Implements IList(Of GridViewRowInfo), IList

        Private ReadOnly _owner As GridViewTemplate
        Private _rows As New List(Of GridViewRowInfo)

        Friend Sub New(ByVal owner As GridViewTemplate)
            _owner = owner
        End Sub

        Friend Sub EnsureSynced()
            If _owner IsNot Nothing Then _owner.SyncRows()
        End Sub

        ''' <summary>The list as it stands, without syncing (for the template's own rebuild).</summary>
        Friend Property InnerList As List(Of GridViewRowInfo)
            Get
                Return _rows
            End Get
            Set(ByVal value As List(Of GridViewRowInfo))
                _rows = value
                For i As Integer = 0 To _rows.Count - 1
                    _rows(i)._index = i
                Next
            End Set
        End Property

        Public ReadOnly Property Count As Integer Implements ICollection(Of GridViewRowInfo).Count, ICollection.Count
            Get
                EnsureSynced()
                Return _rows.Count
            End Get
        End Property

        Default Public Property Item(ByVal index As Integer) As GridViewRowInfo Implements IList(Of GridViewRowInfo).Item
            Get
                EnsureSynced()
                Return _rows(index)
            End Get
            Set(ByVal value As GridViewRowInfo)
                Throw New NotSupportedException()
            End Set
        End Property

        Private Property IList_Item(ByVal index As Integer) As Object Implements IList.Item
            Get
                Return Item(index)
            End Get
            Set(ByVal value As Object)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Function IndexOf(ByVal row As GridViewRowInfo) As Integer Implements IList(Of GridViewRowInfo).IndexOf
            EnsureSynced()
            Return _rows.IndexOf(row)
        End Function

        Public Function Contains(ByVal row As GridViewRowInfo) As Boolean Implements ICollection(Of GridViewRowInfo).Contains
            Return IndexOf(row) >= 0
        End Function

        ''' <summary>Adds an unbound row with these values, one per column in column order.</summary>
        Public Function Add(ByVal ParamArray values() As Object) As GridViewRowInfo
            Dim row As New GridViewDataRowInfo(_owner)
            If values IsNot Nothing Then
                For i As Integer = 0 To Math.Min(values.Length, _owner.Columns.Count) - 1
                    row.SetCellValue(_owner.Columns(i), values(i))
                Next
            End If
            AddRow(row)
            Return row
        End Function

        ''' <summary>Adds an empty unbound row.</summary>
        Public Function AddNew() As GridViewRowInfo
            Dim row As New GridViewDataRowInfo(_owner)
            AddRow(row)
            Return row
        End Function

        Private Sub AddRow(ByVal row As GridViewRowInfo)
            If _owner.IsBound Then Throw New InvalidOperationException("Rows cannot be added to a grid bound to a data source.")
            EnsureSynced()
            row._index = _rows.Count
            _rows.Add(row)
            _owner.OnRowsChanged(Telerik.WinControls.Data.NotifyCollectionChangedAction.Add, row._index)
        End Sub

        Private Sub ICollection_Add(ByVal item As GridViewRowInfo) Implements ICollection(Of GridViewRowInfo).Add
            AddRow(item)
        End Sub

        Private Function IList_Add(ByVal value As Object) As Integer Implements IList.Add
            AddRow(DirectCast(value, GridViewRowInfo))
            Return _rows.Count - 1
        End Function

        ''' <summary>Removes a row; a bound row is deleted from its data source.</summary>
        Public Function Remove(ByVal row As GridViewRowInfo) As Boolean Implements ICollection(Of GridViewRowInfo).Remove
            Dim i As Integer = IndexOf(row)
            If i < 0 Then Return False
            RemoveAt(i)
            Return True
        End Function

        Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of GridViewRowInfo).RemoveAt, IList.RemoveAt
            EnsureSynced()
            Dim row As GridViewRowInfo = _rows(index)
            If row.DataBoundItem IsNot Nothing Then
                If TypeOf row.DataBoundItem Is DataRowView Then
                    DirectCast(row.DataBoundItem, DataRowView).Row.Delete()
                ElseIf _owner.BoundList IsNot Nothing AndAlso Not _owner.BoundList.IsReadOnly Then
                    _owner.BoundList.Remove(row.DataBoundItem)
                End If
                _owner.MarkRowsDirty()
            Else
                _rows.RemoveAt(index)
                InnerList = _rows
            End If
            _owner.OnRowsChanged(Telerik.WinControls.Data.NotifyCollectionChangedAction.Remove, index)
        End Sub

        Public Sub Clear() Implements ICollection(Of GridViewRowInfo).Clear, IList.Clear
            If _owner.IsBound Then
                Throw New InvalidOperationException("Rows of a grid bound to a data source are cleared through the data source.")
            End If
            _rows = New List(Of GridViewRowInfo)
            _owner.OnRowsChanged(Telerik.WinControls.Data.NotifyCollectionChangedAction.Reset, -1)
        End Sub

        ''' <summary>
        ''' Inserting at a position always throws NotSupportedException in this stub, unlike the
        ''' Telerik grid's Rows collection, which accepts Insert of a row at an index. Here rows can
        ''' only go on the end, through Add, AddNew or the ICollection and IList Add.
        ''' </summary>
        Private Sub Insert(ByVal index As Integer, ByVal item As GridViewRowInfo) Implements IList(Of GridViewRowInfo).Insert
            Throw New NotSupportedException()
        End Sub

        Private Sub IList_Insert(ByVal index As Integer, ByVal value As Object) Implements IList.Insert
            Throw New NotSupportedException()
        End Sub

        Private Sub IList_Remove(ByVal value As Object) Implements IList.Remove
            Remove(TryCast(value, GridViewRowInfo))
        End Sub

        Private Function IList_Contains(ByVal value As Object) As Boolean Implements IList.Contains
            Return Contains(TryCast(value, GridViewRowInfo))
        End Function

        Private Function IList_IndexOf(ByVal value As Object) As Integer Implements IList.IndexOf
            Return IndexOf(TryCast(value, GridViewRowInfo))
        End Function

        Public Sub CopyTo(ByVal array() As GridViewRowInfo, ByVal arrayIndex As Integer) Implements ICollection(Of GridViewRowInfo).CopyTo
            EnsureSynced()
            _rows.CopyTo(array, arrayIndex)
        End Sub

        Private Sub ICollection_CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
            EnsureSynced()
            DirectCast(_rows, ICollection).CopyTo(array, index)
        End Sub

        Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of GridViewRowInfo).IsReadOnly, IList.IsReadOnly
            Get
                Return False
            End Get
        End Property

        Private ReadOnly Property IsFixedSize As Boolean Implements IList.IsFixedSize
            Get
                Return False
            End Get
        End Property

        Private ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        ''' <summary>Enumerates the rows as they stand when the enumeration starts.</summary>
        Public Function GetEnumerator() As IEnumerator(Of GridViewRowInfo) Implements IEnumerable(Of GridViewRowInfo).GetEnumerator
            EnsureSynced()
            Return _rows.ToList().GetEnumerator()
        End Function

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
#End Region

#Region "Cells"
    ''' <summary>One cell of a row: the row's value for one column.</summary>
    Partial Public Class GridViewCellInfo
        Private ReadOnly _row As GridViewRowInfo
        Private ReadOnly _column As GridViewColumn

        Friend Sub New(ByVal row As GridViewRowInfo, ByVal column As GridViewColumn)
            _row = row
            _column = column
        End Sub

        Public ReadOnly Property RowInfo As GridViewRowInfo
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property ColumnInfo As GridViewColumn
            Get
                Return _column
            End Get
        End Property

        Public Property Value As Object
            Get
                Return _row.GetCellValue(_column)
            End Get
            Set(ByVal value As Object)
                _row.SetCellValue(_column, value)
            End Set
        End Property

        Public Property Tag As Object
    End Class

    ''' <summary>The cells of a row, by column position or column Name.</summary>
    Partial Public Class GridViewCellInfoCollection
        Implements IEnumerable(Of GridViewCellInfo)

        Private ReadOnly _row As GridViewRowInfo

        Friend Sub New(ByVal row As GridViewRowInfo)
            _row = row
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As GridViewCellInfo
            Get
                Return New GridViewCellInfo(_row, _row.ViewTemplate.Columns(index))
            End Get
        End Property

        ''' <summary>The cell of the column with this Name (Nothing when no column has it).</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As GridViewCellInfo
            Get
                Dim col As GridViewDataColumn = _row.ViewTemplate.Columns(name)
                If col Is Nothing Then Return Nothing
                Return New GridViewCellInfo(_row, col)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _row.ViewTemplate.Columns.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of GridViewCellInfo) Implements IEnumerable(Of GridViewCellInfo).GetEnumerator
            Dim list As New List(Of GridViewCellInfo)
            For Each c As GridViewDataColumn In _row.ViewTemplate.Columns
                list.Add(New GridViewCellInfo(_row, c))
            Next
            Return list.GetEnumerator()
        End Function

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
#End Region

#Region "Groups"
    ''' <summary>
    ''' A group of rows with the same value of a grouped column. Indexed, it gives the data rows
    ''' of the group (those of its subgroups too), in view order.
    ''' </summary>
    Partial Public Class DataGroup
        Implements IEnumerable(Of GridViewRowInfo)

        Friend ReadOnly ChildRowList As New List(Of GridViewRowInfo)
        Friend ReadOnly DataRows As New List(Of GridViewRowInfo)
        Private ReadOnly _groups As New DataGroupCollection
        Friend GroupRow As GridViewGroupRowInfo

        Public Property Key As Object
        Public Property Header As String = ""
        Public Property Level As Integer
        Public Property Parent As DataGroup

        Public ReadOnly Property Groups As DataGroupCollection
            Get
                Return _groups
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As GridViewRowInfo
            Get
                Return DataRows(index)
            End Get
        End Property

        Public ReadOnly Property ItemCount As Integer
            Get
                Return DataRows.Count
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return DataRows.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of GridViewRowInfo) Implements IEnumerable(Of GridViewRowInfo).GetEnumerator
            Return DataRows.GetEnumerator()
        End Function

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The groups of a template (or the subgroups of a group).</summary>
    Partial Public Class DataGroupCollection
        Inherits Collection(Of DataGroup)
    End Class
#End Region

#Region "Summaries"
    ''' <summary>What a summary computes over the rows.</summary>
    Public Enum GridAggregateFunction
        None = 0
        Sum = 1
        Count = 2
        Avg = 3
        Max = 4
        Min = 5
        First = 6
        Last = 7
        Var = 8
        VarP = 9
        StDev = 10
        StDevP = 11
    End Enum

    ''' <summary>A total of one column: its aggregate shown through a format ("Sum = {0:N2}").</summary>
    Partial Public Class GridViewSummaryItem
        Public Property Name As String = ""
        Public Property FormatString As String = "{0}"
        Public Property Aggregate As GridAggregateFunction = GridAggregateFunction.None

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal formatString As String, ByVal aggregate As GridAggregateFunction)
            Me.Name = name
            Me.FormatString = If(formatString, "{0}")
            Me.Aggregate = aggregate
        End Sub

        ''' <summary>The aggregate of the column's values over the rows.</summary>
        Public Function Evaluate(ByVal rows As IEnumerable(Of GridViewRowInfo), ByVal column As GridViewColumn) As Object
            Dim values As New List(Of Object)
            For Each r As GridViewRowInfo In rows
                Dim v As Object = r.GetCellValue(column)
                If v IsNot Nothing AndAlso Not IsDBNull(v) Then values.Add(v)
            Next
            Select Case Aggregate
                Case GridAggregateFunction.Count
                    Return rows.Count()
                Case GridAggregateFunction.First
                    Return If(values.Count > 0, values(0), Nothing)
                Case GridAggregateFunction.Last
                    Return If(values.Count > 0, values(values.Count - 1), Nothing)
                Case GridAggregateFunction.None
                    Return Nothing
            End Select
            Dim nums As New List(Of Decimal)
            For Each v As Object In values
                Dim d As Decimal
                If Decimal.TryParse(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then nums.Add(d)
            Next
            Select Case Aggregate
                Case GridAggregateFunction.Sum
                    Return nums.Sum()
                Case GridAggregateFunction.Avg
                    Return If(nums.Count > 0, nums.Average(), 0D)
                Case GridAggregateFunction.Max
                    Return If(nums.Count > 0, CObj(nums.Max()), Nothing)
                Case GridAggregateFunction.Min
                    Return If(nums.Count > 0, CObj(nums.Min()), Nothing)
                Case Else
                    If nums.Count < 2 Then Return 0D
                    Dim avg As Double = nums.Average(Function(x) CDbl(x))
                    Dim ss As Double = nums.Sum(Function(x) (CDbl(x) - avg) ^ 2)
                    Dim var As Double = If(Aggregate = GridAggregateFunction.Var OrElse Aggregate = GridAggregateFunction.StDev, ss / (nums.Count - 1), ss / nums.Count)
                    If Aggregate = GridAggregateFunction.StDev OrElse Aggregate = GridAggregateFunction.StDevP Then Return Math.Sqrt(var)
                    Return var
            End Select
        End Function

        Public Function GetSummaryText(ByVal rows As IEnumerable(Of GridViewRowInfo), ByVal column As GridViewColumn) As String
            Dim value As Object = Evaluate(rows, column)
            Try
                Return String.Format(Globalization.CultureInfo.CurrentCulture, FormatString, value)
            Catch ex As FormatException
                Return Convert.ToString(value)
            End Try
        End Function
    End Class

    ''' <summary>One summary row: the totals of the columns its items name.</summary>
    Partial Public Class GridViewSummaryRowItem
        Inherits Collection(Of GridViewSummaryItem)

        Public Sub New()
        End Sub

        Public Sub New(ByVal items() As GridViewSummaryItem)
            For Each i As GridViewSummaryItem In items
                Add(i)
            Next
        End Sub

        ''' <summary>The summary texts of the items for the column (joined when several).</summary>
        Friend Function GetSummaryText(ByVal column As GridViewColumn, ByVal rows As IList(Of GridViewRowInfo)) As String
            Dim texts As New List(Of String)
            For Each i As GridViewSummaryItem In Items
                If String.Equals(i.Name, column.Name, StringComparison.OrdinalIgnoreCase) Then texts.Add(i.GetSummaryText(rows, column))
            Next
            Return String.Join(" ", texts)
        End Function
    End Class

    ''' <summary>The summary rows of a template.</summary>
    Partial Public Class GridViewSummaryRowItemCollection
        Inherits Collection(Of GridViewSummaryRowItem)

        Private ReadOnly _owner As GridViewTemplate

        Friend Sub New(ByVal owner As GridViewTemplate)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As GridViewSummaryRowItem)
            MyBase.InsertItem(index, item)
            _owner.OnViewChanged()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            _owner.OnViewChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _owner.OnViewChanged()
        End Sub
    End Class
#End Region

End Namespace
