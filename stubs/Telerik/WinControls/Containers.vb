' Stand-in for Telerik UI for WinForms (Telerik.WinControls.UI: page view, list control, tree
' view, property grid), which can't be had here. Written from the project's callers: each control
' is the WinForms control it looks like (TabControl, ListBox, TreeView, PropertyGrid) with the
' Telerik names the MC_Shared screens and designers use.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports Telerik.WinControls

Namespace Telerik.WinControls.UI

#Region "Page view"
    ''' <summary>Which buttons a page view's strip shows.</summary>
    Public Enum StripViewButtons
        Auto = 16
    End Enum

    ''' <summary>The strip of tabs of a page view (its first child element).</summary>
    Partial Public Class RadPageViewStripElement
        Inherits RadElement

        Friend Sub New(ByVal owner As Control)
            MyBase.New(owner)
        End Sub

        ''' <summary>The strip's buttons; kept, the WinForms tabs draw their own.</summary>
        Public Property StripButtons As StripViewButtons = StripViewButtons.Auto
    End Class

    ''' <summary>A page of a RadPageView (a WinForms TabPage).</summary>
    Partial Public Class RadPageViewPage
        Inherits TabPage
    End Class

    ''' <summary>Pages with tabs (a WinForms TabControl); pages are added through Controls.</summary>
    Partial Public Class RadPageView
        Inherits TabControl
        Implements ISupportInitialize

        Private ReadOnly _root As RootRadElement
        Private ReadOnly _strip As RadPageViewStripElement

        Public Sub New()
            _root = New RootRadElement(Me)
            _strip = New RadPageViewStripElement(Me)
        End Sub

        <Browsable(False)>
        Public ReadOnly Property RootElement As RootRadElement
            Get
                Return _root
            End Get
        End Property

        ''' <summary>The page whose tab is selected.</summary>
        <Browsable(False)>
        Public Property SelectedPage As RadPageViewPage
            Get
                Return TryCast(SelectedTab, RadPageViewPage)
            End Get
            Set(ByVal value As RadPageViewPage)
                If value IsNot Nothing Then SelectedTab = value
            End Set
        End Property

        ''' <summary>The element at the index under the root: 0 is the tab strip.</summary>
        Public Function GetChildAt(ByVal index As Integer) As RadElement
            If index = 0 Then Return _strip
            Throw New ArgumentOutOfRangeException(NameOf(index))
        End Function

        ''' <summary>
        ''' The theme name is only stored here and changes nothing on screen, unlike Telerik, where
        ''' setting ThemeName applies that theme to the control's look. The ThemeName properties of
        ''' the list control, tree view and property grid below behave the same way.
        ''' </summary>
        Public Property ThemeName As String = ""

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
#End Region

