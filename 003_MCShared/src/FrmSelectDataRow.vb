''' <summary>
''' A pick-one dialog: the caller fills grid data1 through one of the two LoadData overloads, shows
''' the form, and afterwards reads the chosen row from GetDataRow. Each overload rebuilds the grid's
''' columns as a link column named "btnselect" plus one text column bound to the display field.
''' Clicking a link cell in a data row stores that row in Rowx, clears the shared IfCancel flag and
''' closes the form. If the form closes any other way, Rowx stays as it was. CellFormatting
''' recolours the placeholder row that the first overload can add.
''' </summary>
Public Class FrmSelectDataRow

#Region "Variables Declaration"
    ''' <summary>
    ''' Holds the row picked by the last link click; LoadData never resets it, so a reused form
    ''' keeps its earlier pick.
    ''' </summary>
    Dim Rowx As DataRow = Nothing
    ''' <summary>
    ''' Only the first LoadData overload sets this; CellFormatting uses it to find the display
    ''' column.
    ''' </summary>
    Dim DisplayFieldName As String = ""
#End Region

    Private Sub FrmSelectDataRow_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load


        ' Picking is done by clicking a link cell, which closes the form, so the save button has
        ' no role here.
        BtnSave.Hide()
        data1.BringToFront()

    End Sub

    Public Function GetDataRow() As DataRow

        ' Read this after the form closes; it is Nothing if no link cell was clicked.
        Return Rowx

    End Function
    Public Sub LoadData(ByRef Datax As DataView, ByVal CurrentSelectionStr As String, ByVal ShowUndefinedZeroSelection As Boolean, Optional DisplayName As String = "name", Optional ByVal Title As String = "")


        Try

            DisplayFieldName = DisplayName
            ' The label shows the caller's current choice for comparison; the second overload
            ' hides it instead.
            lblselection.Text = "الإختيار الحالى : " & CurrentSelectionStr

            ' With auto-generation off, the grid shows only the two columns built below, even if
            ' the source has more fields.
            data1.AutoGenerateColumns = False
            If ShowUndefinedZeroSelection Then

                ' Copying the view's rows (its filter and sort kept) means adding the "undefined"
                ' row never changes the caller's table. The grid then shows the copy's default view.
                Dim tbl1 As DataTable = Datax.ToTable
                Dim NewRow1 As DataRow = tbl1.NewRow
                With NewRow1

                    ' The source table must have the display column and a "serial" column. If either is
                    ' missing, the error is logged and the grid is left without a data source.
                    .Item(DisplayName) = "غير محدد"
                    .Item("serial") = 0

                End With
                tbl1.Rows.Add(NewRow1)
                data1.DataSource = tbl1.DefaultView

            Else

                data1.DataSource = Datax

            End If


            With data1.Columns

                .Clear()


                Dim NewCol As New DataGridViewLinkColumn
                ' The column is added before its text is set (Mono's link column repaints its grid
                ' when the text changes, and has none until it is added).
                data1.Columns.Add(NewCol)
                With NewCol
                    .HeaderText = "إختيار"
                    .DisplayIndex = 1
                    .Text = "إختيار"
                    .UseColumnTextForLinkValue = True
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    .DefaultCellStyle.ForeColor = Color.Black
                    .DefaultCellStyle.BackColor = Color.Gainsboro
                    .Name = "btnselect"
                End With

                .Add(DisplayName, Title)

                With .Item(DisplayName)

                    .DataPropertyName = DisplayName
                    .DefaultCellStyle.ForeColor = Color.Black
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    .DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
                    .DisplayIndex = 1

                End With


            End With


        Catch ex As Exception



            Call SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString)

        End Try

    End Sub
    ''' <summary>
    ''' The view wraps the caller's table directly, so the grid shows those very rows, filtered. The
    ''' table needs a "name" column.
    ''' </summary>
    Public Sub LoadData(ByVal TblData As DataTable, ByVal RowFilter As String, Optional TitleString As String = "البيــــان")

        ' This runs outside the Try, so a bad RowFilter expression throws to the caller instead of
        ' being logged.
        Dim Datax As New DataView(TblData)
        Datax.RowFilter = RowFilter

        Try

            data1.AutoGenerateColumns = False

            data1.DataSource = Datax

            lblselection.Hide()


            With data1.Columns

                .Clear()


                Dim NewCol As New DataGridViewLinkColumn
                ' The column is added before its text is set (Mono's link column repaints its grid
                ' when the text changes, and has none until it is added).
                data1.Columns.Add(NewCol)
                With NewCol
                    .HeaderText = "إختيار"
                    .DisplayIndex = 1
                    .Text = "إختيار"
                    .UseColumnTextForLinkValue = True
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    .DefaultCellStyle.ForeColor = Color.Black
                    .DefaultCellStyle.BackColor = Color.Gainsboro
                    .Name = "btnselect"
                End With

                .Add("name", TitleString)


                With .Item("name")

                    .DataPropertyName = "name"
                    .DefaultCellStyle.ForeColor = Color.Black
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    .DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
                    .DisplayIndex = 1

                End With


            End With


        Catch ex As Exception



            Call SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString)

        End Try

    End Sub
    Private Sub data1_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles data1.CellClick
        Try

            ' A RowIndex of -1 is the header row and a ColumnIndex of -1 is the row-header column,
            ' so clicks there are ignored.
            If e.ColumnIndex > -1 And e.RowIndex > -1 Then

                If data1.Columns(e.ColumnIndex).Name = "btnselect" Then

                    Rowx = SoftexEngine.Data_Handling_Modules.GetDataRowByGridRowIndex(data1, e.RowIndex)
                    ' Clearing this shared flag tells the caller that a row was picked rather than
                    ' the dialog being cancelled.
                    SoftexEngine.Softex_Library_Variables_and_Routines.IfCancel = False
                    ' Rowx is set before closing, so the caller's GetDataRow after ShowDialog sees
                    ' the pick.
                    Me.Close()

                End If



            End If

        Catch ex As Exception
            Call SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString)
        End Try
    End Sub

    Private Sub data1_CellFormatting(sender As System.Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles data1.CellFormatting

        Dim coids As String = data1.Columns(e.ColumnIndex).Name
        Select Case coids

            Case DisplayFieldName
                ' Convert.ToString turns a null or DBNull value into an empty string, so empty
                ' cells compare without error.
                If Convert.ToString(e.Value) = "غير محدد" Then
                    e.CellStyle.BackColor = Color.Silver
                    e.CellStyle.ForeColor = Color.Blue
                End If

        End Select

    End Sub

End Class
