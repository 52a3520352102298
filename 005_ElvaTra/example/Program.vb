Imports SoftexEngine

''' <summary>
''' Example host of ElvaTra: a grid of made-up sales rows, exported to a report with the button.
''' The report size is asked (A3 or A4), then the report is shown in the engine's viewer.
''' Argument "en" gives an English report; otherwise Arabic (the library's default language).
''' </summary>
Public Module Program

    <STAThread>
    Public Sub Main(ByVal args As String())
        Lang = If(args.Length > 0 AndAlso args(0).ToLower = "en", Languages.English, Languages.Arabic)
        Application.EnableVisualStyles()
        Application.Run(New FrmExample)
    End Sub

End Module

''' <summary>The host's window: the grid and the button that exports it.</summary>
Public Class FrmExample
    Inherits Form

    Private ReadOnly Grd As New DataGridView
    Private WithEvents btnReport As New Button

    Public Sub New()
        Text = "ElvaTra example"
        Size = New Size(700, 400)
        StartPosition = FormStartPosition.CenterScreen

        ' The rows: a hidden serial, item, quantity, price and amount.
        Dim Tbl As New DataTable("Sales")
        Tbl.Columns.Add("Serial", GetType(Integer))
        Tbl.Columns.Add("Item", GetType(String))
        Tbl.Columns.Add("Qty", GetType(Integer))
        Tbl.Columns.Add("Price", GetType(Decimal))
        Tbl.Columns.Add("Amount", GetType(Decimal))
        Dim Items As String() = {"Pens", "Paper A4", "Stapler", "Folders", "Ink"}
        Dim Prices As Decimal() = {2.5D, 120D, 35D, 7.25D, 60D}
        For i As Integer = 0 To Items.Length - 1
            Dim Qty As Integer = (i + 1) * 3
            Tbl.Rows.Add(i + 1, Items(i), Qty, Prices(i), Qty * Prices(i))
        Next

        With Grd
            .Dock = DockStyle.Fill
            .AllowUserToAddRows = False
            .DataSource = Tbl
        End With
        btnReport.Text = "Report"
        btnReport.Dock = DockStyle.Bottom
        Controls.Add(Grd)
        Controls.Add(btnReport)
        AddHandler Load, AddressOf FrmExample_Load
    End Sub

    ''' <summary>The grid's layout, once its columns exist: what the report follows.</summary>
    Private Sub FrmExample_Load(ByVal sender As Object, ByVal e As EventArgs)
        With Grd.Columns
            .Item("Serial").Visible = False
            .Item("Item").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Item("Item").Width = 160
            For Each Name As String In {"Qty", "Price", "Amount"}
                .Item(Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
            .Item("Price").DefaultCellStyle.Format = "N2"
            .Item("Amount").DefaultCellStyle.Format = "N2"
            ' Totalled columns carry " sum " in their Tag.
            .Item("Qty").Tag = " sum "
            .Item("Amount").Tag = " sum "
        End With
    End Sub

    Private Sub btnReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReport.Click
        ElvaTra.GlobalFunctions.ExportToTelerik(Grd, Lang, "Sales by item", "", ElvaTra.GlobalFunctions.EnumReportSize.All)
    End Sub

End Class
