' Stand-in for Telerik UI for WinForms (Telerik.WinControls.UI: grid templates and relations),
' which can't be had here. Written from the project's callers: a template binds to a data source
' (DataTable, DataView, DataSet, any list), makes columns for its fields, and gives its rows in
' source order (Rows) and as shown (ChildRows: filtered, sorted by SortDescriptors, grouped by
' GroupDescriptors). Child templates joined by a GridViewRelation give each master row its rows.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports Telerik.WinControls.Data

Namespace Telerik.WinControls.UI

    ''' <summary>One level of a grid: its columns, data, rows and the way they are shown.</summary>
    Partial Public Class GridViewTemplate
        Implements ISupportInitialize

        Private ReadOnly _columns As GridViewColumnCollection
        Private ReadOnly _rows As GridViewRowCollection
        Private ReadOnly _sortDescriptors As New SortDescriptorCollection
        Private ReadOnly _groupDescriptors As New GroupDescriptorCollection
        Private ReadOnly _templates As GridViewTemplateCollection
        Private ReadOnly _summaryRowsBottom As GridViewSummaryRowItemCollection
        Private ReadOnly _groups As New DataGroupCollection
        Private ReadOnly _groupExpanded As New Dictionary(Of String, Boolean)
        Private _filterRow As GridViewFilteringRowInfo

        Private _dataSource As Object
        Private _dataMember As String = ""
        Private _list As IList
        Private _bindingList As IBindingList
        Private _fields As PropertyDescriptorCollection

        Private _rowsDirty As Boolean
        Private _viewDirty As Boolean = True
        Private _syncing As Boolean
        Private _childRows As New List(Of GridViewRowInfo)
        Private _viewDataRows As New List(Of GridViewRowInfo)

        ''' <summary>The grid that shows this template (set for the master template).</summary>
        Friend Owner As RadGridView
        Private _parent As GridViewTemplate

        Public Sub New()
            _columns = New GridViewColumnCollection(Me)
            _rows = New GridViewRowCollection(Me)
            _templates = New GridViewTemplateCollection(Me)
            _summaryRowsBottom = New GridViewSummaryRowItemCollection(Me)
            AddHandler _sortDescriptors.CollectionChanged, Sub(s, e) OnViewChanged()
            AddHandler _groupDescriptors.CollectionChanged, AddressOf GroupDescriptors_Changed
        End Sub

