' Stand-in for the maker's engine library (SoftexEngine): its helpers for Telerik's property grid,
' as CustomFields_DAO calls them. The grid's Tag is its changed mark: the caller clears it
' ("") when it loads the grid, and an edit of any value in the grid sets it.
' Only the members that the project's files call, written from those callers.
Imports Telerik.WinControls.UI

Namespace SoftexEngine.TelerikSharedCode_WinFormsControls

    Public Class TelerikRadPropertyGrid_WinForms_Softex

        ''' <summary>True when a value was edited in the grid since its Tag was last cleared.</summary>
        Public Shared Function HasChanges(ByVal Grid As RadPropertyGrid) As Boolean
            If IsNothing(Grid) OrElse IsNothing(Grid.Tag) Then Return False
            Return Grid.Tag.ToString.Length > 0
        End Function

        ''' <summary>
        ''' The store of items the grid shows (a new empty one, set on the grid, when it shows
        ''' none). From then on an edit of any value in the grid marks it changed.
        ''' </summary>
        Public Shared Function GetAllPropertyValues_StoreItems(ByVal Grid As RadPropertyGrid) As RadPropertyStore
            Dim Store As RadPropertyStore = TryCast(Grid.SelectedObject, RadPropertyStore)
            If IsNothing(Store) Then
                Store = New RadPropertyStore
                Grid.SelectedObject = Store
            End If
            RemoveHandler Grid.PropertyValueChanged, AddressOf Grid_PropertyValueChanged
            AddHandler Grid.PropertyValueChanged, AddressOf Grid_PropertyValueChanged
            Return Store
        End Function

        Private Shared Sub Grid_PropertyValueChanged(ByVal sender As Object, ByVal e As PropertyValueChangedEventArgs)
            CType(sender, RadPropertyGrid).Tag = "1"
        End Sub

    End Class

End Namespace
