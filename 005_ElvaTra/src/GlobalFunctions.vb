' Turns the visible columns and bound rows of a DataGridView or RadGridView into a Report3 that is
' either shown right away or returned to the caller. The grid overloads read each column's
' alignment and mirror left and right for Arabic. They build one RepColumns per column through
' addColumn, sort the list by OrderId and take a DataView from the grid's DataSource. They then
' call the list-based overloads, which take a width constant from the requested EnumReportSize or,
' for All, from the FrmChooseRepSize dialog, reading the shared SoftexEngine.IfCancel flag once
' that dialog closes.
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing
Imports System.Windows.Forms
Imports Telerik.WinControls.UI

''' <summary>
''' Module members are shared and can be called unqualified from anywhere in the project, which is
''' how the grid overloads reach the list-based ones.
''' </summary>
Public Module GlobalFunctions

#Region "Constants"

    ''' <summary>
    ''' The F suffix makes 0.7 a Single literal that is widened to Double, so the stored value is
    ''' the nearest Single to 0.7 (about 0.69999999) rather than the Double 0.7.
    ''' </summary>
    Friend Const ColHeight As Double = 0.7F
    Friend Const ColGPHeight As Double = 1.0 '1 cm
    ''' <summary>
    ''' Passed as the width argument of every Report3 built here for A3, as A4Width is for A4, so
    ''' changing one of these values resizes every report of that size produced by this module.
    ''' </summary>
    Friend Const A3Width As Integer = 1530 '54 cm
    Friend Const A4Width As Integer = 1066 '37.6 cm