#Region "Structure"
        Public ReadOnly Property Columns As GridViewColumnCollection
            Get
                Return _columns
            End Get
        End Property

        ''' <summary>The data rows in the order of the data source.</summary>
        Public ReadOnly Property Rows As GridViewRowCollection
            Get
                Return _rows
            End Get
        End Property

        ''' <summary>The rows as shown: filtered and sorted data rows, or the top group rows.</summary>
        Public ReadOnly Property ChildRows As IList(Of GridViewRowInfo)
            Get
                EnsureView()
                Return _childRows.AsReadOnly()
            End Get
        End Property

        Public ReadOnly Property SortDescriptors As SortDescriptorCollection
            Get
                Return _sortDescriptors
            End Get
        End Property

        Public ReadOnly Property GroupDescriptors As GroupDescriptorCollection
            Get
                Return _groupDescriptors
            End Get
        End Property

        ''' <summary>The top groups (when GroupDescriptors group the rows).</summary>
        Public ReadOnly Property Groups As DataGroupCollection
            Get
                EnsureView()
                Return _groups
            End Get
        End Property

        ''' <summary>The child templates (shown for each row through the grid's Relations).</summary>
        Public ReadOnly Property Templates As GridViewTemplateCollection
            Get
                Return _templates
            End Get
        End Property

        Public ReadOnly Property SummaryRowsBottom As GridViewSummaryRowItemCollection
            Get
                Return _summaryRowsBottom
            End Get
        End Property

        Public ReadOnly Property Parent As GridViewTemplate
            Get
                Return _parent
            End Get
        End Property

        Friend Sub SetParent(ByVal parent As GridViewTemplate)
            _parent = parent
        End Sub

        ''' <summary>The grid that shows this template or its master.</summary>
        Friend ReadOnly Property GridOwner As RadGridView
            Get
                Dim t As GridViewTemplate = Me
                While t IsNot Nothing
                    If t.Owner IsNot Nothing Then Return t.Owner
                    t = t._parent
                End While
                Return Nothing
            End Get
        End Property

        Public Property Caption As String = ""
#End Region

#Region "Behaviour"
        Public Property AutoGenerateColumns As Boolean = True
        Public Property AllowAddNewRow As Boolean = True
        Public Property AllowDragToGroup As Boolean = True
        Public Property AllowAutoSizeColumns As Boolean

        Private _allowDeleteRow As Boolean = True
        Private _allowEditRow As Boolean = True
        Private _allowColumnResize As Boolean = True
        Private _readOnly As Boolean
        Private _enableFiltering As Boolean
        Private _enableSorting As Boolean = True
        Private _enableGrouping As Boolean = True
        Private _autoExpandGroups As Boolean
        Private _enableAlternatingRowColor As Boolean
        Private _autoSizeColumnsMode As GridViewAutoSizeColumnsMode = GridViewAutoSizeColumnsMode.None

        Public Property AllowDeleteRow As Boolean
            Get
                Return _allowDeleteRow
            End Get
            Set(ByVal value As Boolean)
                _allowDeleteRow = value
            End Set
        End Property

        Public Property AllowEditRow As Boolean
            Get
                Return _allowEditRow
            End Get
            Set(ByVal value As Boolean)
                _allowEditRow = value
                OnColumnsChanged()
            End Set
        End Property

        Public Property AllowColumnResize As Boolean
            Get
                Return _allowColumnResize
            End Get
            Set(ByVal value As Boolean)
                _allowColumnResize = value
                OnColumnsChanged()
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Boolean)
                _readOnly = value
                OnColumnsChanged()
            End Set
        End Property

        ''' <summary>Shows a filter row: each column keeps the rows whose text contains what is typed.</summary>
        Public Property EnableFiltering As Boolean
            Get
                Return _enableFiltering
            End Get
            Set(ByVal value As Boolean)
                If _enableFiltering = value Then Return
                _enableFiltering = value
                If Not value Then
                    For Each c As GridViewDataColumn In _columns
                        c.FilterText = ""
                    Next
                End If
                OnColumnsChanged()
            End Set
        End Property

        ''' <summary>Whether a header click sorts by the column.</summary>
        Public Property EnableSorting As Boolean
            Get
                Return _enableSorting
            End Get
            Set(ByVal value As Boolean)
                _enableSorting = value
                OnColumnsChanged()
            End Set
        End Property

        Public Property EnableGrouping As Boolean
            Get
                Return _enableGrouping
            End Get
            Set(ByVal value As Boolean)
                _enableGrouping = value
                OnViewChanged()
            End Set
        End Property

        ''' <summary>Whether group rows open with their rows showing.</summary>
        Public Property AutoExpandGroups As Boolean
            Get
                Return _autoExpandGroups
            End Get
            Set(ByVal value As Boolean)
                _autoExpandGroups = value
                _groupExpanded.Clear()
                OnViewChanged()
            End Set
        End Property

        Public Property EnableAlternatingRowColor As Boolean
            Get
                Return _enableAlternatingRowColor
            End Get
            Set(ByVal value As Boolean)
                _enableAlternatingRowColor = value
                OnColumnsChanged()
            End Set
        End Property

        Public Property AutoSizeColumnsMode As GridViewAutoSizeColumnsMode
            Get
                Return _autoSizeColumnsMode
            End Get
            Set(ByVal value As GridViewAutoSizeColumnsMode)
                _autoSizeColumnsMode = value
                OnColumnsChanged()
            End Set
        End Property
#End Region

#Region "Binding"
        ''' <summary>
        ''' The data: a DataTable (its DefaultView), a DataView, a DataSet (the table DataMember
        ''' names, or the first), or any list. With AutoGenerateColumns a column is made for each
        ''' field that no column shows yet.
        ''' </summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                Bind(value)
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return _dataMember
            End Get
            Set(ByVal value As String)
                _dataMember = If(value, "")
                If _dataSource IsNot Nothing Then Bind(_dataSource)
            End Set
        End Property

        ''' <summary>Whether the rows come from a data source.</summary>
        Public ReadOnly Property IsBound As Boolean
            Get
                Return _list IsNot Nothing
            End Get
        End Property

        Friend ReadOnly Property BoundList As IList
            Get
                Return _list
            End Get
        End Property

        Private Sub Bind(ByVal value As Object)
            If _bindingList IsNot Nothing Then RemoveHandler _bindingList.ListChanged, AddressOf List_ListChanged
            _dataSource = value
            _list = ResolveList(value)
            _bindingList = TryCast(_list, IBindingList)
            If _bindingList IsNot Nothing Then AddHandler _bindingList.ListChanged, AddressOf List_ListChanged
            _fields = GetFields(_list)

            If AutoGenerateColumns Then
                For i As Integer = _columns.Count - 1 To 0 Step -1
                    If _columns(i).IsAutoGenerated Then _columns.RemoveAt(i)
                Next
                GenerateColumns()
            End If
            SetColumnDataTypes()

            _rows.InnerList = New List(Of GridViewRowInfo)
            _rowsDirty = _list IsNot Nothing
            _viewDirty = True
            OnRowsChanged(NotifyCollectionChangedAction.Reset, -1)
        End Sub

        Private Function ResolveList(ByVal value As Object) As IList
            If value Is Nothing Then Return Nothing
            If TypeOf value Is DataSet Then
                Dim ds As DataSet = DirectCast(value, DataSet)
                If _dataMember.Length > 0 AndAlso ds.Tables.Contains(_dataMember) Then Return ds.Tables(_dataMember).DefaultView
                If ds.Tables.Count > 0 Then Return ds.Tables(0).DefaultView
                Return Nothing
            End If
            If TypeOf value Is IListSource Then Return DirectCast(value, IListSource).GetList()
            If TypeOf value Is IList Then Return DirectCast(value, IList)
            If TypeOf value Is IEnumerable Then
                Dim copy As New ArrayList
                For Each o As Object In DirectCast(value, IEnumerable)
                    copy.Add(o)
                Next
                Return copy
            End If
            Return New ArrayList From {value}
        End Function

        Private Shared Function GetFields(ByVal list As IList) As PropertyDescriptorCollection
            If list Is Nothing Then Return Nothing
            If TypeOf list Is ITypedList Then Return DirectCast(list, ITypedList).GetItemProperties(Nothing)
            For Each t As Type In list.GetType().GetInterfaces()
                If t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is GetType(IList(Of )) Then
                    Dim itemType As Type = t.GetGenericArguments()(0)
                    If itemType IsNot GetType(Object) Then Return TypeDescriptor.GetProperties(itemType)
                End If
            Next
            If list.Count > 0 AndAlso list(0) IsNot Nothing Then Return TypeDescriptor.GetProperties(list(0))
            Return Nothing
        End Function

        ''' <summary>The data field with this name (any case), or Nothing.</summary>
        Friend Function FindField(ByVal name As String) As PropertyDescriptor
            If _fields Is Nothing OrElse String.IsNullOrEmpty(name) Then Return Nothing
            Return _fields.Find(name, True)
        End Function

        Private Function ColumnForField(ByVal field As String) As GridViewDataColumn
            For Each c As GridViewDataColumn In _columns
                If String.Equals(c.FieldName, field, StringComparison.OrdinalIgnoreCase) Then Return c
            Next
            Return Nothing
        End Function

        Private Sub GenerateColumns()
            If _fields Is Nothing Then Return
            For Each pd As PropertyDescriptor In _fields
                If ColumnForField(pd.Name) IsNot Nothing OrElse _columns.Contains(pd.Name) Then Continue For
                Dim t As Type = If(Nullable.GetUnderlyingType(pd.PropertyType), pd.PropertyType)
                Dim col As GridViewDataColumn
                If t Is GetType(Boolean) Then
                    col = New GridViewCheckBoxColumn(pd.Name)
                ElseIf GetType(Image).IsAssignableFrom(t) OrElse t Is GetType(Byte()) Then
                    col = New GridViewImageColumn(pd.Name)
                ElseIf t Is GetType(DateTime) Then
                    col = New GridViewDateTimeColumn(pd.Name)
                ElseIf IsNumericType(t) Then
                    col = New GridViewDecimalColumn(pd.Name)
                Else
                    col = New GridViewTextBoxColumn(pd.Name)
                End If
                col.DataType = t
                col.IsAutoGenerated = True
                col.ReadOnly = pd.IsReadOnly
                _columns.Add(col)
            Next
        End Sub

        Private Sub SetColumnDataTypes()
            For Each c As GridViewDataColumn In _columns
                Dim pd As PropertyDescriptor = FindField(c.FieldName)
                If pd IsNot Nothing Then c.DataType = If(Nullable.GetUnderlyingType(pd.PropertyType), pd.PropertyType)
            Next
        End Sub

        Friend Shared Function IsNumericType(ByVal t As Type) As Boolean
            Select Case Type.GetTypeCode(t)
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return True
            End Select
            Return False
        End Function

        Private Sub List_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            Select Case e.ListChangedType
                Case ListChangedType.ItemChanged
                    _viewDirty = True
                    OnRowsChanged(NotifyCollectionChangedAction.ItemChanged, e.NewIndex)
                Case ListChangedType.ItemAdded
                    MarkRowsDirty()
                    OnRowsChanged(NotifyCollectionChangedAction.Add, e.NewIndex)
                Case ListChangedType.ItemDeleted
                    MarkRowsDirty()
                    OnRowsChanged(NotifyCollectionChangedAction.Remove, e.NewIndex)
                Case ListChangedType.ItemMoved
                    MarkRowsDirty()
                    OnRowsChanged(NotifyCollectionChangedAction.Move, e.NewIndex)
                Case ListChangedType.Reset
                    MarkRowsDirty()
                    OnRowsChanged(NotifyCollectionChangedAction.Reset, -1)
                Case Else
                    ' A field added to or removed from the table after binding.
                    _fields = GetFields(_list)
                    If AutoGenerateColumns Then
                        For i As Integer = _columns.Count - 1 To 0 Step -1
                            If _columns(i).IsAutoGenerated AndAlso FindField(_columns(i).FieldName) Is Nothing Then _columns.RemoveAt(i)
                        Next
                        GenerateColumns()
                    End If
                    SetColumnDataTypes()
                    MarkRowsDirty()
                    OnColumnsChanged()
            End Select
        End Sub

        Friend Sub MarkRowsDirty()
            _rowsDirty = True
            _viewDirty = True
        End Sub

        ''' <summary>Takes in the data source's current rows, keeping the row objects of items still there.</summary>
        Friend Sub SyncRows()
            If Not _rowsDirty OrElse _syncing Then Return
            _syncing = True
            Try
                _rowsDirty = False
                If _list Is Nothing Then Return
                If _fields Is Nothing Then _fields = GetFields(_list)
                Dim old As New Dictionary(Of Object, GridViewRowInfo)
                For Each r As GridViewRowInfo In _rows.InnerList
                    If r.DataBoundItem IsNot Nothing Then
                        Dim k As Object = KeyOf(r.DataBoundItem)
                        If Not old.ContainsKey(k) Then old.Add(k, r)
                    End If
                Next
                Dim fresh As New List(Of GridViewRowInfo)(_list.Count)
                For i As Integer = 0 To _list.Count - 1
                    Dim item As Object = _list(i)
                    Dim row As GridViewRowInfo = Nothing
                    If item IsNot Nothing AndAlso old.TryGetValue(KeyOf(item), row) Then
                        row.SetDataBoundItem(item)
                        old.Remove(KeyOf(item))
                    Else
                        row = New GridViewDataRowInfo(Me, item)
                    End If
                    fresh.Add(row)
                Next
                _rows.InnerList = fresh
                _viewDirty = True
            Finally
                _syncing = False
            End Try
        End Sub

        Private Shared Function KeyOf(ByVal item As Object) As Object
            If TypeOf item Is DataRowView Then Return DirectCast(item, DataRowView).Row
            Return item
        End Function
#End Region

#Region "View"
        ''' <summary>Filters, sorts and groups the rows when something changed since last time.</summary>
        Friend Sub EnsureView()
            SyncRows()
            If Not _viewDirty Then Return
            _viewDirty = False

            Dim shown As New List(Of GridViewRowInfo)
            For Each r As GridViewRowInfo In _rows.InnerList
                If PassesFilter(r) Then shown.Add(r)
            Next

            If _sortDescriptors.Count > 0 Then
                shown = shown.OrderBy(Function(r) r, New RowComparer(_sortDescriptors)).ToList()
            End If

            _groups.Clear()
            If _groupDescriptors.Count > 0 AndAlso _enableGrouping Then
                Dim top As List(Of DataGroup) = BuildGroups(shown, 0, Nothing, "")
                _childRows = New List(Of GridViewRowInfo)
                _viewDataRows = New List(Of GridViewRowInfo)
                For Each g As DataGroup In top
                    _groups.Add(g)
                    _childRows.Add(g.GroupRow)
                    _viewDataRows.AddRange(g.DataRows)
                Next
            Else
                _childRows = shown
                _viewDataRows = shown
            End If
        End Sub

        ''' <summary>The data rows as shown, in order (group rows left out).</summary>
        Friend Function GetViewDataRows() As List(Of GridViewRowInfo)
            EnsureView()
            Return _viewDataRows
        End Function

        ''' <summary>The filter row of the template (one object, so its cells keep their text).</summary>
        Friend ReadOnly Property FilterRow As GridViewFilteringRowInfo
            Get
                If _filterRow Is Nothing Then _filterRow = New GridViewFilteringRowInfo(Me)
                Return _filterRow
            End Get
        End Property

        Private Function PassesFilter(ByVal r As GridViewRowInfo) As Boolean
            If Not _enableFiltering Then Return True
            For Each c As GridViewDataColumn In _columns
                If c.FilterText.Length = 0 Then Continue For
                Dim text As String = c.FormatValue(r.GetCellValue(c))
                If text.IndexOf(c.FilterText, StringComparison.CurrentCultureIgnoreCase) < 0 Then Return False
            Next
            Return True
        End Function

        Private Function BuildGroups(ByVal rows As List(Of GridViewRowInfo), ByVal level As Integer, ByVal parent As DataGroup, ByVal path As String) As List(Of DataGroup)
            ' Only the first entry of this level's GroupNames sets the group key and its
            ' direction, so a GroupDescriptor that names several fields groups by the first field
            ' alone. In Telerik, all the names of one GroupDescriptor together make the key of a
            ' single group level.
            Dim sd As SortDescriptor = _groupDescriptors(level).GroupNames(0)
            Dim prop As String = sd.PropertyName
            Dim col As GridViewDataColumn = _columns(prop)
            Dim keys As New List(Of Object)
            Dim members As New Dictionary(Of Object, List(Of GridViewRowInfo))
            Dim nullKey As New Object
            For Each r As GridViewRowInfo In rows
                Dim v As Object = r.GetFieldValue(prop)
                Dim k As Object = If(v Is Nothing OrElse IsDBNull(v), nullKey, v)
                If Not members.ContainsKey(k) Then
                    members.Add(k, New List(Of GridViewRowInfo))
                    keys.Add(k)
                End If
                members(k).Add(r)
            Next
            Dim cmp As New ValueComparer()
            keys = keys.OrderBy(Function(k) If(k Is nullKey, Nothing, k), cmp).ToList()
            If sd.Direction = ListSortDirection.Descending Then keys.Reverse()

            Dim result As New List(Of DataGroup)
            For Each k As Object In keys
                Dim value As Object = If(k Is nullKey, Nothing, k)
                Dim g As New DataGroup With {.Key = value, .Level = level, .Parent = parent}
                Dim caption As String = If(col IsNot Nothing, col.HeaderText, prop)
                Dim valueText As String = If(col IsNot Nothing, col.FormatValue(value), Convert.ToString(value))
                g.Header = caption & ": " & valueText
                Dim groupPath As String = path & "/" & valueText
                g.GroupRow = New GridViewGroupRowInfo(Me, g)
                Dim expanded As Boolean
                If _groupExpanded.TryGetValue(groupPath, expanded) Then g.GroupRow.SetExpandedSilently(expanded)
                g.GroupRow.GroupPath = groupPath
                If level < _groupDescriptors.Count - 1 Then
                    For Each sg As DataGroup In BuildGroups(members(k), level + 1, g, groupPath)
                        g.Groups.Add(sg)
                        g.ChildRowList.Add(sg.GroupRow)
                        g.DataRows.AddRange(sg.DataRows)
                    Next
                Else
                    g.ChildRowList.AddRange(members(k))
                    g.DataRows.AddRange(members(k))
                End If
                result.Add(g)
            Next
            Return result
        End Function

        ''' <summary>Remembers whether a group is open, so it stays so when the rows are grouped again.</summary>
        Friend Sub RememberGroupExpanded(ByVal row As GridViewGroupRowInfo)
            If row.GroupPath IsNot Nothing Then _groupExpanded(row.GroupPath) = row.IsExpanded
        End Sub

        ''' <summary>The child rows a data row has through the grid's relations.</summary>
        Friend Function GetRelatedChildRows(ByVal parentRow As GridViewRowInfo) As List(Of GridViewRowInfo)
            Dim result As New List(Of GridViewRowInfo)
            Dim grid As RadGridView = GridOwner
            If grid Is Nothing Then Return result
            For Each rel As GridViewRelation In grid.Relations
                If rel.ParentTemplate IsNot Me OrElse rel.ChildTemplate Is Nothing Then Continue For
                For Each child As GridViewRowInfo In rel.ChildTemplate.GetViewDataRows()
                    Dim match As Boolean = True
                    For i As Integer = 0 To Math.Min(rel.ParentColumnNames.Count, rel.ChildColumnNames.Count) - 1
                        Dim pv As Object = parentRow.GetFieldValue(rel.ParentColumnNames(i))
                        Dim cv As Object = child.GetFieldValue(rel.ChildColumnNames(i))
                        If ValueComparer.CompareValues(pv, cv) <> 0 Then
                            match = False
                            Exit For
                        End If
                    Next
                    If match Then result.Add(child)
                Next
            Next
            Return result
        End Function

        ''' <summary>Orders rows by the sort descriptors, the first being the main key.</summary>
        Private Class RowComparer
            Implements IComparer(Of GridViewRowInfo)

            Private ReadOnly _sorts As List(Of SortDescriptor)

            Public Sub New(ByVal sorts As IEnumerable(Of SortDescriptor))
                _sorts = sorts.ToList()
            End Sub

            Public Function Compare(ByVal x As GridViewRowInfo, ByVal y As GridViewRowInfo) As Integer Implements IComparer(Of GridViewRowInfo).Compare
                For Each s As SortDescriptor In _sorts
                    Dim c As Integer = ValueComparer.CompareValues(x.GetFieldValue(s.PropertyName), y.GetFieldValue(s.PropertyName))
                    If c <> 0 Then Return If(s.Direction = ListSortDirection.Descending, -c, c)
                Next
                Return 0
            End Function
        End Class
#End Region

#Region "Changes"
        ''' <summary>Columns or how they show changed: the grid rebuilds its columns.</summary>
        Friend Sub OnColumnsChanged()
            _viewDirty = True
            Dim grid As RadGridView = GridOwner
            If grid IsNot Nothing Then grid.RequestRefresh(True)
        End Sub

        ''' <summary>Which rows show, or their values, changed.</summary>
        Friend Sub OnViewChanged()
            _viewDirty = True
            Dim grid As RadGridView = GridOwner
            If grid IsNot Nothing Then grid.RequestRefresh(False)
        End Sub

        Friend Sub OnRowsChanged(ByVal action As NotifyCollectionChangedAction, ByVal index As Integer)
            _viewDirty = True
            Dim grid As RadGridView = GridOwner
            If grid IsNot Nothing Then
                grid.RequestRefresh(False)
                grid.RaiseRowsChanged(New GridViewCollectionChangedEventArgs(Me, action, index))
            End If
        End Sub

        Private Sub GroupDescriptors_Changed(ByVal sender As Object, ByVal e As EventArgs)
            OnViewChanged()
            Dim grid As RadGridView = GridOwner
            If grid IsNot Nothing Then grid.RaiseGroupByChanged(New GridViewCollectionChangedEventArgs(Me, NotifyCollectionChangedAction.Reset, -1))
        End Sub
#End Region

#Region "Sizing"
        ''' <summary>Sizes every shown column to its header and cells.</summary>
        Public Sub BestFitColumns()
            For Each c As GridViewDataColumn In _columns.ToList()
                If c.IsVisible Then BestFitColumn(c)
            Next
        End Sub

        Friend Sub BestFitColumn(ByVal column As GridViewColumn)
            Dim grid As RadGridView = GridOwner
            Dim font As Font = If(grid IsNot Nothing, grid.Font, Control.DefaultFont)
            Dim dc As GridViewDataColumn = TryCast(column, GridViewDataColumn)
            Dim width As Integer = TextRenderer.MeasureText(If(column.HeaderText, ""), font).Width + 20
            If TypeOf column Is GridViewImageColumn OrElse TypeOf column Is GridViewCheckBoxColumn Then
                width = Math.Max(width, 30)
            ElseIf dc IsNot Nothing Then
                Dim n As Integer = 0
                For Each r As GridViewRowInfo In GetViewDataRows()
                    Dim text As String = dc.FormatValue(r.GetCellValue(column))
                    If text.Length > 0 Then
                        If dc.WrapText AndAlso text.Length > 60 Then text = text.Substring(0, 60)
                        width = Math.Max(width, TextRenderer.MeasureText(text, font).Width + 12)
                    End If
                    n += 1
                    If n >= 2000 Then Exit For
                Next
            End If
            column.Width = width
        End Sub
#End Region

#Region "ISupportInitialize"
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
#End Region

    End Class

    ''' <summary>The top template of a grid.</summary>
    Partial Public Class MasterGridViewTemplate
        Inherits GridViewTemplate

        Friend Sub New(ByVal owner As RadGridView)
            Me.Owner = owner
        End Sub
    End Class

    ''' <summary>The child templates of a template.</summary>
    Partial Public Class GridViewTemplateCollection
        Inherits Collection(Of GridViewTemplate)

        Private ReadOnly _owner As GridViewTemplate

        Friend Sub New(ByVal owner As GridViewTemplate)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As GridViewTemplate)
            item.SetParent(_owner)
            MyBase.InsertItem(index, item)
            _owner.OnColumnsChanged()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Items(index).SetParent(Nothing)
            MyBase.RemoveItem(index)
            _owner.OnColumnsChanged()
        End Sub
    End Class

    ''' <summary>
    ''' Joins a child template to its parent: a child row belongs to a parent row when the values
    ''' of ChildColumnNames equal those of ParentColumnNames.
    ''' </summary>
    Partial Public Class GridViewRelation
        Public Property ParentTemplate As GridViewTemplate
        Public Property ChildTemplate As GridViewTemplate
        Public Property RelationName As String = ""
        Public ReadOnly Property ParentColumnNames As New System.Collections.Specialized.StringCollection
        Public ReadOnly Property ChildColumnNames As New System.Collections.Specialized.StringCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal parentTemplate As GridViewTemplate)
            Me.ParentTemplate = parentTemplate
        End Sub

        Public Sub New(ByVal parentTemplate As GridViewTemplate, ByVal childTemplate As GridViewTemplate)
            Me.ParentTemplate = parentTemplate
            Me.ChildTemplate = childTemplate
        End Sub
    End Class

    ''' <summary>The relations of a grid.</summary>
    Partial Public Class GridViewRelationCollection
        Inherits Collection(Of GridViewRelation)

        Private ReadOnly _owner As RadGridView

        Friend Sub New(ByVal owner As RadGridView)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As GridViewRelation)
            MyBase.InsertItem(index, item)
            _owner.OnRelationsChanged()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            _owner.OnRelationsChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _owner.OnRelationsChanged()
        End Sub
    End Class

    ''' <summary>Compares cell values: empty first, numbers as numbers, the rest by their text.</summary>
    Friend Class ValueComparer
        Implements IComparer(Of Object)

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer(Of Object).Compare
            Return CompareValues(x, y)
        End Function

        Public Shared Function CompareValues(ByVal x As Object, ByVal y As Object) As Integer
            Dim xNull As Boolean = x Is Nothing OrElse IsDBNull(x)
            Dim yNull As Boolean = y Is Nothing OrElse IsDBNull(y)
            If xNull OrElse yNull Then Return If(xNull, 0, 1) - If(yNull, 0, 1)
            If x.GetType() Is y.GetType() AndAlso TypeOf x Is IComparable Then
                If TypeOf x Is String Then Return String.Compare(CStr(x), CStr(y), StringComparison.CurrentCulture)
                Return DirectCast(x, IComparable).CompareTo(y)
            End If
            If GridViewTemplate.IsNumericType(x.GetType()) AndAlso GridViewTemplate.IsNumericType(y.GetType()) Then
                Return Convert.ToDouble(x).CompareTo(Convert.ToDouble(y))
            End If
            Return String.Compare(x.ToString(), y.ToString(), StringComparison.CurrentCulture)
        End Function
    End Class

End Namespace
