' Fills the report's title, date, store, side, optional remarks and due-date labels from the
' constructor arguments, then binds the rows, so the report is fully set up once New returns.
Partial Public Class OperationDocPrintRPT
    Inherits Telerik.Reporting.Report
    Public Sub New(ByVal DocName As String, ByVal TblData As DataTable, ByVal MoveDate As Integer, ByVal DocDueDate As Integer, ByVal StoreName As String, ByVal SideName As String, ByVal DocumentRemarks As String)
        'This call is required by the designer.
        InitializeComponent()
        ' With blank or whitespace-only remarks, the panel is hidden and the footer shrinks by its
        ' height, so no empty gap prints.
        If DocumentRemarks.Trim.Length = 0 Then
            PanelRemarks.Visible = False
            ReportFooterSection.Height = ReportFooterSection.Height.Subtract(PanelRemarks.Height)
        Else
            txtremarks.Value = DocumentRemarks
        End If
        txttitle.Value = DocName
        txtdate.Value = "تاريخ : " & SoftexEngine.Softex_Library_Variables_and_Routines.getdate(MoveDate).ToShortDateString
        txtsidename.Value = SideName
        txtstorename.Value = "المخزن : " & StoreName
        ' The due date is printed only when it is strictly later than the move date.
        If DocDueDate > MoveDate Then
            txtduedate.Value = "تاريخ الاستحقاق/التنفيذ : " & SoftexEngine.Softex_Library_Variables_and_Routines.getdate(DocDueDate).ToShortDateString
        End If
        Me.DataSource = TblData.DefaultView
    End Sub
End Class
