' Stand-in for the maker's engine library (SoftexEngine): the data row behind a grid row.
' Only the members that the project's files call, written from those callers.
Imports System.Windows.Forms

Namespace SoftexEngine

    Partial Public Module Data_Handling_Modules

        ''' <summary>The DataRow a bound grid shows at row RowIndex (Nothing for a row with none).</summary>
        Public Function GetDataRowByGridRowIndex(ByVal Grid As DataGridView, ByVal RowIndex As Integer) As DataRow
            Dim View As DataRowView = TryCast(Grid.Rows(RowIndex).DataBoundItem, DataRowView)
            If View Is Nothing Then Return Nothing
            Return View.Row
        End Function

    End Module

End Namespace
