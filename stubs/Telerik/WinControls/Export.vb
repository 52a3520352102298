' Stand-in for Telerik UI for WinForms (Telerik.WinControls.UI.Export and .Export.ExcelML), which
' can't be had here. Written from the project's callers: ExportToExcelML writes the grid's shown
' columns and rows (group rows, data rows, summary rows) as a SpreadsheetML 2003 workbook (the XML
' .xls Excel opens), raising ExcelTableCreated for each sheet and ExcelCellFormatting for each
' header and data cell so handlers can change a cell's data and style.
Imports System.Globalization
Imports System.Xml
Imports Telerik.WinControls.UI.Export.ExcelML

Namespace Telerik.WinControls.UI.Export

    ''' <summary>How a column's values are written to Excel.</summary>
    Public Enum DisplayFormatType
        ''' <summary>
        ''' The stub declares only these four members; Telerik's DisplayFormatType has further
        ''' members in the numbering gaps. MakeData treats only Text specially, so any other value
        ''' takes the format-string path.
        ''' </summary>
        None = 0
        ShortDateTime = 8
        Text = 15
        Custom = 16
    End Enum

    ''' <summary>Exports a RadGridView to an Excel XML (SpreadsheetML) file.</summary>
    Partial Public Class ExportToExcelML
        ''' <summary>
        ''' The stub fixes each sheet at 65000 rows; Telerik's exporter makes this limit its
        ''' SheetMaxRows setting.
        ''' </summary>
        Private Const MaxRowsPerSheet As Integer = 65000

        Private ReadOnly _grid As RadGridView
        Private _currentTable As TableElement

        Public Event ExcelCellFormatting As ExcelCellFormattingEventHandler
        Public Event ExcelTableCreated As ExcelTableCreatedEventHandler

        Public Sub New(ByVal grid As RadGridView)
            _grid = grid
        End Sub

        ''' <summary>Carries the grid's look (header band, fonts, alignment, row heights) into the file.</summary>
        Public Property ExportVisualSettings As Boolean

        Public Property SheetName As String = "Sheet"

        ''' <summary>Writes the workbook to the file.</summary>
        Public Sub RunExport(ByVal fileName As String)
            ' The stub writes only the master template's rows; Telerik's exporter can also write
            ' child templates through its ExportHierarchy setting.
            Dim template As GridViewTemplate = _grid.MasterTemplate
            ' Hidden columns are always left out here; Telerik's exporter chooses this with its
            ' HiddenColumnOption setting.
            Dim columns As List(Of GridViewDataColumn) = template.Columns.Where(Function(c) c.IsVisible).ToList()

            ' The rows as the grid shows them: group header rows, data rows, then the totals.
            Dim shown As New List(Of GridViewRowInfo)
            AddShown(shown, template.ChildRows)
            Dim summaries As New List(Of GridViewRowInfo)
            ' The stub writes only the bottom summary rows, and only on the last sheet; Telerik's
            ' exporter chooses which summaries go out with its SummariesExportOption setting.
            For Each s As GridViewSummaryRowItem In template.SummaryRowsBottom
                summaries.Add(New GridViewSummaryRowInfo(template, s))
            Next

            Dim tables As New List(Of TableElement)
            Dim headerRow As New GridViewTableHeaderRowInfo(template)
            Dim dataIndex As Integer = 0
            Dim position As Integer = 0
            Do
                Dim table As New TableElement With {.Name = If(tables.Count = 0, SheetName & "1", SheetName & (tables.Count + 1).ToString())}
                table.ColumnCount = columns.Count
                _currentTable = table
                RaiseEvent ExcelTableCreated(Me, New ExcelTableCreatedEventArgs(table, tables.Count))

                ' Header
                Dim hr As New RowElement
                If ExportVisualSettings Then hr.Height = _grid.TableElement.TableHeaderHeight * 0.75
                For Each c As GridViewDataColumn In columns
                    Dim style As SingleStyleElement = NewCellStyle(c, True)
                    Dim cell As New CellElement With {.Data = New DataElement With {.DataItem = c.HeaderText}, .Style = style}
                    RaiseEvent ExcelCellFormatting(Me, New ExcelCellFormattingEventArgs(-1, c.Index, New GridViewCellInfo(headerRow, c), cell, style, GetType(GridViewTableHeaderRowInfo)))
                    hr.Cells.Add(cell)
                Next
                table.Rows.Add(hr)

                ' Rows
                Dim count As Integer = 0
                While position < shown.Count AndAlso count < MaxRowsPerSheet
                    Dim r As GridViewRowInfo = shown(position)
                    position += 1
                    count += 1
                    Dim row As New RowElement
                    If ExportVisualSettings Then row.Height = _grid.TableElement.RowHeight * 0.75
                    If TypeOf r Is GridViewGroupRowInfo Then
                        Dim g As GridViewGroupRowInfo = DirectCast(r, GridViewGroupRowInfo)
                        Dim style As New SingleStyleElement
                        style.FontStyle.Bold = True
                        If ExportVisualSettings Then
                            style.InteriorStyle.Color = Color.FromArgb(235, 235, 235)
                        End If
                        ' The stub raises no ExcelCellFormatting for group rows or for the summary
                        ' rows below; Telerik's exporter raises it for those rows too, and
                        ' GridRowInfoType tells which kind of row it is.
                        row.Cells.Add(New CellElement With {.Data = New DataElement With {.DataItem = g.HeaderText}, .Style = style, .MergeAcross = Math.Max(0, columns.Count - 1)})
                    Else
                        For Each c As GridViewDataColumn In columns
                            Dim style As SingleStyleElement = NewCellStyle(c, False)
                            Dim cell As New CellElement With {.Data = MakeData(c, r.GetCellValue(c), style), .Style = style}
                            RaiseEvent ExcelCellFormatting(Me, New ExcelCellFormattingEventArgs(dataIndex, c.Index, New GridViewCellInfo(r, c), cell, style, r.GetType()))
                            row.Cells.Add(cell)
                        Next
                        dataIndex += 1
                    End If
                    table.Rows.Add(row)
                End While

                If position >= shown.Count Then
                    For Each sr As GridViewRowInfo In summaries
                        Dim row As New RowElement
                        For Each c As GridViewDataColumn In columns
                            Dim style As SingleStyleElement = NewCellStyle(c, False)
                            style.FontStyle.Bold = True
                            Dim text As String = CStr(sr.GetCellValue(c))
                            row.Cells.Add(New CellElement With {.Data = New DataElement With {.DataItem = If(String.IsNullOrEmpty(text), Nothing, text)}, .Style = style})
                        Next
                        table.Rows.Add(row)
                    Next
                End If
                tables.Add(table)
            Loop While position < shown.Count

            WriteWorkbook(fileName, tables)
        End Sub

        Private Shared Sub AddShown(ByVal list As List(Of GridViewRowInfo), ByVal rows As IList(Of GridViewRowInfo))
            For Each r As GridViewRowInfo In rows
                list.Add(r)
                If TypeOf r Is GridViewGroupRowInfo Then AddShown(list, r.ChildRows)
            Next
        End Sub

        ''' <summary>
        ''' Adds a row of its own to the sheet (a title): one cell per text, a single text spanning
        ''' every column. The returned style is the row's, for the caller to dress.
        ''' </summary>
        Public Function AddCustomExcelRow(ByVal tableElement As TableElement, ByVal rowHeight As Integer, ByVal ParamArray cellValues() As String) As SingleStyleElement
            Dim style As New SingleStyleElement
            Dim row As New RowElement With {.Height = rowHeight}
            Dim values() As String = If(cellValues, New String() {})
            For Each v As String In values
                Dim cell As New CellElement With {.Data = New DataElement With {.DataItem = v}, .Style = style}
                If values.Length = 1 Then cell.MergeAcross = Math.Max(0, tableElement.ColumnCount - 1)
                row.Cells.Add(cell)
            Next
            tableElement.Rows.Add(row)
            Return style
        End Function

        Private Function NewCellStyle(ByVal c As GridViewDataColumn, ByVal header As Boolean) As SingleStyleElement
            Dim style As New SingleStyleElement
            ' With ExportVisualSettings, the stub uses fixed grey fills and takes only the grid's
            ' font size. Telerik's exporter takes colours and fonts from the grid's own visual
            ' elements.
            If Not ExportVisualSettings Then
                If header Then style.FontStyle.Bold = True
                Return style
            End If
            Dim f As Font = _grid.Font
            style.FontStyle.Size = f.SizeInPoints
            style.AlignmentElement.VerticalAlignment = VerticalAlignmentType.Center
            If header Then
                style.FontStyle.Bold = True
                style.AlignmentElement.HorizontalAlignment = HorizontalAlignmentType.Center
                style.InteriorStyle.Color = Color.FromArgb(221, 221, 221)
            Else
                style.AlignmentElement.HorizontalAlignment = ToHorizontal(c.TextAlignment)
                style.AlignmentElement.WrapText = c.WrapText
                style.InteriorStyle.Color = Color.FromArgb(250, 250, 250)
            End If
            Return style
        End Function

        Private Shared Function ToHorizontal(ByVal a As ContentAlignment) As HorizontalAlignmentType
            Select Case a
                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                    Return HorizontalAlignmentType.Center
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    Return HorizontalAlignmentType.Right
                Case Else
                    Return HorizontalAlignmentType.Left
            End Select
        End Function

        ''' <summary>The cell's data as Excel gets it, with the number format its column asks for.</summary>
        Private Shared Function MakeData(ByVal c As GridViewDataColumn, ByVal value As Object, ByVal style As SingleStyleElement) As DataElement
            Dim data As New DataElement
            If value Is Nothing OrElse IsDBNull(value) OrElse TypeOf value Is Image OrElse TypeOf value Is Byte() Then Return data
            If c.ExcelExportType = DisplayFormatType.Text Then
                data.DataItem = c.FormatValue(value)
                Return data
            End If
            data.DataItem = value
            Dim fmt As String = ""
            If c.ExcelExportFormatString.Length > 0 Then
                fmt = c.ExcelExportFormatString
            ElseIf TypeOf value Is DateTime Then
                fmt = InnerFormat(c.FormatString)
                If fmt.Length <= 1 Then fmt = If(fmt = "d", "Short Date", "General Date")
            ElseIf GridViewTemplate.IsNumericType(value.GetType()) Then
                fmt = NumberFormatFor(InnerFormat(c.FormatString))
            End If
            style.NumberFormat.FormatString = fmt
            Return data
        End Function

        ''' <summary>"dd/MM/yyyy" from "{0:dd/MM/yyyy}"; a plain format as it is.</summary>
        Private Shared Function InnerFormat(ByVal fmt As String) As String
            If String.IsNullOrEmpty(fmt) Then Return ""
            Dim i As Integer = fmt.IndexOf("{0:", StringComparison.Ordinal)
            If i < 0 Then Return If(fmt.Contains("{"), "", fmt)
            Dim j As Integer = fmt.IndexOf("}"c, i)
            If j < 0 Then Return ""
            Return fmt.Substring(i + 3, j - i - 3)
        End Function

        ''' <summary>The Excel number format of a .NET one: N2 gives #,##0.00, F2 gives 0.00.</summary>
        Private Shared Function NumberFormatFor(ByVal fmt As String) As String
            If fmt.Length = 0 Then Return ""
            Dim kind As Char = Char.ToUpperInvariant(fmt(0))
            Dim digits As Integer = 2
            If fmt.Length > 1 AndAlso Not Integer.TryParse(fmt.Substring(1), digits) Then Return fmt
            If fmt.Length = 1 AndAlso (kind = "D"c) Then digits = 0
            Dim dec As String = If(digits > 0, "." & New String("0"c, digits), "")
            Select Case kind
                Case "N"c : Return "#,##0" & dec
                Case "F"c : Return "0" & dec
                Case "D"c : Return "0"
                Case "C"c : Return "Currency"
                Case "P"c : Return "0" & dec & "%"
                Case Else : Return If(fmt.Length > 1 AndAlso Not Char.IsDigit(fmt(1)), fmt, "")
            End Select
        End Function

