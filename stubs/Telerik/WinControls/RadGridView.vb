' Stand-in for Telerik UI for WinForms (Telerik.WinControls.UI.RadGridView), which can't be had
' here. Written from the project's callers: the grid is a panel hosting a WinForms DataGridView in
' virtual mode, which shows the master template's rows as its model gives them (filter row, group
' rows, data rows, summary rows) and hands clicks, edits and formatting back as Telerik's events.
' A grid with relations shows the child rows of its current row in a second DataGridView below.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.Data

Namespace Telerik.WinControls.UI

#Region "Elements"
    ''' <summary>An element with text and an image (what formatting handlers change on a cell).</summary>
    Partial Public Class LightVisualElement
        Inherits RadElement

        Public Property Image As Image
        Public Property TextAlignment As ContentAlignment = ContentAlignment.MiddleLeft
        ''' <summary>
        ''' Handlers may set this, but the formatting handler never reads it back, so it changes
        ''' nothing on screen; on Telerik's element it lays the content out right to left.
        ''' </summary>
        Public Property RightToLeft As Boolean
    End Class

    ''' <summary>A cell on screen, as the formatting events give it.</summary>
    Partial Public Class GridCellElement
        Inherits LightVisualElement

        Private ReadOnly _row As GridViewRowInfo
        Private ReadOnly _column As GridViewColumn

        ''' <summary>
        ''' A new element is built for each formatting call, so anything a handler sets starts fresh
        ''' every time. Telerik reuses its cell elements as the grid scrolls, so there a style set
        ''' for one cell stays on for other cells unless the handler resets it.
        ''' </summary>
        Friend Sub New(ByVal row As GridViewRowInfo, ByVal column As GridViewColumn)
            _row = row
            _column = column
            If column IsNot Nothing Then TextAlignment = column.TextAlignment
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

        Public ReadOnly Property RowIndex As Integer
            Get
                Return If(_row Is Nothing, -1, _row.Index)
            End Get
        End Property

        Public ReadOnly Property ColumnIndex As Integer
            Get
                Return If(_column Is Nothing, -1, _column.Index)
            End Get
        End Property

        ''' <summary>The cell's value; setting it writes the row.</summary>
        Public Overridable Property Value As Object
            Get
                If _row Is Nothing OrElse _column Is Nothing Then Return Nothing
                Return _row.GetCellValue(_column)
            End Get
            Set(ByVal value As Object)
                If _row IsNot Nothing AndAlso _column IsNot Nothing Then _row.SetCellValue(_column, value)
            End Set
        End Property
    End Class

    ''' <summary>A data cell.</summary>
    Partial Public Class GridDataCellElement
        Inherits GridCellElement

        Friend Sub New(ByVal row As GridViewRowInfo, ByVal column As GridViewColumn)
            MyBase.New(row, column)
        End Sub
    End Class

    ''' <summary>A cell of a summary row.</summary>
    Partial Public Class GridSummaryCellElement
        Inherits GridCellElement

        Friend Sub New(ByVal row As GridViewRowInfo, ByVal column As GridViewColumn)
            MyBase.New(row, column)
        End Sub
    End Class

    ''' <summary>A cell of the filter row.</summary>
    Partial Public Class GridFilterCellElement
        Inherits GridCellElement

        Friend Sub New(ByVal row As GridViewRowInfo, ByVal column As GridViewColumn)
            MyBase.New(row, column)
        End Sub
    End Class

    ''' <summary>A scroll bar of the table; it tells whether the grid's bar shows and its size.</summary>
    Partial Public Class RadScrollBarElement
        Inherits RadElement

        Private ReadOnly _grid As RadGridView

        Friend Sub New(ByVal grid As RadGridView)
            _grid = grid
        End Sub

        Private Function Bar() As ScrollBar
            For Each c As Control In _grid.MainView.Dgv.Controls
                If TypeOf c Is VScrollBar Then Return DirectCast(c, ScrollBar)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' A value set here is stored on the base element, but the getter never reads it and the
        ''' DataGridView's bar is not touched, so setting Collapsed does not hide the bar as it does
        ''' on Telerik's element.
        ''' </summary>
        Public Overrides Property Visibility As ElementVisibility
            Get
                Dim b As ScrollBar = Bar()
                Return If(b IsNot Nothing AndAlso b.Visible, ElementVisibility.Visible, ElementVisibility.Collapsed)
            End Get
            Set(ByVal value As ElementVisibility)
                MyBase.Visibility = value
            End Set
        End Property

        Public Overrides ReadOnly Property Size As Size
            Get
                Dim b As ScrollBar = Bar()
                If b IsNot Nothing Then Return b.Size
                Return New Size(SystemInformation.VerticalScrollBarWidth, _grid.Height)
            End Get
        End Property

        Public ReadOnly Property Value As Integer
            Get
                Dim b As ScrollBar = Bar()
                Return If(b Is Nothing, 0, b.Value)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The table of a grid: its row and header heights, the row header width, the text it shows
    ''' when it has no rows, and its scroll bars.
    ''' </summary>
    Partial Public Class GridTableElement
        Inherits RadElement

        Private ReadOnly _grid As RadGridView
        Private _text As String = ""
        Private _rowHeight As Integer = 24
        Private _tableHeaderHeight As Integer = 28
        Private _rowHeaderColumnWidth As Integer = 25
        Private ReadOnly _vScroll As RadScrollBarElement

        Friend Sub New(ByVal grid As RadGridView)
            _grid = grid
            _vScroll = New RadScrollBarElement(grid)
        End Sub

        ''' <summary>Shown in the middle of the table while it has no rows.</summary>
        Public Overrides Property Text As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = If(value, "")
                _grid.MainView.Dgv.Invalidate()
            End Set
        End Property

        Public Property RowHeight As Integer
            Get
                Return _rowHeight
            End Get
            Set(ByVal value As Integer)
                _rowHeight = value
                _grid.RequestRefresh(True)
            End Set
        End Property

        Public Property TableHeaderHeight As Integer
            Get
                Return _tableHeaderHeight
            End Get
            Set(ByVal value As Integer)
                _tableHeaderHeight = value
                _grid.RequestRefresh(True)
            End Set
        End Property

        Public Property RowHeaderColumnWidth As Integer
            Get
                Return _rowHeaderColumnWidth
            End Get
            Set(ByVal value As Integer)
                _rowHeaderColumnWidth = value
                _grid.RequestRefresh(True)
            End Set
        End Property

        Public ReadOnly Property VScrollBar As RadScrollBarElement
            Get
                Return _vScroll
            End Get
        End Property

        Public ReadOnly Property ViewTemplate As GridViewTemplate
            Get
                Return _grid.MasterTemplate
            End Get
        End Property
    End Class

    ''' <summary>The grid's main element; it holds the table.</summary>
    Partial Public Class RadGridViewElement
        Inherits RadElement

        Private ReadOnly _table As GridTableElement

        Friend Sub New(ByVal grid As RadGridView, ByVal table As GridTableElement)
            MyBase.New(grid)
            _table = table
        End Sub

        Public ReadOnly Property TableElement As GridTableElement
            Get
                Return _table
            End Get
        End Property
    End Class

    ''' <summary>The table view (the only view the stand-in draws).</summary>
    Partial Public Class TableViewDefinition
    End Class
#End Region

#Region "Event arguments"
    ''' <summary>A cell of the grid: its row and column, and their positions (-1 for header cells).</summary>
    Partial Public Class GridViewCellEventArgsBase
        Inherits EventArgs

        Private ReadOnly _row As GridViewRowInfo
        Private ReadOnly _column As GridViewColumn
        Private ReadOnly _rowIndex As Integer
        Private ReadOnly _columnIndex As Integer

        Public Sub New(ByVal row As GridViewRowInfo, ByVal column As GridViewColumn)
            _row = row
            _column = column
            _rowIndex = If(row Is Nothing, -1, row.Index)
            _columnIndex = If(column Is Nothing, -1, column.Index)
        End Sub

        Public ReadOnly Property Row As GridViewRowInfo
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Column As GridViewColumn
            Get
                Return _column
            End Get
        End Property

        Public ReadOnly Property RowIndex As Integer
            Get
                Return _rowIndex
            End Get
        End Property

        Public ReadOnly Property ColumnIndex As Integer
            Get
                Return _columnIndex
            End Get
        End Property
    End Class

    ''' <summary>A click or an edit of a cell.</summary>
    Partial Public Class GridViewCellEventArgs
        Inherits GridViewCellEventArgsBase

        Public Sub New(ByVal row As GridViewRowInfo, ByVal column As GridViewColumn, ByVal editor As Object)
            MyBase.New(row, column)
            ActiveEditor = editor
        End Sub

        Public ReadOnly Property ActiveEditor As Object

        ''' <summary>The cell's value.</summary>
        Public ReadOnly Property Value As Object
            Get
                If Row Is Nothing OrElse Column Is Nothing Then Return Nothing
                Return Row.GetCellValue(Column)
            End Get
        End Property
    End Class

    ''' <summary>The cell about to be drawn: handlers change its Text, alignment, colours.</summary>
    Partial Public Class CellFormattingEventArgs
        Inherits GridViewCellEventArgsBase

        Private ReadOnly _cellElement As GridCellElement

        Public Sub New(ByVal cellElement As GridCellElement)
            MyBase.New(cellElement.RowInfo, cellElement.ColumnInfo)
            _cellElement = cellElement
        End Sub

        Public ReadOnly Property CellElement As GridCellElement
            Get
                Return _cellElement
            End Get
        End Property
    End Class

    ''' <summary>A row about to be shown; handlers set its RowInfo.MinHeight and such.</summary>
    Partial Public Class GridViewCreateRowEventArgs
        Inherits EventArgs

        Public Sub New(ByVal rowInfo As GridViewRowInfo)
            Me.RowInfo = rowInfo
        End Sub

        Public ReadOnly Property RowInfo As GridViewRowInfo
    End Class

    ''' <summary>A change of a template's rows or groups.</summary>
    Partial Public Class GridViewCollectionChangedEventArgs
        Inherits NotifyCollectionChangedEventArgs

        Public Sub New(ByVal template As GridViewTemplate, ByVal action As NotifyCollectionChangedAction, ByVal index As Integer)
            MyBase.New(action, Nothing, index, Nothing, index)
            GridViewTemplate = template
        End Sub

        Public ReadOnly Property GridViewTemplate As GridViewTemplate
    End Class

    ''' <summary>The grid's context menu is about to open; Cancel keeps it shut.</summary>
    Partial Public Class ContextMenuOpeningEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal provider As Object, ByVal menu As ContextMenuStrip)
            ContextMenuProvider = provider
            ContextMenu = menu
        End Sub

        Public ReadOnly Property ContextMenuProvider As Object
        Public Property ContextMenu As ContextMenuStrip
    End Class

    Public Delegate Sub GridViewCellEventHandler(ByVal sender As Object, ByVal e As GridViewCellEventArgs)
    Public Delegate Sub CellFormattingEventHandler(ByVal sender As Object, ByVal e As CellFormattingEventArgs)
    Public Delegate Sub GridViewCreateRowEventHandler(ByVal sender As Object, ByVal e As GridViewCreateRowEventArgs)
    Public Delegate Sub GridViewCollectionChangedEventHandler(ByVal sender As Object, ByVal e As GridViewCollectionChangedEventArgs)
    Public Delegate Sub ContextMenuOpeningEventHandler(ByVal sender As Object, ByVal e As ContextMenuOpeningEventArgs)
#End Region

#Region "RadGridView"
    ''' <summary>
    ''' A data grid. Its model is MasterTemplate (columns, rows, sorting, grouping); what shows is a
    ''' DataGridView that the grid refills after each change (once per message loop turn, or at
    ''' EndUpdate).
    ''' </summary>
    <DefaultEvent("CellClick")>
    Partial Public Class RadGridView
        Inherits Panel
        Implements ISupportInitialize

        Private ReadOnly _master As MasterGridViewTemplate
        Private ReadOnly _relations As GridViewRelationCollection
        Private ReadOnly _root As RootRadElement
        Private ReadOnly _table As GridTableElement
        Private ReadOnly _gridElement As RadGridViewElement
        Friend ReadOnly MainView As GridViewBinder
        Private _detailView As GridViewBinder
        Private _splitter As Splitter

        Private _currentRow As GridViewRowInfo
        Private _masterCurrentRow As GridViewRowInfo
        Private _currentColumn As GridViewColumn
        Private _checkCurrent As Boolean
        Private _updateCount As Integer
        Private _pendingStructure As Boolean
        Private _refreshPosted As Boolean
        Friend IgnoreColumnChanges As Boolean

        Public Event CellClick As GridViewCellEventHandler
        Public Event CellEndEdit As GridViewCellEventHandler
        Public Event ValueChanged As EventHandler
        Public Event CellFormatting As CellFormattingEventHandler
        Public Event ViewCellFormatting As CellFormattingEventHandler
        Public Event CreateRow As GridViewCreateRowEventHandler
        Public Event RowsChanged As GridViewCollectionChangedEventHandler
        Public Event GroupByChanged As GridViewCollectionChangedEventHandler
        Public Event ContextMenuOpening As ContextMenuOpeningEventHandler
        Public Event ColumnWidthChanged As ColumnWidthChangedEventHandler

        Public Sub New()
            _master = New MasterGridViewTemplate(Me)
            _relations = New GridViewRelationCollection(Me)
            _root = New RootRadElement(Me)
            _table = New GridTableElement(Me)
            _gridElement = New RadGridViewElement(Me, _table)
            MainView = New GridViewBinder(Me, _master, False)
            Controls.Add(MainView.Dgv)
            Size = New Size(240, 150)
        End Sub

#Region "Model"
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property MasterTemplate As MasterGridViewTemplate
            Get
                Return _master
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property Columns As GridViewColumnCollection
            Get
                Return _master.Columns
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property Rows As GridViewRowCollection
            Get
                Return _master.Rows
            End Get
        End Property

        ''' <summary>The rows as shown (filtered, sorted; the top group rows when grouped).</summary>
        <Browsable(False)>
        Public ReadOnly Property ChildRows As IList(Of GridViewRowInfo)
            Get
                Return _master.ChildRows
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property Groups As DataGroupCollection
            Get
                Return _master.Groups
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property SortDescriptors As SortDescriptorCollection
            Get
                Return _master.SortDescriptors
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property GroupDescriptors As GroupDescriptorCollection
            Get
                Return _master.GroupDescriptors
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property Templates As GridViewTemplateCollection
            Get
                Return _master.Templates
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property Relations As GridViewRelationCollection
            Get
                Return _relations
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property SummaryRowsBottom As GridViewSummaryRowItemCollection
            Get
                Return _master.SummaryRowsBottom
            End Get
        End Property

        <DefaultValue(CType(Nothing, Object)), AttributeProvider(GetType(IListSource))>
        Public Property DataSource As Object
            Get
                Return _master.DataSource
            End Get
            Set(ByVal value As Object)
                _master.DataSource = value
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return _master.DataMember
            End Get
            Set(ByVal value As String)
                _master.DataMember = value
            End Set
        End Property

        ''' <summary>The number of data rows.</summary>
        <Browsable(False)>
        Public ReadOnly Property RowCount As Integer
            Get
                Return _master.Rows.Count
            End Get
        End Property

        Public Sub BestFitColumns()
            _master.BestFitColumns()
        End Sub
#End Region

#Region "Behaviour (the master template's)"
        Public Property AutoGenerateColumns As Boolean
            Get
                Return _master.AutoGenerateColumns
            End Get
            Set(ByVal value As Boolean)
                _master.AutoGenerateColumns = value
            End Set
        End Property

        ''' <summary>
        ''' The DataGridView is built with user adding turned off, and DisplayRows lists no new-row
        ''' line, so True shows no "click here to add a new row" line as Telerik's grid does.
        ''' </summary>
        Public Property AllowAddNewRow As Boolean
            Get
                Return _master.AllowAddNewRow
            End Get
            Set(ByVal value As Boolean)
                _master.AllowAddNewRow = value
            End Set
        End Property

        ''' <summary>
        ''' The DataGridView is built with user deletion turned off, so the Delete key removes no
        ''' row even when this is True, unlike Telerik, which deletes the selected row.
        ''' </summary>
        Public Property AllowDeleteRow As Boolean
            Get
                Return _master.AllowDeleteRow
            End Get
            Set(ByVal value As Boolean)
                _master.AllowDeleteRow = value
            End Set
        End Property

        Public Property AllowEditRow As Boolean
            Get
                Return _master.AllowEditRow
            End Get
            Set(ByVal value As Boolean)
                _master.AllowEditRow = value
            End Set
        End Property

        Public Property AllowColumnResize As Boolean
            Get
                Return _master.AllowColumnResize
            End Get
            Set(ByVal value As Boolean)
                _master.AllowColumnResize = value
            End Set
        End Property

        Public Property AllowAutoSizeColumns As Boolean
            Get
                Return _master.AllowAutoSizeColumns
            End Get
            Set(ByVal value As Boolean)
                _master.AllowAutoSizeColumns = value
            End Set
        End Property

        Public Property EnableFiltering As Boolean
            Get
                Return _master.EnableFiltering
            End Get
            Set(ByVal value As Boolean)
                _master.EnableFiltering = value
            End Set
        End Property

        Public Property EnableSorting As Boolean
            Get
                Return _master.EnableSorting
            End Get
            Set(ByVal value As Boolean)
                _master.EnableSorting = value
            End Set
        End Property

        Public Property EnableGrouping As Boolean
            Get
                Return _master.EnableGrouping
            End Get
            Set(ByVal value As Boolean)
                _master.EnableGrouping = value
            End Set
        End Property

        Public Property EnableAlternatingRowColor As Boolean
            Get
                Return _master.EnableAlternatingRowColor
            End Get
            Set(ByVal value As Boolean)
                _master.EnableAlternatingRowColor = value
            End Set
        End Property

        Public Property AutoExpandGroups As Boolean
            Get
                Return _master.AutoExpandGroups
            End Get
            Set(ByVal value As Boolean)
                _master.AutoExpandGroups = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _master.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                _master.ReadOnly = value
            End Set
        End Property

        Public Property AutoSizeColumnsMode As GridViewAutoSizeColumnsMode
            Get
                Return _master.AutoSizeColumnsMode
            End Get
            Set(ByVal value As GridViewAutoSizeColumnsMode)
                _master.AutoSizeColumnsMode = value
            End Set
        End Property

        ''' <summary>Telerik's "drag a column here to group" strip; kept, the stand-in shows none.</summary>
        Public Property ShowGroupPanel As Boolean = True

        Private _multiSelect As Boolean
        Private _selectionMode As GridViewSelectionMode = GridViewSelectionMode.FullRowSelect

        Public Property MultiSelect As Boolean
            Get
                Return _multiSelect
            End Get
            Set(ByVal value As Boolean)
                _multiSelect = value
                RequestRefresh(True)
            End Set
        End Property

        Public Property SelectionMode As GridViewSelectionMode
            Get
                Return _selectionMode
            End Get
            Set(ByVal value As GridViewSelectionMode)
                _selectionMode = value
                RequestRefresh(True)
            End Set
        End Property

        ''' <summary>
        ''' A plain stored string that the drawing here never reads, so no theme is applied; Telerik
        ''' restyles the grid with the named theme.
        ''' </summary>
        Public Property ThemeName As String = ""

        ''' <summary>
        ''' Only stored: the binder always lays the grid out as a plain table. Telerik changes the
        ''' layout when given another view definition, such as column groups.
        ''' </summary>
        <Browsable(False)>
        Public Property ViewDefinition As Object = New TableViewDefinition()
#End Region

#Region "Elements"
        <Browsable(False)>
        Public ReadOnly Property RootElement As RootRadElement
            Get
                Return _root
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property GridViewElement As RadGridViewElement
            Get
                Return _gridElement
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property TableElement As GridTableElement
            Get
                Return _table
            End Get
        End Property
#End Region

#Region "Current row and editing"
        ''' <summary>The row with the focus; after the data changes it is the first shown row.</summary>
        <Browsable(False)>
        Public Property CurrentRow As GridViewRowInfo
            Get
                If _checkCurrent Then
                    _checkCurrent = False
                    EnsureCurrentRow()
                End If
                Return _currentRow
            End Get
            Set(ByVal value As GridViewRowInfo)
                _checkCurrent = False
                SetCurrentRow(value, True)
            End Set
        End Property

        Friend ReadOnly Property CurrentColumn As GridViewColumn
            Get
                Return _currentColumn
            End Get
        End Property

        ''' <summary>The current cell (current row, current column or the first shown column).</summary>
        <Browsable(False)>
        Public ReadOnly Property CurrentCell As GridDataCellElement
            Get
                Dim row As GridViewRowInfo = CurrentRow
                If row Is Nothing Then Return Nothing
                Dim col As GridViewColumn = _currentColumn
                If col Is Nothing Then col = row.ViewTemplate.Columns.FirstOrDefault(Function(c) c.IsVisible)
                If col Is Nothing Then Return Nothing
                Return New GridDataCellElement(row, col)
            End Get
        End Property

        ''' <summary>The editor of the cell being edited (Nothing when none is).</summary>
        <Browsable(False)>
        Public ReadOnly Property ActiveEditor As Object
            Get
                ' The binder sets this only while a check box cell is toggled, so during a text
                ' cell edit it is Nothing, unlike Telerik, which returns the editor of any cell in
                ' edit mode.
                Return MainView.ActiveEditor
            End Get
        End Property

        Public Function EndEdit() As Boolean
            Return MainView.Dgv.EndEdit()
        End Function

        Private Sub EnsureCurrentRow()
            If _currentRow IsNot Nothing AndAlso _currentRow.ViewTemplate IsNot _master Then Return
            Dim shown As List(Of GridViewRowInfo) = _master.GetViewDataRows()
            If _currentRow IsNot Nothing AndAlso shown.Contains(_currentRow) Then Return
            SetCurrentRow(If(shown.Count > 0, shown(0), Nothing), True)
        End Sub

        Friend Sub SetCurrentRow(ByVal row As GridViewRowInfo, ByVal updateView As Boolean)
            If row Is _currentRow Then Return
            _currentRow = row
            If row IsNot Nothing AndAlso row.ViewTemplate Is _master Then
                _masterCurrentRow = row
                If _detailView IsNot Nothing Then RequestRefresh(False)
            End If
            If updateView Then MainView.SelectRow(row, _currentColumn)
        End Sub

        Friend Sub SetCurrentColumn(ByVal column As GridViewColumn)
            _currentColumn = column
        End Sub

        ''' <summary>The master row whose child rows the detail view shows.</summary>
        Friend ReadOnly Property MasterCurrentRow As GridViewRowInfo
            Get
                Return _masterCurrentRow
            End Get
        End Property
#End Region

#Region "Refresh"
        Public Sub BeginUpdate()
            _updateCount += 1
        End Sub

        Public Sub EndUpdate()
            If _updateCount > 0 Then _updateCount -= 1
            If _updateCount = 0 Then RequestRefresh(True)
        End Sub

        ''' <summary>Asks for the DataGridView to be refilled on the next turn of the message loop.</summary>
        Friend Sub RequestRefresh(ByVal rebuild As Boolean)
            If IgnoreColumnChanges AndAlso rebuild Then Return
            _pendingStructure = _pendingStructure OrElse rebuild
            _checkCurrent = True
            If _updateCount > 0 OrElse Not IsHandleCreated OrElse _refreshPosted Then Return
            _refreshPosted = True
            BeginInvoke(New MethodInvoker(AddressOf DoRefresh))
        End Sub

        Private Sub DoRefresh()
            _refreshPosted = False
            If _updateCount > 0 OrElse IsDisposed Then Return
            Dim rebuild As Boolean = _pendingStructure
            _pendingStructure = False
            If _checkCurrent Then
                _checkCurrent = False
                EnsureCurrentRow()
            End If
            MainView.Refresh(rebuild)
            If _detailView IsNot Nothing Then
                Dim rel As GridViewRelation = _relations.FirstOrDefault(Function(r) r.ParentTemplate Is _master)
                _detailView.Template = If(rel Is Nothing, Nothing, rel.ChildTemplate)
                _detailView.Refresh(True)
            End If
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            _pendingStructure = True
            DoRefresh()
        End Sub

        ''' <summary>A grid with relations gets a second table below for the current row's child rows.</summary>
        Friend Sub OnRelationsChanged()
            ' Telerik nests child rows under an expander in each parent row. Here the whole grid
            ' gets one detail table, created once on the first relation and never removed, and it
            ' follows the master's current row.
            If _relations.Count > 0 AndAlso _detailView Is Nothing Then
                _detailView = New GridViewBinder(Me, Nothing, True)
                _detailView.Dgv.Dock = DockStyle.Bottom
                _detailView.Dgv.Height = Math.Max(80, Height * 2 \ 5)
                _splitter = New Splitter With {.Dock = DockStyle.Bottom, .Height = 4}
                Controls.Add(_splitter)
                Controls.Add(_detailView.Dgv)
            End If
            RequestRefresh(True)
        End Sub

        Protected Overrides Sub OnRightToLeftChanged(ByVal e As EventArgs)
            MyBase.OnRightToLeftChanged(e)
            RequestRefresh(True)
        End Sub

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            MainView.Dgv.BackgroundColor = BackColor
        End Sub
#End Region

#Region "Raising events"
        Friend Sub RaiseCellClick(ByVal e As GridViewCellEventArgs)
            RaiseEvent CellClick(Me, e)
        End Sub

        Friend Sub RaiseCellEndEdit(ByVal e As GridViewCellEventArgs)
            RaiseEvent CellEndEdit(Me, e)
        End Sub

        Friend Sub RaiseValueChanged(ByVal sender As Object)
            RaiseEvent ValueChanged(sender, EventArgs.Empty)
        End Sub

        Friend ReadOnly Property HasCellFormattingHandlers As Boolean
            Get
                Return CellFormattingEvent IsNot Nothing OrElse ViewCellFormattingEvent IsNot Nothing
            End Get
        End Property

        Friend Sub RaiseCellFormatting(ByVal e As CellFormattingEventArgs, ByVal dataCell As Boolean)
            If dataCell Then RaiseEvent CellFormatting(Me, e)
            RaiseEvent ViewCellFormatting(Me, e)
        End Sub

        Friend Sub RaiseCreateRow(ByVal e As GridViewCreateRowEventArgs)
            RaiseEvent CreateRow(Me, e)
        End Sub

        Friend ReadOnly Property HasCreateRowHandlers As Boolean
            Get
                Return CreateRowEvent IsNot Nothing
            End Get
        End Property

        Friend Sub RaiseRowsChanged(ByVal e As GridViewCollectionChangedEventArgs)
            RaiseEvent RowsChanged(Me, e)
        End Sub

        Friend Sub RaiseGroupByChanged(ByVal e As GridViewCollectionChangedEventArgs)
            RaiseEvent GroupByChanged(Me, e)
        End Sub

        Friend Sub RaiseContextMenuOpening(ByVal e As ContextMenuOpeningEventArgs)
            RaiseEvent ContextMenuOpening(Me, e)
        End Sub

        Friend Sub RaiseColumnWidthChanged(ByVal e As ColumnWidthChangedEventArgs)
            RaiseEvent ColumnWidthChanged(Me, e)
        End Sub
#End Region

#Region "ISupportInitialize"
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub
#End Region

    End Class
#End Region

#Region "The DataGridView behind a template"
    ''' <summary>
    ''' Shows one template in a DataGridView in virtual mode: it builds the columns from the
    ''' template's shown columns, gives each cell its value and text, and turns the DataGridView's
    ''' clicks and edits into the grid's events.
    ''' </summary>
    Friend Class GridViewBinder
        Friend ReadOnly Grid As RadGridView
        Friend Template As GridViewTemplate
        Friend ReadOnly Dgv As DataGridView
        Private ReadOnly _isDetail As Boolean
        Private _display As New List(Of GridViewRowInfo)
        Private _headerRow As GridViewTableHeaderRowInfo
        Private _suppress As Integer
        Friend ActiveEditor As Object

        Friend Sub New(ByVal grid As RadGridView, ByVal template As GridViewTemplate, ByVal isDetail As Boolean)
            Me.Grid = grid
            Me.Template = template
            _isDetail = isDetail
            Dgv = New BufferedDataGridView()
            With Dgv
                .Dock = DockStyle.Fill
                .VirtualMode = True
                .AutoGenerateColumns = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .AllowUserToOrderColumns = False
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                .BackgroundColor = SystemColors.Window
                .BorderStyle = BorderStyle.None
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
                ' Cells keep dark text whatever ForeColor the grid control is given (as a themed
                ' Telerik grid does).
                .DefaultCellStyle.ForeColor = SystemColors.ControlText
                .DefaultCellStyle.BackColor = SystemColors.Window
                .DefaultCellStyle.SelectionForeColor = SystemColors.HighlightText
                .DefaultCellStyle.SelectionBackColor = SystemColors.Highlight
                .ColumnHeadersDefaultCellStyle.ForeColor = SystemColors.ControlText
            End With
            AddHandler Dgv.CellValueNeeded, AddressOf Dgv_CellValueNeeded
            AddHandler Dgv.CellValuePushed, AddressOf Dgv_CellValuePushed
            AddHandler Dgv.CellFormatting, AddressOf Dgv_CellFormatting
            AddHandler Dgv.CellClick, AddressOf Dgv_CellClick
            AddHandler Dgv.CellContentClick, AddressOf Dgv_CellContentClick
            AddHandler Dgv.CellBeginEdit, AddressOf Dgv_CellBeginEdit
            AddHandler Dgv.CellEndEdit, AddressOf Dgv_CellEndEdit
            AddHandler Dgv.CurrentCellDirtyStateChanged, AddressOf Dgv_CurrentCellDirtyStateChanged
            AddHandler Dgv.CurrentCellChanged, AddressOf Dgv_CurrentCellChanged
            AddHandler Dgv.ColumnHeaderMouseClick, AddressOf Dgv_ColumnHeaderMouseClick
            AddHandler Dgv.ColumnWidthChanged, AddressOf Dgv_ColumnWidthChanged
            AddHandler Dgv.RowPostPaint, AddressOf Dgv_RowPostPaint
            AddHandler Dgv.Paint, AddressOf Dgv_Paint
            AddHandler Dgv.MouseUp, AddressOf Dgv_MouseUp
            AddHandler Dgv.DataError, Sub(s, e) e.ThrowException = False
        End Sub

#Region "Filling"
        ''' <summary>The rows on screen, top to bottom.</summary>
        Friend Function DisplayRows() As List(Of GridViewRowInfo)
            Dim list As New List(Of GridViewRowInfo)
            If Template Is Nothing Then Return list
            If _isDetail Then
                Dim master As GridViewRowInfo = Grid.MasterCurrentRow
                If master IsNot Nothing Then list.AddRange(master.ViewTemplate.GetRelatedChildRows(master))
                Return list
            End If
            If Template.EnableFiltering Then list.Add(Template.FilterRow)
            AddShown(list, Template.ChildRows)
            For Each s As GridViewSummaryRowItem In Template.SummaryRowsBottom
                list.Add(New GridViewSummaryRowInfo(Template, s))
            Next
            Return list
        End Function

        Private Sub AddShown(ByVal list As List(Of GridViewRowInfo), ByVal rows As IList(Of GridViewRowInfo))
            For Each r As GridViewRowInfo In rows
                list.Add(r)
                If TypeOf r Is GridViewGroupRowInfo AndAlso r.IsExpanded Then AddShown(list, r.ChildRows)
            Next
        End Sub

        Friend Sub Refresh(ByVal rebuild As Boolean)
            _suppress += 1
            Try
                Dim firstShown As Integer = If(Dgv.RowCount > 0, Dgv.FirstDisplayedScrollingRowIndex, -1)
                If Dgv.IsCurrentCellInEditMode Then Dgv.CancelEdit()
                Dgv.Rows.Clear()
                If rebuild OrElse Dgv.Columns.Count = 0 Then BuildColumns()
                ApplySettings()
                _display = DisplayRows()
                Dgv.RowCount = If(Dgv.Columns.Count > 0, _display.Count, 0)
                SetRowHeights()
                If firstShown >= 0 AndAlso firstShown < Dgv.RowCount Then
                    Try
                        Dgv.FirstDisplayedScrollingRowIndex = firstShown
                    Catch ex As InvalidOperationException
                    End Try
                End If
                If Not _isDetail Then SelectRow(Grid.CurrentRow, Grid.CurrentColumn)
            Finally
                _suppress -= 1
            End Try
            Dgv.Invalidate()
        End Sub

        Private Sub BuildColumns()
            Grid.IgnoreColumnChanges = True
            Try
                Dgv.Columns.Clear()
                If Template Is Nothing Then Return
                For Each col As GridViewDataColumn In Template.Columns
                    If Not col.IsVisible Then Continue For
                    Dim c As DataGridViewColumn
                    If TypeOf col Is GridViewImageColumn OrElse (col.IsAutoGenerated AndAlso GetType(Image).IsAssignableFrom(col.DataType)) Then
                        Dim ic As New DataGridViewImageColumn()
                        Select Case col.ImageLayout
                            Case ImageLayout.Stretch : ic.ImageLayout = DataGridViewImageCellLayout.Stretch
                            Case ImageLayout.Zoom : ic.ImageLayout = DataGridViewImageCellLayout.Zoom
                            Case Else : ic.ImageLayout = DataGridViewImageCellLayout.Normal
                        End Select
                        ic.DefaultCellStyle.NullValue = Nothing
                        c = ic
                    ElseIf TypeOf col Is GridViewCheckBoxColumn Then
                        c = New DataGridViewCheckBoxColumn() With {.ThreeState = DirectCast(col, GridViewCheckBoxColumn).ThreeState}
                    ElseIf TypeOf col Is GridViewCommandColumn Then
                        Dim cc As GridViewCommandColumn = DirectCast(col, GridViewCommandColumn)
                        c = New DataGridViewButtonColumn() With {.Text = cc.DefaultText, .UseColumnTextForButtonValue = False}
                    Else
                        c = New DataGridViewTextBoxColumn()
                        c.ValueType = GetType(String)
                    End If
                    c.Tag = col
                    c.Name = col.Name
                    c.HeaderText = col.HeaderText
                    c.MinimumWidth = Math.Max(2, col.MinWidth)
                    c.Width = Math.Max(c.MinimumWidth, col.Width)
                    c.FillWeight = Math.Max(1, Math.Min(col.Width, 10000))
                    c.Resizable = If(col.AllowResize AndAlso Template.AllowColumnResize, DataGridViewTriState.True, DataGridViewTriState.False)
                    c.SortMode = If(Template.EnableSorting AndAlso col.AllowSort, DataGridViewColumnSortMode.Programmatic, DataGridViewColumnSortMode.NotSortable)
                    c.ReadOnly = col.ReadOnly
                    c.DefaultCellStyle.Alignment = MapAlignment(col.TextAlignment)
                    c.DefaultCellStyle.WrapMode = If(col.WrapText, DataGridViewTriState.True, DataGridViewTriState.False)
                    Dgv.Columns.Add(c)
                    Select Case col.SortOrder
                        Case RadSortOrder.Ascending : c.HeaderCell.SortGlyphDirection = SortOrder.Ascending
                        Case RadSortOrder.Descending : c.HeaderCell.SortGlyphDirection = SortOrder.Descending
                    End Select
                Next
            Finally
                Grid.IgnoreColumnChanges = False
            End Try
        End Sub

        Private Sub ApplySettings()
            Dim t As GridViewTemplate = If(Template, Grid.MasterTemplate)
            Dim te As GridTableElement = Grid.TableElement
            Dim editable As Boolean = Not t.ReadOnly AndAlso t.AllowEditRow
            ' The filter row takes typing even in a read-only grid; CellBeginEdit stops the rest.
            Dgv.ReadOnly = Not editable AndAlso Not t.EnableFiltering
            Dgv.AutoSizeColumnsMode = If(t.AutoSizeColumnsMode = GridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            Dgv.SelectionMode = If(Grid.SelectionMode = GridViewSelectionMode.CellSelect, DataGridViewSelectionMode.CellSelect, DataGridViewSelectionMode.FullRowSelect)
            Dgv.MultiSelect = Grid.MultiSelect
            Dgv.RowTemplate.Height = Math.Max(4, te.RowHeight)
            Dgv.ColumnHeadersHeight = Math.Max(4, te.TableHeaderHeight)
            Dgv.RowHeadersWidth = Math.Max(4, te.RowHeaderColumnWidth)
            Dgv.AlternatingRowsDefaultCellStyle.BackColor = If(t.EnableAlternatingRowColor, Color.FromArgb(242, 242, 242), Color.Empty)
            Dgv.RightToLeft = Grid.RightToLeft
            If Grid.BackColor <> Control.DefaultBackColor Then Dgv.BackgroundColor = Grid.BackColor
        End Sub

        Private Sub SetRowHeights()
            Dim baseHeight As Integer = Dgv.RowTemplate.Height
            For i As Integer = 0 To Dgv.RowCount - 1
                Dim r As GridViewRowInfo = _display(i)
                If Grid.HasCreateRowHandlers Then Grid.RaiseCreateRow(New GridViewCreateRowEventArgs(r))
                Dim h As Integer = If(r.Height > 0, r.Height, baseHeight)
                h = Math.Max(h, r.MinHeight)
                If h <> baseHeight Then Dgv.Rows(i).Height = h
                If TypeOf r Is GridViewSummaryRowInfo OrElse TypeOf r Is GridViewGroupRowInfo Then
                    Dgv.Rows(i).DefaultCellStyle.Font = New Font(Dgv.Font, FontStyle.Bold)
                    Dgv.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(235, 235, 235)
                ElseIf TypeOf r Is GridViewFilteringRowInfo Then
                    Dgv.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 225)
                End If
            Next
        End Sub

        Friend Shared Function MapAlignment(ByVal a As ContentAlignment) As DataGridViewContentAlignment
            Select Case a
                Case ContentAlignment.TopLeft : Return DataGridViewContentAlignment.TopLeft
                Case ContentAlignment.TopCenter : Return DataGridViewContentAlignment.TopCenter
                Case ContentAlignment.TopRight : Return DataGridViewContentAlignment.TopRight
                Case ContentAlignment.MiddleCenter : Return DataGridViewContentAlignment.MiddleCenter
                Case ContentAlignment.MiddleRight : Return DataGridViewContentAlignment.MiddleRight
                Case ContentAlignment.BottomLeft : Return DataGridViewContentAlignment.BottomLeft
                Case ContentAlignment.BottomCenter : Return DataGridViewContentAlignment.BottomCenter
                Case ContentAlignment.BottomRight : Return DataGridViewContentAlignment.BottomRight
                Case Else : Return DataGridViewContentAlignment.MiddleLeft
            End Select
        End Function

        ''' <summary>Puts the DataGridView's current cell on the row (when it is shown).</summary>
        Friend Sub SelectRow(ByVal row As GridViewRowInfo, ByVal column As GridViewColumn)
            If row Is Nothing OrElse Dgv.Columns.Count = 0 OrElse Not Dgv.IsHandleCreated Then Return
            Dim i As Integer = _display.IndexOf(row)
            If i < 0 OrElse i >= Dgv.RowCount Then Return
            Dim ci As Integer = -1
            If column IsNot Nothing Then
                For Each c As DataGridViewColumn In Dgv.Columns
                    If c.Tag Is column Then ci = c.Index
                Next
            End If
            If ci < 0 Then
                If Dgv.CurrentCell IsNot Nothing Then ci = Dgv.CurrentCell.ColumnIndex Else ci = 0
            End If
            _suppress += 1
            Try
                If Dgv.CurrentCell Is Nothing OrElse Dgv.CurrentCell.RowIndex <> i Then Dgv.CurrentCell = Dgv.Rows(i).Cells(ci)
            Catch ex As InvalidOperationException
            Finally
                _suppress -= 1
            End Try
        End Sub
#End Region

#Region "Cells"
        Private Function RowAt(ByVal index As Integer) As GridViewRowInfo
            If index < 0 OrElse index >= _display.Count Then Return Nothing
            Return _display(index)
        End Function

        Private Function ColumnAt(ByVal index As Integer) As GridViewColumn
            If index < 0 OrElse index >= Dgv.Columns.Count Then Return Nothing
            Return TryCast(Dgv.Columns(index).Tag, GridViewColumn)
        End Function

        Private Sub Dgv_CellValueNeeded(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs)
            Dim row As GridViewRowInfo = RowAt(e.RowIndex)
            Dim col As GridViewColumn = ColumnAt(e.ColumnIndex)
            If row Is Nothing OrElse col Is Nothing OrElse TypeOf row Is GridViewGroupRowInfo Then
                e.Value = Nothing
                Return
            End If
            Dim special As Boolean = Not TypeOf row Is GridViewDataRowInfo
            Dim dgvCol As DataGridViewColumn = Dgv.Columns(e.ColumnIndex)
            If TypeOf dgvCol Is DataGridViewImageColumn Then
                e.Value = If(special, Nothing, ToImage(row.GetCellValue(col)))
            ElseIf TypeOf dgvCol Is DataGridViewCheckBoxColumn Then
                If special Then
                    e.Value = Nothing
                Else
                    Dim v As Object = row.GetCellValue(col)
                    e.Value = If(v Is Nothing OrElse IsDBNull(v), CObj(False), v)
                End If
            Else
                e.Value = row.GetCellValue(col)
            End If
        End Sub

        Private Shared Function ToImage(ByVal value As Object) As Image
            If TypeOf value Is Image Then Return DirectCast(value, Image)
            If TypeOf value Is Byte() Then
                Try
                    Return Image.FromStream(New IO.MemoryStream(DirectCast(value, Byte())))
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
            Return Nothing
        End Function

        Private Sub Dgv_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
            Dim row As GridViewRowInfo = RowAt(e.RowIndex)
            Dim col As GridViewDataColumn = TryCast(ColumnAt(e.ColumnIndex), GridViewDataColumn)
            If row Is Nothing OrElse col Is Nothing OrElse TypeOf row Is GridViewGroupRowInfo Then Return
            Dim dgvCol As DataGridViewColumn = Dgv.Columns(e.ColumnIndex)
            Dim isText As Boolean = TypeOf dgvCol Is DataGridViewTextBoxColumn OrElse TypeOf dgvCol Is DataGridViewButtonColumn
            If isText Then
                If TypeOf row Is GridViewDataRowInfo Then
                    e.Value = col.FormatValue(e.Value)
                    If TypeOf col Is GridViewCommandColumn Then
                        Dim cc As GridViewCommandColumn = DirectCast(col, GridViewCommandColumn)
                        If cc.UseDefaultText OrElse CStr(e.Value).Length = 0 Then e.Value = cc.DefaultText
                    End If
                Else
                    e.Value = If(e.Value Is Nothing, "", e.Value.ToString())
                End If
                e.FormattingApplied = True
            End If
            ' Filter cells stop here. Header cells and group rows also return earlier, because
            ' RowAt gives Nothing for index -1 and group rows are skipped above. So
            ' ViewCellFormatting reaches only data and summary cells, whereas Telerik raises it
            ' for header, filter and group cells as well.
            If Not Grid.HasCellFormattingHandlers OrElse TypeOf row Is GridViewFilteringRowInfo Then Return

            Dim element As GridCellElement
            Dim dataCell As Boolean = TypeOf row Is GridViewDataRowInfo
            If TypeOf row Is GridViewSummaryRowInfo Then
                element = New GridSummaryCellElement(row, col)
            Else
                element = New GridDataCellElement(row, col)
            End If
            Dim text As String = If(isText, CStr(e.Value), "")
            element.Text = text
            Grid.RaiseCellFormatting(New CellFormattingEventArgs(element), dataCell)
            If isText AndAlso element.Text <> text Then e.Value = element.Text
            If element.TextAlignment <> col.TextAlignment Then e.CellStyle.Alignment = MapAlignment(element.TextAlignment)
            If element.ForeColor <> Color.Empty Then e.CellStyle.ForeColor = element.ForeColor
            If element.BackColor <> Color.Empty Then e.CellStyle.BackColor = element.BackColor
            If element.Font IsNot Nothing Then e.CellStyle.Font = element.Font
            If element.Image IsNot Nothing AndAlso TypeOf dgvCol Is DataGridViewImageColumn Then e.Value = element.Image
        End Sub

        Private Sub Dgv_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
            Dim row As GridViewRowInfo = RowAt(e.RowIndex)
            Dim col As GridViewColumn = ColumnAt(e.ColumnIndex)
            Dim t As GridViewTemplate = If(Template, Grid.MasterTemplate)
            If TypeOf row Is GridViewFilteringRowInfo Then
                If TypeOf Dgv.Columns(e.ColumnIndex) IsNot DataGridViewTextBoxColumn Then e.Cancel = True
                Return
            End If
            If Not TypeOf row Is GridViewDataRowInfo OrElse col Is Nothing OrElse col.ReadOnly OrElse t.ReadOnly OrElse Not t.AllowEditRow Then
                e.Cancel = True
            End If
        End Sub

        Private Sub Dgv_CellValuePushed(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs)
            Dim row As GridViewRowInfo = RowAt(e.RowIndex)
            Dim col As GridViewColumn = ColumnAt(e.ColumnIndex)
            If row Is Nothing OrElse col Is Nothing Then Return
            Dim value As Object = e.Value
            If TypeOf row Is GridViewDataRowInfo AndAlso TypeOf value Is String Then
                Dim dc As GridViewDataColumn = TryCast(col, GridViewDataColumn)
                If dc IsNot Nothing AndAlso dc.DataType IsNot Nothing AndAlso dc.DataType IsNot GetType(String) AndAlso dc.DataType IsNot GetType(Object) Then
                    If CStr(value).Length = 0 Then
                        value = DBNull.Value
                    Else
                        Try
                            value = TypeDescriptor.GetConverter(dc.DataType).ConvertFromString(Nothing, Globalization.CultureInfo.CurrentCulture, CStr(value))
                        Catch ex As Exception
                            Return
                        End Try
                    End If
                End If
            End If
            row.SetCellValue(col, value)
        End Sub

        Private Sub Dgv_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            ActiveEditor = Nothing
            Dim row As GridViewRowInfo = RowAt(e.RowIndex)
            If TypeOf row Is GridViewDataRowInfo Then Grid.RaiseCellEndEdit(New GridViewCellEventArgs(row, ColumnAt(e.ColumnIndex), Nothing))
        End Sub

        ''' <summary>A check box cell being toggled raises ValueChanged from its editor.</summary>
        Private Sub Dgv_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not Dgv.IsCurrentCellDirty OrElse Dgv.CurrentCell Is Nothing Then Return
            If TypeOf Dgv.CurrentCell Is DataGridViewCheckBoxCell Then
                Dim editor As New RadCheckBoxEditor()
                editor.Value = Dgv.CurrentCell.EditedFormattedValue
                ActiveEditor = editor
                Grid.RaiseValueChanged(editor)
            Else
                Grid.RaiseValueChanged(Grid)
            End If
        End Sub

        ''' <summary>
        ''' A toggled check box cell that is still being edited and not marked dirty: its editor
        ''' raises ValueChanged, and the value goes to the row unless a handler ended the edit.
        ''' </summary>
        Private Sub TakeUpCheckBoxToggle()
            If Not Dgv.IsCurrentCellInEditMode OrElse Dgv.IsCurrentCellDirty Then Return
            Dim cell As DataGridViewCheckBoxCell = TryCast(Dgv.CurrentCell, DataGridViewCheckBoxCell)
            If cell Is Nothing Then Return
            Dim row As GridViewRowInfo = RowAt(cell.RowIndex)
            Dim col As GridViewColumn = ColumnAt(cell.ColumnIndex)
            If Not TypeOf row Is GridViewDataRowInfo OrElse col Is Nothing Then Return
            Dim edited As Object = cell.EditedFormattedValue
            Dim newValue As Object
            If TypeOf edited Is CheckState Then
                Select Case DirectCast(edited, CheckState)
                    Case CheckState.Checked : newValue = True
                    Case CheckState.Unchecked : newValue = False
                    Case Else : newValue = DBNull.Value
                End Select
            Else
                newValue = CBool(edited)
            End If
            Dim current As Object = row.GetCellValue(col)
            If current Is Nothing OrElse IsDBNull(current) Then current = If(IsDBNull(newValue), newValue, CObj(False))
            If Object.Equals(current, newValue) Then Return
            Dim editor As New RadCheckBoxEditor()
            editor.Value = newValue
            ActiveEditor = editor
            Grid.RaiseValueChanged(editor)
            If Dgv.IsCurrentCellInEditMode Then
                row.SetCellValue(col, newValue)
            End If
            ActiveEditor = Nothing
        End Sub
#End Region

#Region "Clicks"
        Private Function ArgsAt(ByVal rowIndex As Integer, ByVal columnIndex As Integer) As GridViewCellEventArgs
            Dim row As GridViewRowInfo
            If rowIndex < 0 Then
                If _headerRow Is Nothing OrElse _headerRow.ViewTemplate IsNot Template Then _headerRow = New GridViewTableHeaderRowInfo(Template)
                row = _headerRow
            Else
                row = RowAt(rowIndex)
            End If
            Return New GridViewCellEventArgs(row, ColumnAt(columnIndex), ActiveEditor)
        End Function

        Private Sub Dgv_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            Dim row As GridViewRowInfo = RowAt(e.RowIndex)
            If TypeOf row Is GridViewGroupRowInfo Then
                row.IsExpanded = Not row.IsExpanded
                Return
            End If
            Grid.RaiseCellClick(ArgsAt(e.RowIndex, e.ColumnIndex))
        End Sub

        Private Sub Dgv_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            ' Mono toggles a check box cell without marking it dirty (and so without the
            ' DataGridView's dirty-state event); the toggle is taken up here, once it is done.
            If TypeOf Dgv.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn AndAlso Dgv.IsHandleCreated Then
                Dgv.BeginInvoke(New MethodInvoker(AddressOf TakeUpCheckBoxToggle))
            End If
        End Sub

        ''' <summary>A header click sorts by the column: ascending, descending, then unsorted.</summary>
        Private Sub Dgv_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            If e.Button <> MouseButtons.Left Then Return
            Dim col As GridViewColumn = ColumnAt(e.ColumnIndex)
            Dim t As GridViewTemplate = If(Template, Grid.MasterTemplate)
            If col Is Nothing OrElse Not t.EnableSorting OrElse Not col.AllowSort Then Return
            Dim nextOrder As RadSortOrder
            Select Case col.SortOrder
                Case RadSortOrder.None : nextOrder = RadSortOrder.Ascending
                Case RadSortOrder.Ascending : nextOrder = RadSortOrder.Descending
                Case Else : nextOrder = RadSortOrder.None
            End Select
            t.SortDescriptors.Clear()
            If nextOrder <> RadSortOrder.None Then
                t.SortDescriptors.Add(col.Name, If(nextOrder = RadSortOrder.Ascending, ListSortDirection.Ascending, ListSortDirection.Descending))
            End If
            Grid.RequestRefresh(True)
        End Sub

        Private Sub Dgv_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _suppress > 0 OrElse Dgv.CurrentCell Is Nothing Then Return
            Dim row As GridViewRowInfo = RowAt(Dgv.CurrentCell.RowIndex)
            Grid.SetCurrentColumn(ColumnAt(Dgv.CurrentCell.ColumnIndex))
            If TypeOf row Is GridViewDataRowInfo Then Grid.SetCurrentRow(row, False)
        End Sub

        Private Sub Dgv_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs)
            If _suppress > 0 Then Return
            Dim col As GridViewColumn = TryCast(e.Column.Tag, GridViewColumn)
            If col Is Nothing Then Return
            Grid.IgnoreColumnChanges = True
            Try
                col.Width = e.Column.Width
            Finally
                Grid.IgnoreColumnChanges = False
            End Try
            Grid.RaiseColumnWidthChanged(New ColumnWidthChangedEventArgs(col.Index))
        End Sub

        Private Sub Dgv_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            If e.Button <> MouseButtons.Right Then Return
            ' The handlers' answer is thrown away: Cancel and ContextMenu are never read after the
            ' event, and no menu is shown. Telerik opens its default menu, or the one the handler
            ' set, unless Cancel is set.
            Dim args As New ContextMenuOpeningEventArgs(Grid, Grid.ContextMenuStrip)
            Grid.RaiseContextMenuOpening(args)
        End Sub
#End Region

#Region "Painting"
        ''' <summary>A group row is drawn as one band with its header text.</summary>
        Private Sub Dgv_RowPostPaint(ByVal sender As Object, ByVal e As DataGridViewRowPostPaintEventArgs)
            Dim g As GridViewGroupRowInfo = TryCast(RowAt(e.RowIndex), GridViewGroupRowInfo)
            If g Is Nothing Then Return
            Dim left As Integer = If(Dgv.RowHeadersVisible, Dgv.RowHeadersWidth, 0)
            Dim band As New Rectangle(e.RowBounds.Left + left, e.RowBounds.Top, Math.Max(0, e.RowBounds.Width - left), e.RowBounds.Height - 1)
            Using b As New SolidBrush(Color.FromArgb(235, 235, 235))
                e.Graphics.FillRectangle(b, band)
            End Using
            Dim indent As Integer = g.Group.Level * 16
            Dim text As String = If(g.IsExpanded, "- ", "+ ") & g.HeaderText & " (" & g.Group.ItemCount & ")"
            Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis
            If Dgv.RightToLeft = RightToLeft.Yes Then flags = flags Or TextFormatFlags.RightToLeft Or TextFormatFlags.Right
            Dim textBand As New Rectangle(band.Left + 4 + indent, band.Top, Math.Max(0, band.Width - 8 - indent), band.Height)
            Using f As New Font(Dgv.Font, FontStyle.Bold)
                TextRenderer.DrawText(e.Graphics, text, f, textBand, Dgv.ForeColor, flags)
            End Using
        End Sub

        ''' <summary>An empty table shows the table element's text.</summary>
        Private Sub Dgv_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            If Dgv.RowCount > 0 OrElse _isDetail Then Return
            Dim text As String = Grid.TableElement.Text
            If String.IsNullOrEmpty(text) Then Return
            Dim top As Integer = If(Dgv.ColumnHeadersVisible, Dgv.ColumnHeadersHeight, 0)
            Dim area As New Rectangle(0, top, Dgv.ClientSize.Width, Math.Max(0, Dgv.ClientSize.Height - top))
            TextRenderer.DrawText(e.Graphics, text, Dgv.Font, area, SystemColors.GrayText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
        End Sub
#End Region

        ''' <summary>A DataGridView that draws without flicker.</summary>
        Private Class BufferedDataGridView
            Inherits DataGridView

            Public Sub New()
                DoubleBuffered = True
            End Sub
        End Class
    End Class
#End Region

#Region "Editors"
    ''' <summary>An editor that holds a value (what ActiveEditor is cast to).</summary>
    Public Interface IValueEditor
        Property Value As Object
    End Interface

    ''' <summary>The editor of a check box cell while it is toggled.</summary>
    Partial Public Class RadCheckBoxEditor
        Implements IValueEditor

        Public Property Value As Object Implements IValueEditor.Value
    End Class
#End Region

End Namespace
