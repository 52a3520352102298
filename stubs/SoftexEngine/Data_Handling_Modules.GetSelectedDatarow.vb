' Stand-in for the maker's engine library (SoftexEngine): the data row behind a grid's current row.
' Only the members that the project's files call, written from those callers.
Imports System.Windows.Forms

Namespace SoftexEngine

    Partial Public Module Data_Handling_Modules

        ''' <summary>The DataRow behind the grid's current row (Nothing when there is none or it is unbound).</summary>
        Public Function GetSelectedDatarow(ByVal Grid As DataGridView) As DataRow
            If Grid.CurrentRow Is Nothing Then Return Nothing
            Return GetDataRowByGridRowIndex(Grid, Grid.CurrentRow.Index)
        End Function

        ''' <summary>The DataRow behind the Telerik grid's current row (Nothing when there is none or it is a group/summary row).</summary>
        Public Function GetSelectedDatarow(ByVal Grid As Telerik.WinControls.UI.RadGridView) As DataRow
            If Grid.CurrentRow Is Nothing Then Return Nothing
            Dim View As DataRowView = TryCast(Grid.CurrentRow.DataBoundItem, DataRowView)
            If View Is Nothing Then Return Nothing
            Return View.Row
        End Function

    End Module

End Namespace
