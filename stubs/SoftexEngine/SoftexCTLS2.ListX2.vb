' Stand-in for the maker's engine library (SoftexEngine): ListX2, a list box of ListItems (text and
' key) that the code fills and reads by key, with F3 to search it.
' Only the members that the project's files call, written from those callers.
Imports System.Windows.Forms

Namespace SoftexEngine.SoftexCTLS2

    ''' <summary>
    ''' A list box whose items are ListItems. The code adds items with their keys (AddItem) and reads
    ''' the selected key (GetCodex). While EnableF3Search is on, F3 in the list searches it (FindX).
    ''' </summary>
    Partial Public Class ListX2
        Inherits ListBox

        ''' <summary>When True (the default), F3 pressed in the list opens the search.</summary>
        Public Property EnableF3Search As Boolean = True

        ''' <summary>Adds one item at the end of the list.</summary>
        Public Sub AddItem(ByVal Text As String, ByVal Key As Object)
            Me.Items.Add(New ListItem(Text, Key))
        End Sub

        ''' <summary>The selected item's key as a number; 0 when nothing is selected.</summary>
        Public Function GetCodex() As Integer
            Dim Item As ListItem = TryCast(Me.SelectedItem, ListItem)
            If Item Is Nothing OrElse Item.MyValue Is Nothing OrElse IsDBNull(Item.MyValue) Then Return 0
            Return CInt(Item.MyValue)
        End Function

        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            If EnableF3Search AndAlso e.KeyCode = Keys.F3 AndAlso Not e.Handled Then
                e.Handled = True
                FindX(Me)
            End If
        End Sub

    End Class

End Namespace
