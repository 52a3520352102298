''' <summary>
''' Three plain option holders for a grid form. StandAloneGridFormOptions carries the title, the
''' DataTable and the display, search, summary and export flags. Its optional list of
''' ColumnsSettings describes each column's name, header, alignment, grouping, position, width and
''' format. A ColumnsSettings may hold a SummaryRowFormatStrings that gives the aggregate and format
''' for that column's summary cell. The constructors only copy their arguments into public fields,
''' without checking them, and the fields stay writable afterwards.
''' </summary>
Public Class StandAloneGridFormOptions
    Public FrmTitle As String = ""
    Public SortColumnName As String = ""
    ''' <summary>
    ''' There is no default here: it holds whatever the constructor received, which may be Nothing.
    ''' </summary>
    Public GridDataSource As DataTable
    Public AllowGrouping As Boolean = False
    Public AllowSorting As Boolean = False
    Public BestFitColumn As Boolean = True
    Public ExportToExcelFile As Boolean = False
    Public ShowAdvancedSearch As Boolean = False
    Public ExpandAll As Boolean = True
    Public AllowSummaryRow As Boolean = False
    ''' <summary>
    ''' This stays Nothing unless a list is passed, so code reading it must handle the Nothing case.
    ''' </summary>
    Public LstOfDisplayingColumns As List(Of ColumnsSettings) = Nothing
    Public PrintToTelerikReport As Boolean = False
    Public ReportFillColumnName As String = ""
    Public ReportFontSize As Int32 = 0
    Public ShowZeros As Boolean = False
    Public Scode As Int32 = 0

    ''' <summary>
    ''' The optional parameters follow their own order: ShowAdvancedSearch_ comes right after
    ''' SortColumnName_ and before AllowGrouping_. Positional callers must follow this signature,
    ''' not the field order.
    ''' </summary>
    Sub New(ByVal FrmTitle_ As String, ByVal GridDataSource_ As DataTable, _
           Optional ByVal SortColumnName_ As String = "", _
           Optional ByVal ShowAdvancedSearch_ As Boolean = False, _
           Optional ByVal AllowGrouping_ As Boolean = False, _
           Optional ByVal ExpandAll_ As Boolean = True, _
           Optional ByVal AllowSorting_ As Boolean = False, _
           Optional ByVal BestFitColumn_ As Boolean = True, _
           Optional ByVal ExportToExcelFile_ As Boolean = False, _
           Optional ByVal LstOfDisplayingColumns_ As List(Of ColumnsSettings) = Nothing, _
           Optional ByVal AllowSummaryRow_ As Boolean = False, _
           Optional ByVal PrintToTelerikReport_ As Boolean = False, _
           Optional ByVal ReportFillColumnName_ As String = "", _
           Optional ByVal ReportFontSize_ As Int32 = 0, _
           Optional ByVal ShowZeros_ As Boolean = False, _
           Optional ByVal Scode_ As Int32 = 0)
        '
        FrmTitle = FrmTitle_
        SortColumnName = SortColumnName_
        ShowAdvancedSearch = ShowAdvancedSearch_
        GridDataSource = GridDataSource_
        AllowGrouping = AllowGrouping_
        AllowSorting = AllowSorting_
        BestFitColumn = BestFitColumn_
        ExportToExcelFile = ExportToExcelFile_
        LstOfDisplayingColumns = LstOfDisplayingColumns_
        ExpandAll = ExpandAll_
        AllowSummaryRow = AllowSummaryRow_
        PrintToTelerikReport = PrintToTelerikReport_
        ReportFillColumnName = ReportFillColumnName_
        ReportFontSize = ReportFontSize_
        ShowZeros = ShowZeros_
        Scode = Scode_
    End Sub
End Class
Public Class ColumnsSettings
    Public ColName_ As String = ""
    Public ColHeader_ As String = ""
    Public UseInGrouping_ As Boolean = False
    Public GroupingOrder_ As Int32 = 0
    ''' <summary>
    ''' ContentAlignment has no member with value 0 (TopLeft is 1), so the default means no
    ''' alignment was chosen.
    ''' </summary>
    Public txtDirection_ As ContentAlignment = 0
    ''' <summary>
    ''' The default of -1 lies outside any zero-based position.
    ''' </summary>
    Public NewIndex_ As Int32 = -1
    ''' <summary>
    ''' Nothing gives 0 for an Int32, but the constructor always overwrites this field, with 80 when
    ''' ColWidth is omitted.
    ''' </summary>
    Public ColWidth_ As Int32 = Nothing
    ''' <summary>
    ''' Nothing means no summary settings are given for this column.
    ''' </summary>
    Public SummaryRowSettings_ As SummaryRowFormatStrings = Nothing
    Public ColFormat_ As SoftexEngine.Softex_Library_Variables_and_Routines.enumFormatStrings = SoftexEngine.Softex_Library_Variables_and_Routines.enumFormatStrings.None
    Public ColUserFormat_ As String = ""

    ''' <summary>
    ''' The optional order is txtDirection, UseInGrouping, GroupingOrder, NewIndex, ColWidth,
    ''' ColFormat, ColUserFormat, then SummaryRowSettings. This differs from the field order, so
    ''' named arguments avoid mismatches.
    ''' </summary>
    Sub New(ByVal ColName As String, ByVal ColHeader As String, _
            Optional txtDirection As ContentAlignment = 0, _
            Optional UseInGrouping As Boolean = False, _
            Optional GroupingOrder As Int32 = 0, _
            Optional NewIndex As Int32 = -1, _
            Optional ColWidth As Int32 = 80, _
            Optional ColFormat As SoftexEngine.Softex_Library_Variables_and_Routines.enumFormatStrings = SoftexEngine.Softex_Library_Variables_and_Routines.enumFormatStrings.None, _
            Optional ColUserFormat As String = "", _
            Optional ByVal SummaryRowSettings As SummaryRowFormatStrings = Nothing)

        ColName_ = ColName
        ColHeader_ = ColHeader
        GroupingOrder_ = GroupingOrder
        UseInGrouping_ = UseInGrouping
        txtDirection_ = txtDirection
        NewIndex_ = NewIndex
        ColWidth_ = ColWidth
        ColFormat_ = ColFormat
        ColUserFormat_ = ColUserFormat
        SummaryRowSettings_ = SummaryRowSettings
    End Sub
End Class

Public Class SummaryRowFormatStrings
    Public FormatString As SoftexEngine.Softex_Library_Variables_and_Routines.enumFormatStrings = SoftexEngine.Softex_Library_Variables_and_Routines.enumFormatStrings.None
    ''' <summary>
    ''' This field has no initializer, but the constructor always sets it from a required parameter.
    ''' </summary>
    Public AggregateFunction As Telerik.WinControls.UI.GridAggregateFunction
    Public UserSummaryFormat As String = ""

    ''' <summary>
    ''' The format and the aggregate are required, while the custom format text defaults to an empty
    ''' string.
    ''' </summary>
    Sub New(ByVal FormatString_ As SoftexEngine.Softex_Library_Variables_and_Routines.enumFormatStrings, _
           ByVal AggregateFunction_ As Telerik.WinControls.UI.GridAggregateFunction, _
           Optional ByVal UserSummaryFormat_ As String = "")

        FormatString = FormatString_
        UserSummaryFormat = UserSummaryFormat_
        AggregateFunction = AggregateFunction_
    End Sub
End Class