#Region "List control"
    ''' <summary>An item of a RadListControl: the text shown and the value behind it.</summary>
    Partial Public Class RadListDataItem
        Public Property Text As String = ""
        Public Property Value As Object
        Public Property Tag As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub

        Public Sub New(ByVal text As String, ByVal value As Object)
            Me.Text = text
            Me.Value = value
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>The items of a RadListControl, kept in step with the list box's own items.</summary>
    Partial Public Class RadListDataItemCollection
        Inherits Collection(Of RadListDataItem)

        Private ReadOnly _owner As RadListControl

        Friend Sub New(ByVal owner As RadListControl)
            _owner = owner
        End Sub

        Public Overloads Function Add(ByVal text As String) As RadListDataItem
            Dim item As New RadListDataItem(text)
            Add(item)
            Return item
        End Function

        Public Sub AddRange(ByVal ParamArray items() As RadListDataItem)
            For Each i As RadListDataItem In items
                Add(i)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As RadListDataItem)
            MyBase.InsertItem(index, item)
            _owner.BaseItems.Insert(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            _owner.BaseItems.RemoveAt(index)
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As RadListDataItem)
            MyBase.SetItem(index, item)
            _owner.BaseItems(index) = item
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _owner.BaseItems.Clear()
        End Sub
    End Class

    ''' <summary>A list of items (a WinForms ListBox) whose Items are RadListDataItems.</summary>
    Partial Public Class RadListControl
        Inherits ListBox

        Private ReadOnly _items As RadListDataItemCollection

        Public Sub New()
            _items = New RadListDataItemCollection(Me)
            IntegralHeight = False
        End Sub

        Friend ReadOnly Property BaseItems As ObjectCollection
            Get
                Return MyBase.Items
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Shadows ReadOnly Property Items As RadListDataItemCollection
            Get
                Return _items
            End Get
        End Property

        <Browsable(False)>
        Public Shadows Property SelectedItem As RadListDataItem
            Get
                Return TryCast(MyBase.SelectedItem, RadListDataItem)
            End Get
            Set(ByVal value As RadListDataItem)
                MyBase.SelectedItem = value
            End Set
        End Property

        ''' <summary>
        ''' CaseSensitiveSort is only stored in this stub and has no effect on how the list orders
        ''' its items, unlike Telerik, where it decides whether sorting tells upper case from lower
        ''' case.
        ''' </summary>
        Public Property CaseSensitiveSort As Boolean
        Public Property ThemeName As String = ""
    End Class
#End Region

#Region "Tree view"
    ''' <summary>A node of a RadTreeView (a WinForms TreeNode).</summary>
    Partial Public Class RadTreeNode
        Inherits TreeNode

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub

        ''' <summary>Whether the node is the tree's selected node; setting it selects it.</summary>
        Public Property Selected As Boolean
            Get
                Return TreeView IsNot Nothing AndAlso TreeView.SelectedNode Is Me
            End Get
            Set(ByVal value As Boolean)
                If TreeView Is Nothing Then Return
                If value Then
                    TreeView.SelectedNode = Me
                ElseIf TreeView.SelectedNode Is Me Then
                    TreeView.SelectedNode = Nothing
                End If
            End Set
        End Property


        Public Property Value As Object
    End Class

    ''' <summary>A tree (a WinForms TreeView) of RadTreeNodes.</summary>
    Partial Public Class RadTreeView
        Inherits TreeView

        Private _spacing As Integer

        Public Sub New()
            HideSelection = False
        End Sub

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Shadows Property SelectedNode As RadTreeNode
            Get
                Return TryCast(MyBase.SelectedNode, RadTreeNode)
            End Get
            Set(ByVal value As RadTreeNode)
                MyBase.SelectedNode = value
            End Set
        End Property

        ''' <summary>Extra space between nodes, added to the item height (-1: none).</summary>
        Public Property SpacingBetweenNodes As Integer
            Get
                Return _spacing
            End Get
            Set(ByVal value As Integer)
                ' Setting the spacing here does not move any nodes by itself. It only counts the
                ' next time ItemHeight is set, when it is added to that height. In Telerik, by
                ' contrast, SpacingBetweenNodes takes effect in the tree's layout as soon as it is
                ' set.
                _spacing = value
            End Set
        End Property

        ''' <summary>The height of a node, with SpacingBetweenNodes.</summary>
        Public Shadows Property ItemHeight As Integer
            Get
                Return MyBase.ItemHeight
            End Get
            Set(ByVal value As Integer)
                MyBase.ItemHeight = value + Math.Max(0, _spacing)
            End Set
        End Property

        Public Property ThemeName As String = ""
    End Class
#End Region

