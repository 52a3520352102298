' Stand-in for the maker's engine library (SoftexEngine): the extra properties the engine keeps on
' grid columns (RadGridView). Only the members that the project's files call, written from those
' callers.
Imports Telerik.WinControls

Namespace SoftexEngine

    ''' <summary>
    ''' TagProperty is a column's tag text ("" while untagged), read with GetValue and set with SetValue; a column
    ''' tagged with " sum " is totalled when the grid is exported to a report.
    ''' </summary>
    Partial Public Class ColumnProperties
        Public Shared ReadOnly TagProperty As RadProperty = RadProperty.Register("Tag", GetType(String), GetType(ColumnProperties), New RadPropertyMetadata(""))
    End Class

End Namespace
