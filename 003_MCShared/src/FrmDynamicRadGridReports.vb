' A form that shows a DataTable in the read-only grid GRD and can save it as an Excel file. The
' constructor sets the title label, calls HideAllButSaveBtn, and for the custom-fields report
' binds the table through Style_and_Link_GridToDataTable. That method shows a fixed "name" column
' plus only the columns whose names start with "dcol". The SaveData override asks for a .xls path
' and passes the grid and title to RadGridToExcelExporter_Class, logging any failure with the
' form's name.
Imports System.Windows.Forms
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.TelerikSharedCode_WinFormsControls
Imports System.IO
Imports System.Runtime.InteropServices
Public Class FrmDynamicRadGridReports

    Public Enum EnumReportType
        CustomFieldsReport = 0
    End Enum

    Public Sub New(ByVal _RepTitle As String, ByVal _TBLData As DataTable, _
                   ByVal _ReportType As EnumReportType)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        lbltitle.Text = _RepTitle
        HideAllButSaveBtn()
        Me.Cursor = Cursors.WaitCursor
        ' Only CustomFieldsReport is handled; any other value leaves the grid unbound, and the
        ' cursor still returns to the arrow.
        Select Case _ReportType
            Case EnumReportType.CustomFieldsReport
                Style_and_Link_GridToDataTable(_TBLData, "dcol")
        End Select
        Me.Cursor = Cursors.Arrow

    End Sub
    Protected Overrides Sub SaveData()
        ' With no data source or no rows, the method returns without showing the dialog.
        If Not IsNothing(GRD.DataSource) AndAlso GRD.Rows.Count > 0 Then
            'let the user choose the path for saving the excel file
            Using SFdialog As New SaveFileDialog
                With SFdialog
                    .FileName = ""
                    .Filter = "Excel Files|*.xls"
                    ' Cancelling the dialog skips the export entirely.
                    If .ShowDialog() = DialogResult.OK Then
                        Try
                            Dim MyExporterClass As New RadGridToExcelExporter_Class
                            MyExporterClass.ExportRadGridToExcel(GRD, SFdialog.FileName, lbltitle.Text)
                            Msg("تم حفظ الملف بنجاح", "", Nothing, False)
                        Catch ex As Exception
                            ' The appended form and method name tell the log where the exception
                            ' came from.
                            LogError(ex.ToString & ":: @" & Me.Name & ".SaveData")
                            Connerror("")
                        Finally
                            ' Runs on both success and failure, so the cursor is reset either way.
                            Me.Cursor = Cursors.Arrow
                        End Try
                    End If
                End With
            End Using
        End If
    End Sub
    Private Sub Style_and_Link_GridToDataTable(ByVal _TBLData As DataTable, ByVal _DynamicColumnNamePrefix As String)
        With GRD
            ' The grid is detached first so the columns can be cleared and rebuilt before the
            ' table is attached again at the end.
            .DataSource = Nothing
            .TableElement.RowHeight = 35
            .TableElement.TableHeaderHeight = 50
            .ReadOnly = True
            With .Columns
                .Clear()
                ' The "name" column is always first and binds by its own name, so the table is
                ' expected to contain a "name" column.
                .Add("name", "إسم الحساب")
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .MinWidth = 200
                End With
                ' Example: for table columns name, dcol1, dcol2 and notes, the grid shows name,
                ' dcol1 and dcol2, and notes is left out. Headers come from DC.Caption, which
                ' returns the column name when no caption was set.
                For Each DC As DataColumn In _TBLData.Columns
                    ' StartsWith here is case-sensitive, so a column named "Dcol1" would not be
                    ' shown.
                    If DC.ColumnName.StartsWith(_DynamicColumnNamePrefix) Then
                        .Add(DC.ColumnName, DC.Caption)
                        With .Item(.Count - 1)
                            .FieldName = .Name
                            .MinWidth = 100
                        End With
                    End If
                Next
            End With
            ' Binding happens only after the columns are defined. BestFitColumns then sizes them
            ' to their content, with the MinWidth values as floors.
            .DataSource = _TBLData.DefaultView
            .BestFitColumns()
        End With
    End Sub
End Class