#Region "Property grid"
    ''' <summary>A property of a RadPropertyStore: its name, type, value, label and description.</summary>
    Partial Public Class PropertyStoreItem
        Public Property PropertyType As Type
        Public Property PropertyName As String = ""
        Public Property Value As Object
        Public Property Label As String = ""
        Public Property Description As String = ""
        Public Property Category As String = ""
        Public Property [ReadOnly] As Boolean

        Public Sub New(ByVal propertyType As Type, ByVal propertyName As String)
            Me.PropertyType = If(propertyType, GetType(String))
            Me.PropertyName = If(propertyName, "")
        End Sub

        Public Sub New(ByVal propertyType As Type, ByVal propertyName As String, ByVal value As Object)
            Me.New(propertyType, propertyName)
            Me.Value = value
        End Sub

        Public Sub New(ByVal propertyType As Type, ByVal propertyName As String, ByVal value As Object, ByVal description As String)
            Me.New(propertyType, propertyName, value)
            Me.Description = description
        End Sub
    End Class

    ''' <summary>
    ''' A set of properties made at run time. Shown in a property grid it looks like an object
    ''' with these properties (it describes itself through ICustomTypeDescriptor).
    ''' </summary>
    Partial Public Class RadPropertyStore
        Implements ICustomTypeDescriptor, IEnumerable(Of PropertyStoreItem)

        Private ReadOnly _items As New List(Of PropertyStoreItem)

        Public Sub Add(ByVal item As PropertyStoreItem)
            _items.Add(item)
        End Sub

        Public Function Remove(ByVal item As PropertyStoreItem) As Boolean
            Return _items.Remove(item)
        End Function

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        ''' <summary>The item with this property name (any case), or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal propertyName As String) As PropertyStoreItem
            Get
                Return _items.FirstOrDefault(Function(i) String.Equals(i.PropertyName, propertyName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As PropertyStoreItem
            Get
                Return _items(index)
            End Get
        End Property

        Public Function Contains(ByVal propertyName As String) As Boolean
            Return Item(propertyName) IsNot Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator(Of PropertyStoreItem) Implements IEnumerable(Of PropertyStoreItem).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

#Region "ICustomTypeDescriptor"
        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return New PropertyDescriptorCollection(_items.Select(Function(i) CType(New StoreItemDescriptor(i), PropertyDescriptor)).ToArray())
        End Function

        Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return GetProperties()
        End Function

        Private Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
            Return AttributeCollection.Empty
        End Function

        Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
            Return NameOf(RadPropertyStore)
        End Function

        Private Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
            Return Nothing
        End Function

        Private Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
            Return New TypeConverter()
        End Function

        Private Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
            Return Nothing
        End Function

        Private Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
            Return Nothing
        End Function

        Private Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
            Return Nothing
        End Function

        Private Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return EventDescriptorCollection.Empty
        End Function

        Private Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return EventDescriptorCollection.Empty
        End Function

        Private Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function
#End Region

        ''' <summary>Describes a store item as a property (name, label, description, category).</summary>
        Friend Class StoreItemDescriptor
            Inherits PropertyDescriptor

            Friend ReadOnly StoreItem As PropertyStoreItem

            Public Sub New(ByVal item As PropertyStoreItem)
                MyBase.New(item.PropertyName, New Attribute() {New DescriptionAttribute(item.Description), New CategoryAttribute(If(String.IsNullOrEmpty(item.Category), "Misc", item.Category))})
                StoreItem = item
            End Sub

            Public Overrides ReadOnly Property DisplayName As String
                Get
                    Return If(String.IsNullOrEmpty(StoreItem.Label), StoreItem.PropertyName, StoreItem.Label)
                End Get
            End Property

            Public Overrides ReadOnly Property ComponentType As Type
                Get
                    Return GetType(RadPropertyStore)
                End Get
            End Property

            Public Overrides ReadOnly Property IsReadOnly As Boolean
                Get
                    Return StoreItem.ReadOnly
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType As Type
                Get
                    Return StoreItem.PropertyType
                End Get
            End Property

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Dim v As Object = StoreItem.Value
                ' A value kept as text ("12/31/2024" for a date) is shown as its type.
                If v IsNot Nothing AndAlso TypeOf v Is String AndAlso StoreItem.PropertyType IsNot GetType(String) Then
                    Try
                        Return TypeDescriptor.GetConverter(StoreItem.PropertyType).ConvertFromString(Nothing, Globalization.CultureInfo.CurrentCulture, CStr(v))
                    Catch ex As Exception
                        Return v
                    End Try
                End If
                Return v
            End Function

            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                StoreItem.Value = value
                OnValueChanged(component, EventArgs.Empty)
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
    End Class

    ''' <summary>An item (one property) of a RadPropertyGrid.</summary>
    Partial Public Class PropertyGridItem
        Private ReadOnly _grid As RadPropertyGrid
        Private ReadOnly _descriptor As PropertyDescriptor

        Friend Sub New(ByVal grid As RadPropertyGrid, ByVal descriptor As PropertyDescriptor)
            _grid = grid
            _descriptor = descriptor
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _descriptor.Name
            End Get
        End Property

        Public Property Label As String
            Get
                Return _descriptor.DisplayName
            End Get
            Set(ByVal value As String)
                Dim s As RadPropertyStore.StoreItemDescriptor = TryCast(_descriptor, RadPropertyStore.StoreItemDescriptor)
                If s IsNot Nothing Then s.StoreItem.Label = value
            End Set
        End Property

        Public ReadOnly Property Description As String
            Get
                Return _descriptor.Description
            End Get
        End Property

        Public ReadOnly Property PropertyType As Type
            Get
                Return _descriptor.PropertyType
            End Get
        End Property

        ''' <summary>The property's value in the selected object; setting it writes it there.</summary>
        Public Property Value As Object
            Get
                Return _descriptor.GetValue(_grid.SelectedObject)
            End Get
            Set(ByVal value As Object)
                _descriptor.SetValue(_grid.SelectedObject, value)
                _grid.Refresh()
            End Set
        End Property

        Public Property Tag As Object
    End Class

    ''' <summary>A property grid (a WinForms PropertyGrid) that lists its properties as Items.</summary>
    Partial Public Class RadPropertyGrid
        Inherits PropertyGrid

        Private ReadOnly _items As New List(Of PropertyGridItem)
        Private _sortOrder As SortOrder = SortOrder.None

        Public Sub New()
            ToolbarVisible = False
            HelpVisible = True
            PropertySort = PropertySort.NoSort
        End Sub

        ''' <summary>The object whose properties show (a RadPropertyStore, or any object).</summary>
        Public Shadows Property SelectedObject As Object
            Get
                Return MyBase.SelectedObject
            End Get
            Set(ByVal value As Object)
                MyBase.SelectedObject = value
                _items.Clear()
                If value IsNot Nothing Then
                    For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(value, New Attribute() {BrowsableAttribute.Yes})
                        _items.Add(New PropertyGridItem(Me, pd))
                    Next
                    If _sortOrder <> SortOrder.None Then
                        _items.Sort(Function(a, b) String.Compare(a.Label, b.Label, StringComparison.CurrentCulture) * If(_sortOrder = SortOrder.Descending, -1, 1))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' The properties of the selected object, in the order they show, less those the filter
        ''' descriptors leave out (matched on the item's Label, or Name when the filter names it).
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property Items As IList(Of PropertyGridItem)
            Get
                Return _items.Where(AddressOf PassesFilters).ToList().AsReadOnly()
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property FilterDescriptors As New Telerik.WinControls.Data.FilterDescriptorCollection

        Private Function PassesFilters(ByVal item As PropertyGridItem) As Boolean
            For Each f As Telerik.WinControls.Data.FilterDescriptor In FilterDescriptors
                Dim text As String = If(String.Equals(f.PropertyName, "Name", StringComparison.OrdinalIgnoreCase), item.Name, item.Label)
                If Not f.Matches(text) Then Return False
            Next
            Return True
        End Function

        ''' <summary>How the items are ordered: None keeps the object's order.</summary>
        Public Property SortOrder As SortOrder
            Get
                Return _sortOrder
            End Get
            Set(ByVal value As SortOrder)
                _sortOrder = value
                PropertySort = If(value = SortOrder.None, PropertySort.NoSort, PropertySort.Alphabetical)
            End Set
        End Property

        Public Property ThemeName As String = ""
    End Class
#End Region

#Region "Tab strip"
    ''' <summary>A tab of Telerik's older tab strip (SharedFunctions imports the type's members).</summary>
    Partial Public Class TabStripItem
        Inherits RadElement
    End Class
#End Region

End Namespace
