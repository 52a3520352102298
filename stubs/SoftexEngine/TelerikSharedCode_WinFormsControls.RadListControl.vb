' Stand-in for the maker's engine library (SoftexEngine): filling a RadListControl with items (text
' and key) and reading the key of the chosen one, as ComboX2 does for its ListItems.
' Only the members that the project's files call, written from those callers.
Imports Telerik.WinControls.UI

Namespace SoftexEngine.TelerikSharedCode_WinFormsControls

    Public Module RadListControl_Functions

        ''' <summary>Adds an item (Text shown, Value behind it) at the end of the list; SelectIt makes it the selected one.</summary>
        Public Sub AddRadItem(ByVal List As RadListControl, ByVal Text As String, ByVal Value As Object, ByVal SelectIt As Boolean)
            Dim Item As New RadListDataItem(Text, Value)
            List.Items.Add(Item)
            If SelectIt Then List.SelectedItem = Item
        End Sub

        ''' <summary>The selected item's key as a number; DefaultValue when nothing is selected or it has no key.</summary>
        Public Function GetCodex(ByVal List As RadListControl, ByVal DefaultValue As Integer) As Integer
            Dim Item As RadListDataItem = List.SelectedItem
            If Item Is Nothing OrElse Item.Value Is Nothing OrElse IsDBNull(Item.Value) Then Return DefaultValue
            Return CInt(Item.Value)
        End Function

    End Module

End Namespace