#Region "Writing"
        Private Const SS As String = "urn:schemas-microsoft-com:office:spreadsheet"

        Private Shared Sub WriteWorkbook(ByVal fileName As String, ByVal tables As List(Of TableElement))
            ' Styles are shared by every cell that looks the same.
            Dim styleIds As New Dictionary(Of String, String)
            Dim styleOrder As New List(Of KeyValuePair(Of String, SingleStyleElement))
            For Each t As TableElement In tables
                For Each r As RowElement In t.Rows
                    For Each c As CellElement In r.Cells
                        If c.Style Is Nothing Then Continue For
                        Dim key As String = c.Style.Key()
                        If key.Length = 0 Then
                            c.StyleId = Nothing
                        Else
                            If Not styleIds.ContainsKey(key) Then
                                styleIds.Add(key, "s" & (styleIds.Count + 1).ToString(CultureInfo.InvariantCulture))
                                styleOrder.Add(New KeyValuePair(Of String, SingleStyleElement)(styleIds(key), c.Style))
                            End If
                            c.StyleId = styleIds(key)
                        End If
                    Next
                Next
            Next

            Dim settings As New XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False)}
            Using w As XmlWriter = XmlWriter.Create(fileName, settings)
                w.WriteStartDocument()
                w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                w.WriteStartElement("", "Workbook", SS)
                w.WriteAttributeString("xmlns", "o", Nothing, "urn:schemas-microsoft-com:office:office")
                w.WriteAttributeString("xmlns", "x", Nothing, "urn:schemas-microsoft-com:office:excel")
                w.WriteAttributeString("xmlns", "ss", Nothing, SS)
                w.WriteAttributeString("xmlns", "html", Nothing, "http://www.w3.org/TR/REC-html40")

                w.WriteStartElement("", "Styles", SS)
                w.WriteStartElement("", "Style", SS)
                w.WriteAttributeString("ss", "ID", SS, "Default")
                w.WriteAttributeString("ss", "Name", SS, "Normal")
                w.WriteStartElement("", "Alignment", SS)
                w.WriteAttributeString("ss", "Vertical", SS, "Bottom")
                w.WriteEndElement()
                w.WriteEndElement()
                For Each s As KeyValuePair(Of String, SingleStyleElement) In styleOrder
                    s.Value.Write(w, s.Key)
                Next
                w.WriteEndElement()

                For Each t As TableElement In tables
                    w.WriteStartElement("", "Worksheet", SS)
                    w.WriteAttributeString("ss", "Name", SS, Clean(t.Name))
                    w.WriteStartElement("", "Table", SS)
                    For Each r As RowElement In t.Rows
                        w.WriteStartElement("", "Row", SS)
                        If r.Height > 0 Then
                            w.WriteAttributeString("ss", "AutoFitHeight", SS, "0")
                            w.WriteAttributeString("ss", "Height", SS, r.Height.ToString("0.##", CultureInfo.InvariantCulture))
                        End If
                        For Each c As CellElement In r.Cells
                            w.WriteStartElement("", "Cell", SS)
                            If c.StyleId IsNot Nothing Then w.WriteAttributeString("ss", "StyleID", SS, c.StyleId)
                            If c.MergeAcross > 0 Then w.WriteAttributeString("ss", "MergeAcross", SS, c.MergeAcross.ToString(CultureInfo.InvariantCulture))
                            WriteData(w, If(c.Data Is Nothing, Nothing, c.Data.DataItem))
                            w.WriteEndElement()
                        Next
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                    w.WriteEndElement()
                Next

                w.WriteEndElement()
                w.WriteEndDocument()
            End Using
        End Sub

        Private Shared Sub WriteData(ByVal w As XmlWriter, ByVal value As Object)
            If value Is Nothing OrElse IsDBNull(value) Then Return
            Dim type As String
            Dim text As String
            If TypeOf value Is DateTime Then
                type = "DateTime"
                text = DirectCast(value, DateTime).ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture)
            ElseIf TypeOf value Is Boolean Then
                type = "Boolean"
                text = If(CBool(value), "1", "0")
            ElseIf GridViewTemplate.IsNumericType(value.GetType()) Then
                type = "Number"
                text = Convert.ToString(value, CultureInfo.InvariantCulture)
            Else
                type = "String"
                text = Clean(value.ToString())
            End If
            w.WriteStartElement("", "Data", SS)
            w.WriteAttributeString("ss", "Type", SS, type)
            w.WriteString(text)
            w.WriteEndElement()
        End Sub

        ''' <summary>Drops characters XML can't hold.</summary>
        Private Shared Function Clean(ByVal s As String) As String
            If s Is Nothing Then Return ""
            Dim sb As New Text.StringBuilder(s.Length)
            For Each ch As Char In s
                If XmlConvert.IsXmlChar(ch) OrElse Char.IsSurrogate(ch) Then sb.Append(ch)
            Next
            Return sb.ToString()
        End Function
#End Region
    End Class

End Namespace

Namespace Telerik.WinControls.UI.Export.ExcelML

    Public Enum HorizontalAlignmentType
        Automatic = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum VerticalAlignmentType
        Automatic = 0
        Center = 3
    End Enum

    Public Enum InteriorPatternType
        None = 0
        Solid = 1
    End Enum

    ''' <summary>A sheet's table: its name and rows.</summary>
    Partial Public Class TableElement
        Public Property Name As String = "Sheet1"
        Public ReadOnly Property Rows As New List(Of RowElement)
        Friend ColumnCount As Integer
    End Class

    ''' <summary>A row of a sheet (Height in points; 0 lets Excel size it).</summary>
    Partial Public Class RowElement
        Public Property Height As Double
        Public ReadOnly Property Cells As New List(Of CellElement)
    End Class

    ''' <summary>A cell of a sheet: its data, its style, and how many cells to its right it spans.</summary>
    Partial Public Class CellElement
        Public Property Data As DataElement = New DataElement()
        Public Property MergeAcross As Integer
        Friend Style As SingleStyleElement
        Friend StyleId As String
    End Class

    ''' <summary>The value of a cell; its type (text, number, date, yes/no) follows the value.</summary>
    Partial Public Class DataElement
        Public Property DataItem As Object
    End Class

    Partial Public Class AlignmentElement
        Public Property HorizontalAlignment As HorizontalAlignmentType = HorizontalAlignmentType.Automatic
        Public Property VerticalAlignment As VerticalAlignmentType = VerticalAlignmentType.Automatic
        Public Property WrapText As Boolean
    End Class

    ''' <summary>The background of a cell (no colour: none).</summary>
    Partial Public Class InteriorStyleElement
        Public Property Color As Color = Color.Empty
        Public Property Pattern As InteriorPatternType = InteriorPatternType.Solid
    End Class

    Partial Public Class FontStyleElement
        Public Property Size As Single
        Public Property Color As Color = Color.Empty
        Public Property Bold As Boolean
    End Class

    ''' <summary>An Excel number format ("Short Date", "#,##0.00", "dd/MM/yyyy HH:mm" ...).</summary>
    Partial Public Class NumberFormatElement
        Public Property FormatString As String = ""
    End Class

    ''' <summary>The style of one cell (or of a custom row).</summary>
    Partial Public Class SingleStyleElement
        Public ReadOnly Property AlignmentElement As New AlignmentElement
        Public ReadOnly Property InteriorStyle As New InteriorStyleElement
        Public ReadOnly Property FontStyle As New FontStyleElement
        Public ReadOnly Property NumberFormat As New NumberFormatElement

        Private Shared Function Hex(ByVal c As Color) As String
            Return "#" & c.R.ToString("X2") & c.G.ToString("X2") & c.B.ToString("X2")
        End Function

        ''' <summary>The style's settings as text: equal texts mean one shared style ("" for none).</summary>
        Friend Function Key() As String
            Dim sb As New Text.StringBuilder
            With AlignmentElement
                If .HorizontalAlignment <> HorizontalAlignmentType.Automatic Then sb.Append("h=").Append(.HorizontalAlignment).Append(";"c)
                If .VerticalAlignment <> VerticalAlignmentType.Automatic Then sb.Append("v=").Append(.VerticalAlignment).Append(";"c)
                If .WrapText Then sb.Append("w;")
            End With
            With FontStyle
                If .Size > 0 Then sb.Append("fs=").Append(.Size.ToString(CultureInfo.InvariantCulture)).Append(";"c)
                If Not .Color.IsEmpty Then sb.Append("fc=").Append(Hex(.Color)).Append(";"c)
                If .Bold Then sb.Append("b;")
            End With
            If Not InteriorStyle.Color.IsEmpty AndAlso InteriorStyle.Pattern <> InteriorPatternType.None Then
                sb.Append("ic=").Append(Hex(InteriorStyle.Color)).Append(",").Append(InteriorStyle.Pattern).Append(";"c)
            End If
            If NumberFormat.FormatString.Length > 0 Then sb.Append("nf=").Append(NumberFormat.FormatString).Append(";"c)
            Return sb.ToString()
        End Function

        Friend Sub Write(ByVal w As XmlWriter, ByVal id As String)
            Const SS As String = "urn:schemas-microsoft-com:office:spreadsheet"
            w.WriteStartElement("", "Style", SS)
            w.WriteAttributeString("ss", "ID", SS, id)
            With AlignmentElement
                If .HorizontalAlignment <> HorizontalAlignmentType.Automatic OrElse .VerticalAlignment <> VerticalAlignmentType.Automatic OrElse .WrapText Then
                    w.WriteStartElement("", "Alignment", SS)
                    If .HorizontalAlignment <> HorizontalAlignmentType.Automatic Then w.WriteAttributeString("ss", "Horizontal", SS, .HorizontalAlignment.ToString())
                    If .VerticalAlignment <> VerticalAlignmentType.Automatic Then w.WriteAttributeString("ss", "Vertical", SS, .VerticalAlignment.ToString())
                    If .WrapText Then w.WriteAttributeString("ss", "WrapText", SS, "1")
                    w.WriteEndElement()
                End If
            End With
            With FontStyle
                If .Size > 0 OrElse Not .Color.IsEmpty OrElse .Bold Then
                    w.WriteStartElement("", "Font", SS)
                    If .Size > 0 Then w.WriteAttributeString("ss", "Size", SS, .Size.ToString("0.##", CultureInfo.InvariantCulture))
                    If Not .Color.IsEmpty Then w.WriteAttributeString("ss", "Color", SS, Hex(.Color))
                    If .Bold Then w.WriteAttributeString("ss", "Bold", SS, "1")
                    w.WriteEndElement()
                End If
            End With
            If Not InteriorStyle.Color.IsEmpty AndAlso InteriorStyle.Pattern <> InteriorPatternType.None Then
                w.WriteStartElement("", "Interior", SS)
                w.WriteAttributeString("ss", "Color", SS, Hex(InteriorStyle.Color))
                w.WriteAttributeString("ss", "Pattern", SS, InteriorStyle.Pattern.ToString())
                w.WriteEndElement()
            End If
            If NumberFormat.FormatString.Length > 0 Then
                w.WriteStartElement("", "NumberFormat", SS)
                w.WriteAttributeString("ss", "Format", SS, NumberFormat.FormatString)
                w.WriteEndElement()
            End If
            w.WriteEndElement()
        End Sub
    End Class

    ''' <summary>A cell about to be written: handlers change its data and style.</summary>
    Partial Public Class ExcelCellFormattingEventArgs
        Inherits EventArgs

        Public Sub New(ByVal gridRowIndex As Integer, ByVal gridColumnIndex As Integer, ByVal gridCellInfo As GridViewCellInfo, ByVal excelCellElement As CellElement, ByVal excelStyleElement As SingleStyleElement, ByVal gridRowInfoType As Type)
            Me.GridRowIndex = gridRowIndex
            Me.GridColumnIndex = gridColumnIndex
            Me.GridCellInfo = gridCellInfo
            Me.ExcelCellElement = excelCellElement
            Me.ExcelStyleElement = excelStyleElement
            Me.GridRowInfoType = gridRowInfoType
        End Sub

        ''' <summary>The data row's place among the written rows (-1 for the header row).</summary>
        Public ReadOnly Property GridRowIndex As Integer
        Public ReadOnly Property GridColumnIndex As Integer
        Public ReadOnly Property GridCellInfo As GridViewCellInfo
        Public ReadOnly Property ExcelCellElement As CellElement
        Public ReadOnly Property ExcelStyleElement As SingleStyleElement
        Public ReadOnly Property GridRowInfoType As Type
    End Class

    ''' <summary>A sheet's table was made (before its rows are written).</summary>
    Partial Public Class ExcelTableCreatedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal excelTableElement As TableElement, ByVal sheetIndex As Integer)
            Me.ExcelTableElement = excelTableElement
            Me.SheetIndex = sheetIndex
        End Sub

        Public ReadOnly Property ExcelTableElement As TableElement
        Public ReadOnly Property SheetIndex As Integer
    End Class

    Public Delegate Sub ExcelCellFormattingEventHandler(ByVal sender As Object, ByVal e As ExcelCellFormattingEventArgs)
    Public Delegate Sub ExcelTableCreatedEventHandler(ByVal sender As Object, ByVal e As ExcelTableCreatedEventArgs)

End Namespace