#End Region

    ''' <summary>
    ''' A3 and A4 fix the width up front; All means no size was given, so the list-based overloads
    ''' open FrmChooseRepSize and use the size it reports.
    ''' </summary>
    Public Enum EnumReportSize
        All
        A4
        A3
    End Enum

    ''' <summary>
    ''' Friend, so any code in the assembly can read or change it; it starts as Arabic.
    ''' </summary>
    Friend DefaultLang As SoftexEngine.Languages = SoftexEngine.Languages.Arabic

#Region "Export DataView or Datatable"

    Public Sub ExportToTelerik(ByVal Cols As List(Of RepColumns),
                               ByVal L As SoftexEngine.Languages,
                               ByVal RepTitle As String, _
                               ByVal DataSource As DataView, _
                               Optional ByVal FillColumnName As String = "",
                               Optional ByVal ReportSize As EnumReportSize = EnumReportSize.All,
                               Optional ByVal GroupBy As List(Of RepColumns) = Nothing,
                               Optional ByVal FontSize As Integer = Nothing)
        ' Builds and displays a report from a ready column list and DataView; FontSize defaults to
        ' Nothing, which for an Integer is 0, the same value the grid overloads pass by default.
        Dim MyRep As Report3 = Nothing

        ' The A3 and A4 branches show the report with the two-argument ShowTelerikReport call;
        ' only the All branch passes the extra arguments and the column list.
        Select Case ReportSize
            Case EnumReportSize.A3
                MyRep = New Report3(Cols, L, RepTitle, DataSource, A3Width, FillColumnName, GroupBy, FontSize)
                SoftexEngine.ShowTelerikReport(MyRep, RepTitle)

            Case EnumReportSize.A4
                MyRep = New Report3(Cols, L, RepTitle, DataSource, A4Width, FillColumnName, GroupBy, FontSize)
                SoftexEngine.ShowTelerikReport(MyRep, RepTitle)

            Case EnumReportSize.All

                ' ShowDialog is modal, so the lines below run only after the dialog closes, and
                ' Using disposes it only after its ReportSize has been read. Cancellation is taken
                ' from the shared SoftexEngine.IfCancel flag rather than from the dialog, so this
                ' path relies on that flag reflecting this dialog's outcome when ShowDialog
                ' returns.
                Using Choose As New FrmChooseRepSize
                    Choose.ShowDialog()
                    If SoftexEngine.IfCancel = True Then Exit Sub

                    ' Example: choosing A3 builds the report with width 1530, choosing A4 with
                    ' 1066.
                    If Choose.ReportSize = EnumReportSize.A3 Then
                        MyRep = New Report3(Cols, L, RepTitle, DataSource, A3Width, FillColumnName, GroupBy, FontSize)

                    ElseIf Choose.ReportSize = EnumReportSize.A4 Then
                        MyRep = New Report3(Cols, L, RepTitle, DataSource, A4Width, FillColumnName, GroupBy, FontSize)

                    End If
                End Using

                ' One ListItem per entry of Cols, pairing HeaderText with ColumnName in the same
                ' order as Cols, handed over as the last argument of the long ShowTelerikReport
                ' call.
                Dim li As New List(Of SoftexEngine.SoftexCTLS2.ListItem)

                With li
                    For Each ct As RepColumns In Cols
                        .Add(New SoftexEngine.SoftexCTLS2.ListItem(ct.HeaderText, ct.ColumnName))
                    Next
                End With

                SoftexEngine.ShowTelerikReport(MyRep, RepTitle, True, True, True, "", "", "", Nothing, False, "", False, li)

        End Select

    End Sub

    Public Function GetTelerikReport(ByVal Cols As List(Of RepColumns),
                               ByVal L As SoftexEngine.Languages,
                               ByVal RepTitle As String, _
                               ByVal DataSource As DataView, _
                               Optional ByVal FillColumnName As String = "",
                               Optional ByVal ReportSize As EnumReportSize = EnumReportSize.All,
                               Optional ByVal GroupBy As List(Of RepColumns) = Nothing,
                               Optional ByVal FontSize As Integer = Nothing,
                               Optional ByVal IsSubReport As Boolean = False,
                               Optional ByVal DefaultString As String = "") As Telerik.Reporting.Report
        ' Same size selection as ExportToTelerik, but the Report3 is returned instead of shown,
        ' and IsSubReport and DefaultString are also forwarded to the constructor.
        Dim MyRep As Report3 = Nothing

        Select Case ReportSize
            Case EnumReportSize.A3
                MyRep = New Report3(Cols, L, RepTitle, DataSource, A3Width, FillColumnName, GroupBy, FontSize, IsSubReport, DefaultString)

            Case EnumReportSize.A4
                MyRep = New Report3(Cols, L, RepTitle, DataSource, A4Width, FillColumnName, GroupBy, FontSize, IsSubReport, DefaultString)

            Case EnumReportSize.All

                Using Choose As New FrmChooseRepSize
                    Choose.ShowDialog()
                    ' Exit Function here returns the default value of the reference return type,
                    ' so a cancelled dialog yields Nothing.
                    If SoftexEngine.IfCancel = True Then Exit Function

                    If Choose.ReportSize = EnumReportSize.A3 Then
                        MyRep = New Report3(Cols, L, RepTitle, DataSource, A3Width, FillColumnName, GroupBy, FontSize, IsSubReport, DefaultString)

                    ElseIf Choose.ReportSize = EnumReportSize.A4 Then
                        MyRep = New Report3(Cols, L, RepTitle, DataSource, A4Width, FillColumnName, GroupBy, FontSize, IsSubReport, DefaultString)

                    End If
                End Using
        End Select

        ' Report3 is returned through its base type Telerik.Reporting.Report, which is what the
        ' grid overloads store.
        Return MyRep

    End Function

#End Region

#Region "Export Telerik or DataGridView"

    'Export Telerik or GridView without groups
    Public Sub ExportToTelerik(
                                ByVal Grd As DataGridView, _
                                ByVal L As SoftexEngine.Languages, _
                                ByVal RepTitle As String, _
                                Optional ByVal FillColumnName As String = "",
                                Optional ByVal ReportSize As EnumReportSize = EnumReportSize.All,
                                Optional ByVal GroupBy As List(Of RepColumns) = Nothing,
                                Optional ByVal FontSize As Integer = 0)

        ' Only visible DataGridViewTextBoxColumn columns reach the report; checkbox, image, button
        ' and combo columns are skipped. Here GroupBy does not remove any column and is only
        ' forwarded.
        Dim GridCol As DataGridViewColumn

        Dim Col_List As New List(Of RepColumns)

        For Each GridCol In Grd.Columns
            If GridCol.Visible = True And TypeOf GridCol Is DataGridViewTextBoxColumn = True Then
                'Detect whether column alignment is LEFT or CENTER or RIGHT

                Dim alignment As DataGridViewContentAlignment = GridCol.DefaultCellStyle.Alignment
                ' Centred alignments stay centred. Left alignments and NotSet become Right for
                ' Arabic and Left for English, and right alignments become Left for Arabic and
                ' Right for English. Example: a MiddleLeft column exported in Arabic gets
                ' HorizontalAlign.Right. For a language value other than Arabic or English no
                ' inner case matches and the column is left out.
                Select Case alignment
                    Case DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.TopCenter
                        addColumn(Col_List, GridCol, HorizontalAlign.Center)
                    Case DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.NotSet, DataGridViewContentAlignment.BottomLeft, DataGridViewContentAlignment.TopLeft
                        Select Case L
                            Case SoftexEngine.Languages.Arabic
                                addColumn(Col_List, GridCol, HorizontalAlign.Right)
                            Case SoftexEngine.Languages.English
                                addColumn(Col_List, GridCol, HorizontalAlign.Left)
                        End Select

                    Case DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight, DataGridViewContentAlignment.TopRight
                        Select Case L
                            Case SoftexEngine.Languages.Arabic
                                addColumn(Col_List, GridCol, HorizontalAlign.Left)
                            Case SoftexEngine.Languages.English
                                addColumn(Col_List, GridCol, HorizontalAlign.Right)
                        End Select

                End Select

            End If
        Next

        'Sort Columns as you exported nicely
        Col_List.Sort(Function(col1, col2)
                          ' Col_List was filled in Columns collection order; this reorders it by
                          ' OrderId. List.Sort is not stable, so columns with equal OrderId may
                          ' come out in either order.
                          Return col1.OrderId.CompareTo(col2.OrderId)
                      End Function)
        Try

            ' Only a DataTable, through its DefaultView so that view's RowFilter and Sort carry
            ' into the report, or a DataView is handled; any other DataSource, including Nothing,
            ' produces no report and no message.
            If TypeOf Grd.DataSource Is DataTable Then
                ExportToTelerik(Col_List, L, RepTitle, DirectCast(Grd.DataSource, DataTable).DefaultView, FillColumnName, ReportSize, GroupBy, FontSize)

            ElseIf TypeOf Grd.DataSource Is DataView Then
                ExportToTelerik(Col_List, L, RepTitle, DirectCast(Grd.DataSource, DataView), FillColumnName, ReportSize, GroupBy, FontSize)

            End If
        Catch ex As Exception
            ' Exceptions from building or showing the report are logged and not rethrown, so the
            ' caller is not told that the export failed.
            SoftexEngine.LogError(ex.ToString)
        End Try
    End Sub

    Public Sub ExportToTelerik(
                               ByVal Grd As RadGridView, _
                               ByVal L As SoftexEngine.Languages, _
                               ByVal RepTitle As String, _
                               Optional ByVal FillColumnName As String = "",
                               Optional ByVal ReportSize As EnumReportSize = EnumReportSize.All,
                               Optional ByVal GroupBy As List(Of RepColumns) = Nothing,
                               Optional ByVal FontSize As Integer = 0)

        ' Works like the DataGridView overload, except that any visible column whose Name equals a
        ' ColumnName in GroupBy is kept out of the column list, while GroupBy itself is still
        ' passed on.
        Dim GridCol As GridViewDataColumn

        Dim Col_List As New List(Of RepColumns)
        Dim IsGroup As Boolean

        For Each GridCol In Grd.Columns
            ' Reset for each column so that a match on an earlier column does not carry over.
            IsGroup = False

            If GridCol.IsVisible = True And TypeOf GridCol Is GridViewDataColumn = True Then

                If Not IsNothing(GroupBy) Then
                    If GroupBy.Count > 0 Then
                        For Each MyCol As RepColumns In GroupBy
                            ' The match is on the grid column's Name, not its header text, and the
                            ' first match ends the scan.
                            If GridCol.Name = MyCol.ColumnName Then
                                'The field is Grouped field..
                                IsGroup = True
                                Exit For
                            End If
                        Next
                    End If
                End If

                If IsGroup = False Then
                    'Detect whether column alignment is LEFT or CENTER or RIGHT
                    Select Case GridCol.TextAlignment
                        ' ContentAlignment has no NotSet member and its nine values are all listed
                        ' across the three groups; the language mirroring follows the same rule as
                        ' the DataGridView overload.
                        Case ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter, ContentAlignment.TopCenter
                            addColumn(Col_List, GridCol, HorizontalAlign.Center)
                        Case ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft, ContentAlignment.TopLeft
                            Select Case L
                                Case SoftexEngine.Languages.Arabic
                                    addColumn(Col_List, GridCol, HorizontalAlign.Right)
                                Case SoftexEngine.Languages.English
                                    addColumn(Col_List, GridCol, HorizontalAlign.Left)
                            End Select

                        Case ContentAlignment.MiddleRight, ContentAlignment.BottomRight, ContentAlignment.TopRight
                            Select Case L
                                Case SoftexEngine.Languages.Arabic
                                    addColumn(Col_List, GridCol, HorizontalAlign.Left)
                                Case SoftexEngine.Languages.English
                                    addColumn(Col_List, GridCol, HorizontalAlign.Right)
                            End Select

                    End Select

                End If
            End If
        Next

        'Sort Columns as you exported nicely
        Col_List.Sort(Function(col1, col2)
                          Return col1.OrderId.CompareTo(col2.OrderId)
                      End Function)
        Try

            ' Same DataSource handling and error logging as the DataGridView overload.
            If TypeOf Grd.DataSource Is DataTable Then
                ExportToTelerik(Col_List, L, RepTitle, DirectCast(Grd.DataSource, DataTable).DefaultView, FillColumnName, ReportSize, GroupBy, FontSize)

            ElseIf TypeOf Grd.DataSource Is DataView Then
                ExportToTelerik(Col_List, L, RepTitle, DirectCast(Grd.DataSource, DataView), FillColumnName, ReportSize, GroupBy, FontSize)

            End If
        Catch ex As Exception
            SoftexEngine.LogError(ex.ToString)
        End Try
    End Sub

    'Export Telerik or GridView without groups
    Public Function GetTelerikReport(
                                ByVal Grd As DataGridView, _
                                ByVal L As SoftexEngine.Languages, _
                                ByVal RepTitle As String, _
                                Optional ByVal FillColumnName As String = "",
                                Optional ByVal ReportSize As EnumReportSize = EnumReportSize.All,
                                Optional ByVal GroupBy As List(Of RepColumns) = Nothing,
                                Optional ByVal FontSize As Integer = 0) As Telerik.Reporting.Report

        ' Builds the column list exactly as the DataGridView ExportToTelerik does, then returns
        ' the report from the list-based GetTelerikReport instead of showing it. IsSubReport and
        ' DefaultString are not passed, so they take their declared defaults.
        Dim GridCol As DataGridViewColumn
        Dim MyRep As Telerik.Reporting.Report = Nothing

        Dim Col_List As New List(Of RepColumns)

        For Each GridCol In Grd.Columns
            If GridCol.Visible = True And TypeOf GridCol Is DataGridViewTextBoxColumn = True Then
                'Detect whether column alignment is LEFT or CENTER or RIGHT

                Dim alignment As DataGridViewContentAlignment = GridCol.DefaultCellStyle.Alignment
                Select Case alignment
                    Case DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.TopCenter
                        addColumn(Col_List, GridCol, HorizontalAlign.Center)
                    Case DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.NotSet, DataGridViewContentAlignment.BottomLeft, DataGridViewContentAlignment.TopLeft
                        Select Case L
                            Case SoftexEngine.Languages.Arabic
                                addColumn(Col_List, GridCol, HorizontalAlign.Right)
                            Case SoftexEngine.Languages.English
                                addColumn(Col_List, GridCol, HorizontalAlign.Left)
                        End Select

                    Case DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight, DataGridViewContentAlignment.TopRight
                        Select Case L
                            Case SoftexEngine.Languages.Arabic
                                addColumn(Col_List, GridCol, HorizontalAlign.Left)
                            Case SoftexEngine.Languages.English
                                addColumn(Col_List, GridCol, HorizontalAlign.Right)
                        End Select

                End Select

            End If
        Next

        'Sort Columns as you exported nicely
        Col_List.Sort(Function(col1, col2)
                          Return col1.OrderId.CompareTo(col2.OrderId)
                      End Function)
        Try

            If TypeOf Grd.DataSource Is DataTable Then
                MyRep = GetTelerikReport(Col_List, L, RepTitle, DirectCast(Grd.DataSource, DataTable).DefaultView, FillColumnName, ReportSize, GroupBy, FontSize)

            ElseIf TypeOf Grd.DataSource Is DataView Then
                MyRep = GetTelerikReport(Col_List, L, RepTitle, DirectCast(Grd.DataSource, DataView), FillColumnName, ReportSize, GroupBy, FontSize)

            End If
        Catch ex As Exception
            SoftexEngine.LogError(ex.ToString)
        End Try

        ' Nothing when the dialog was cancelled, when the DataSource is neither a DataTable nor a
        ' DataView, or when an exception was logged.
        Return MyRep
    End Function


    Public Function GetTelerikReport(
                           ByVal Grd As RadGridView, _
                           ByVal L As SoftexEngine.Languages, _
                           ByVal RepTitle As String, _
                           Optional ByVal FillColumnName As String = "",
                           Optional ByVal ReportSize As EnumReportSize = EnumReportSize.All,
                           Optional ByVal GroupBy As List(Of RepColumns) = Nothing,
                           Optional ByVal FontSize As Integer = 0) As Telerik.Reporting.Report

        ' Unlike the RadGridView ExportToTelerik, this overload does not drop GroupBy columns, so
        ' a grouped column also appears as an ordinary report column while GroupBy is still
        ' forwarded.
        Dim GridCol As GridViewDataColumn
        Dim MyRep As Telerik.Reporting.Report = Nothing

        Dim Col_List As New List(Of RepColumns)

        For Each GridCol In Grd.Columns
            If GridCol.IsVisible = True And TypeOf GridCol Is GridViewDataColumn = True Then

                'Detect whether column alignment is LEFT or CENTER or RIGHT
                Select Case GridCol.TextAlignment
                    Case ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter, ContentAlignment.TopCenter
                        addColumn(Col_List, GridCol, HorizontalAlign.Center)
                    Case ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft, ContentAlignment.TopLeft
                        Select Case L
                            Case SoftexEngine.Languages.Arabic
                                addColumn(Col_List, GridCol, HorizontalAlign.Right)
                            Case SoftexEngine.Languages.English
                                addColumn(Col_List, GridCol, HorizontalAlign.Left)
                        End Select
                    Case ContentAlignment.MiddleRight, ContentAlignment.BottomRight, ContentAlignment.TopRight
                        Select Case L
                            Case SoftexEngine.Languages.Arabic
                                addColumn(Col_List, GridCol, HorizontalAlign.Left)
                            Case SoftexEngine.Languages.English
                                addColumn(Col_List, GridCol, HorizontalAlign.Right)
                        End Select

                End Select
            End If
        Next

        'Sort Columns as you exported nicely
        Col_List.Sort(Function(col1, col2)
                          Return col1.OrderId.CompareTo(col2.OrderId)
                      End Function)
        Try

            If TypeOf Grd.DataSource Is DataTable Then
                MyRep = GetTelerikReport(Col_List, L, RepTitle, DirectCast(Grd.DataSource, DataTable).DefaultView, FillColumnName, ReportSize, GroupBy, FontSize)

            ElseIf TypeOf Grd.DataSource Is DataView Then
                MyRep = GetTelerikReport(Col_List, L, RepTitle, DirectCast(Grd.DataSource, DataView), FillColumnName, ReportSize, GroupBy, FontSize)

            End If
        Catch ex As Exception
            SoftexEngine.LogError(ex.ToString)
        End Try

        ' Nothing in the same three cases as the DataGridView version.
        Return MyRep
    End Function

#End Region

#Region "Sub Functions"

    ''' <summary>
    ''' Appends one RepColumns built from a DataGridView column. The column's Name goes in as both
    ''' the first and the third argument. Width, colours and format come from the column and its
    ''' DefaultCellStyle, DisplayIndex is the eleventh argument and the data type is always String_.
    ''' </summary>
    Private Sub addColumn(ByVal col_list As List(Of RepColumns), _
                          ByVal col As DataGridViewColumn, _
                          ByVal al As HorizontalAlign)

        ' The ninth argument is True only when Tag is set and its text contains " sum " with a
        ' space on each side. Example: a Tag of "col sum total" gives True, while "sum" or "sum
        ' total" gives False because the leading space is missing. The three branches differ only
        ' in that argument.
        If Not IsNothing(col.Tag) Then
            If col.Tag.ToString().Contains(" sum ") Then
                col_list.Add(New RepColumns(col.Name,
                                            col.HeaderText,
                                            col.Name,
                                            col.Width,
                                            col.DefaultCellStyle.ForeColor,
                                            col.DefaultCellStyle.BackColor,
                                            al, col.DefaultCellStyle.Format.ToString(), True, True, col.DisplayIndex, RepColumns.EnumDatatype.String_))
            Else
                col_list.Add(New RepColumns(col.Name,
                                            col.HeaderText,
                                            col.Name,
                                            col.Width,
                                            col.DefaultCellStyle.ForeColor,
                                            col.DefaultCellStyle.BackColor,
                                            al, col.DefaultCellStyle.Format.ToString(), False, True, col.DisplayIndex, RepColumns.EnumDatatype.String_))
            End If
        Else
            col_list.Add(New RepColumns(col.Name,
                                        col.HeaderText,
                                        col.Name,
                                        col.Width,
                                       col.DefaultCellStyle.ForeColor,
                                       col.DefaultCellStyle.BackColor,
                                   al, col.DefaultCellStyle.Format.ToString(), False, True, col.DisplayIndex, RepColumns.EnumDatatype.String_))
        End If
    End Sub

    ''' <summary>
    ''' RadGridView counterpart of addColumn. Colours are fixed to black on white instead of being
    ''' read from the column, the eleventh argument is col.Index (the position in the Columns
    ''' collection) instead of a display index, and the format comes from FormatString.
    ''' </summary>
    Private Sub addColumn(ByVal col_list As List(Of RepColumns), _
                       ByVal col As GridViewDataColumn, _
                       ByVal al As HorizontalAlign)
        ' The tag is read with GetValue through SoftexEngine.ColumnProperties.TagProperty, and the
        ' same " sum " rule as in the DataGridView version decides the ninth argument.
        If Not IsNothing(col.GetValue(SoftexEngine.ColumnProperties.TagProperty)) Then
            If col.GetValue(SoftexEngine.ColumnProperties.TagProperty).ToString().Contains(" sum ") Then
                col_list.Add(New RepColumns(col.Name,
                                            col.HeaderText,
                                            col.Name,
                                            col.Width,
                                            Color.Black,
                                            Color.White,
                                            al, col.FormatString.ToString(), True, True, col.Index, RepColumns.EnumDatatype.String_))
            Else
                col_list.Add(New RepColumns(col.Name,
                                            col.HeaderText,
                                            col.Name,
                                            col.Width,
                                            Color.Black,
                                            Color.White,
                                            al, col.FormatString.ToString(), False, True, col.Index, RepColumns.EnumDatatype.String_))
            End If
        Else
            col_list.Add(New RepColumns(col.Name,
                                        col.HeaderText,
                                        col.Name,
                                        col.Width,
                                       Color.Black,
                                       Color.White,
                                   al, col.FormatString.ToString(), False, True, col.Index, RepColumns.EnumDatatype.String_))
        End If
    End Sub

#End Region

End Module
