' Stand-in for the maker's engine library (SoftexEngine): saving what a RadGridView shows as an
' Excel (SpreadsheetML .xls) file, through the grid's ExcelML export.
' Only the members that the project's files call, written from those callers.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Export

Namespace SoftexEngine.TelerikSharedCode_WinFormsControls

    ''' <summary>Writes a grid to an Excel file.</summary>
    Public Class RadGridToExcelExporter_Class

        ''' <summary>Writes the grid's rows to FileName; SheetTitle (when given) names the sheet.</summary>
        Public Sub ExportRadGridToExcel(ByVal Grid As RadGridView, ByVal FileName As String, ByVal SheetTitle As String)
            Dim Exporter As New ExportToExcelML(Grid)
            If SheetTitle IsNot Nothing AndAlso SheetTitle.Trim.Length > 0 Then Exporter.SheetName = SheetTitle
            Exporter.RunExport(FileName)
        End Sub

    End Class

End Namespace
