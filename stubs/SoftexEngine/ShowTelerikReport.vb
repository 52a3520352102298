' Stand-in for the maker's engine library (SoftexEngine): its Telerik report viewer. Telerik
' Reporting's renderer can't be had, so the viewer shows a report plainly: its title, its pictures,
' the fields of its header sections above, a grid of its DataSource's rows with the detail
' section's visible columns (headers from the header band printed on every page, in the order the
' cells are docked, panels taken in their place), a row per group when the report groups, the
' totals of its "=sum(Field)" cells, the fields of its footer sections below, and its paper.
' Expressions are evaluated simply: literal text, fields, numbers and 'text' with + - * / and
' brackets, "=sum(Field)", "=RowNumber()", "=now()", PageNumber and PageCount (one page), and
' "=Namespace.Class.Function(Field)".
' Only the members that the project's files call, written from those callers.
Imports Telerik.Reporting

Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Telerik reports"
        ''' <summary>
        ''' Shows a report in the viewer (not modal). SortList, when given, holds the columns the
        ''' user may sort the rows by (header text and field name); the other options are held by
        ''' the viewer as given. A report of Nothing shows nothing.
        ''' </summary>
        Public Sub ShowTelerikReport(ByVal Rep As Report, ByVal Title As String,
                                     Optional ByVal Option1 As Boolean = True, Optional ByVal Option2 As Boolean = True,
                                     Optional ByVal Option3 As Boolean = True, Optional ByVal Text1 As String = "",
                                     Optional ByVal Text2 As String = "", Optional ByVal Text3 As String = "",
                                     Optional ByVal Tag As Object = Nothing, Optional ByVal Option4 As Boolean = False,
                                     Optional ByVal Text4 As String = "", Optional ByVal Option5 As Boolean = False,
                                     Optional ByVal SortList As List(Of SoftexCTLS2.ListItem) = Nothing)
            Try
                If Rep Is Nothing Then Exit Sub
                Dim F As New FrmTelerikReportViewer(Rep, Title, SortList)
                F.Show()
            Catch ex As Exception
                LogError(ex.ToString & " :: @Softex_Library_Variables_and_Routines.ShowTelerikReport")
            End Try
        End Sub
#End Region

    End Module

    ''' <summary>The report viewer: the report drawn plainly as a title, its fields, a grid and its totals.</summary>
    Partial Public Class FrmTelerikReportViewer
        Inherits Form

#Region "Variables"
        Public ReadOnly Report As Report
        ''' <summary>The report as shown: one text per cell (each column captioned with its header), detail rows then group and total rows.</summary>
        Private ReadOnly Rendered As New DataTable("Report")
        ''' <summary>
        ''' The report's fields outside its rows, as shown: each visible text box of the other
        ''' sections (Section, Name, Text), header sections first, then the footers; and the plain
        ''' texts of the detail band.
        ''' </summary>
        Public ReadOnly Fields As New DataTable("Fields")
        Private ReadOnly lbltitle As New Label
        Private ReadOnly lblfooter As New Label
        ''' <summary>The fields of the header sections above the rows and of the footers below, a line each.</summary>
        Private ReadOnly GrdHeader As New DataGridView
        Private ReadOnly GrdFooter As New DataGridView
        Private ReadOnly PnlPictures As New FlowLayoutPanel
        Private ReadOnly Grd As New DataGridView
        Private ReadOnly cmbSort As New ComboBox
        Private Columns As New List(Of TextBox)
        Private Headers As New List(Of String)
        Private HeaderCells As List(Of TextBox)
        Private Source As DataView
        Private Rows As New List(Of DataRowView)
        Private RowNumber As Integer
        Private Culture As Globalization.CultureInfo
#End Region

        Public Sub New(ByVal Rep As Report, ByVal Title As String, Optional ByVal SortList As List(Of SoftexCTLS2.ListItem) = Nothing)
            Report = Rep
            Culture = If(Rep.Culture, Globalization.CultureInfo.CurrentCulture)
            Text = Title
            Size = New Size(900, 600)
            StartPosition = FormStartPosition.CenterScreen
            If Culture.TextInfo.IsRightToLeft Then RightToLeft = RightToLeft.Yes

            lbltitle.Dock = DockStyle.Top
            lbltitle.Height = 36
            lbltitle.TextAlign = ContentAlignment.MiddleCenter
            lbltitle.Font = New Font("Arial", 12, FontStyle.Bold Or FontStyle.Underline)
            lbltitle.Text = Title
            For Each S As ReportHeaderSection In Rep.Items.OfType(Of ReportHeaderSection)()
                For Each T As TextBox In S.Items.OfType(Of TextBox)()
                    If Not String.IsNullOrEmpty(T.Value) Then lbltitle.Text = CStr(Evaluate(T.Value, Nothing))
                Next
            Next

            lblfooter.Dock = DockStyle.Bottom
            lblfooter.Height = 24
            lblfooter.TextAlign = ContentAlignment.MiddleCenter

            For Each G As DataGridView In {GrdHeader, GrdFooter}
                G.ReadOnly = True
                G.AllowUserToAddRows = False
                G.AllowUserToDeleteRows = False
                G.RowHeadersVisible = False
                G.ColumnHeadersVisible = False
                G.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                G.CellBorderStyle = DataGridViewCellBorderStyle.None
                G.BackgroundColor = Color.White
                G.Height = 120
                G.Columns.Add("Line", "")
                G.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                ' Lines as printed, left to right, set against the report's side.
                G.RightToLeft = RightToLeft.No
                If Culture.TextInfo.IsRightToLeft Then G.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
            GrdHeader.Dock = DockStyle.Top
            GrdFooter.Dock = DockStyle.Bottom
            PnlPictures.Dock = DockStyle.Top
            PnlPictures.AutoSize = True
            PnlPictures.WrapContents = False

            With Grd
                .Dock = DockStyle.Fill
                .ReadOnly = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .RowHeadersVisible = False
                .AutoGenerateColumns = False
                .BackgroundColor = Color.White
            End With

            Controls.Add(Grd)
            If SortList IsNot Nothing AndAlso SortList.Count > 0 Then
                cmbSort.Dock = DockStyle.Top
                cmbSort.DropDownStyle = ComboBoxStyle.DropDownList
                For Each Item As SoftexCTLS2.ListItem In SortList
                    cmbSort.Items.Add(Item)
                Next
                AddHandler cmbSort.SelectedIndexChanged, AddressOf cmbSort_SelectedIndexChanged
                Controls.Add(cmbSort)
            End If
            Controls.Add(GrdHeader)
            Controls.Add(PnlPictures)
            Controls.Add(lbltitle)
            Controls.Add(GrdFooter)
            Controls.Add(lblfooter)

            Source = ToView(Rep.DataSource)
            Render()
        End Sub

        ''' <summary>The text a field of the report shows (by its item name); Nothing when it isn't shown.</summary>
        Public Function FieldText(ByVal Name As String) As String
            For Each R As DataRow In Fields.Rows
                If String.Equals(CStr(R("Name")), Name, StringComparison.OrdinalIgnoreCase) Then Return CStr(R("Text"))
            Next
            Return Nothing
        End Function

#Region "Rendering"
        ''' <summary>The report's rows as a view: a DataView as it is, a DataTable's default view.</summary>
        Private Shared Function ToView(ByVal DataSource As Object) As DataView
            If TypeOf DataSource Is DataView Then Return CType(DataSource, DataView)
            If TypeOf DataSource Is DataTable Then Return CType(DataSource, DataTable).DefaultView
            If TypeOf DataSource Is DataSet AndAlso CType(DataSource, DataSet).Tables.Count > 0 Then Return CType(DataSource, DataSet).Tables(0).DefaultView
            Return Nothing
        End Function

        ''' <summary>
        ''' The items of a band or panel from left to right, as docking lays them: those docked left
        ''' (or top, bottom) in the order added, those placed by their place (top to bottom, then
        ''' left to right), then the filling ones, then those docked right from the last added.
        ''' </summary>
        Private Shared Function LaidOutItems(ByVal Owner As ReportItemBase) As List(Of ReportItem)
            Dim Items As List(Of ReportItem) = Owner.Items.OfType(Of ReportItem)().ToList
            Dim Result As New List(Of ReportItem)
            Result.AddRange(Items.Where(Function(b) b.Dock = DockStyle.Left OrElse b.Dock = DockStyle.Top OrElse b.Dock = DockStyle.Bottom))
            Result.AddRange(Items.Where(Function(b) b.Dock = DockStyle.None).OrderBy(Function(b) b.Location.Y.To(Telerik.Reporting.Drawing.UnitType.Mm).Value).ThenBy(Function(b) b.Location.X.To(Telerik.Reporting.Drawing.UnitType.Mm).Value))
            Result.AddRange(Items.Where(Function(b) b.Dock = DockStyle.Fill))
            Dim Rights As List(Of ReportItem) = Items.Where(Function(b) b.Dock = DockStyle.Right).ToList
            Rights.Reverse()
            Result.AddRange(Rights)
            Return Result
        End Function

        ''' <summary>
        ''' The visible cells of a band from left to right: its text boxes, and those of its visible
        ''' panels in the panel's place. With Hidden, the hidden ones too.
        ''' </summary>
        Private Shared Function LaidOut(ByVal S As ReportItemBase, Optional ByVal Hidden As Boolean = False) As List(Of TextBox)
            Dim Result As New List(Of TextBox)
            For Each Item As ReportItem In LaidOutItems(S)
                If Not Item.Visible AndAlso Not Hidden Then Continue For
                If TypeOf Item Is TextBox Then
                    Result.Add(CType(Item, TextBox))
                ElseIf TypeOf Item Is Panel Then
                    Result.AddRange(LaidOut(Item, Hidden))
                End If
            Next
            Return Result
        End Function

        ''' <summary>Draws the report into Rendered and Fields and binds the grid to them.</summary>
        Private Sub Render()
            Rendered.Clear()
            Rendered.Columns.Clear()
            Grd.Columns.Clear()
            Columns.Clear()
            Headers.Clear()
            HeaderCells = Nothing
            Rows.Clear()
            If Source IsNot Nothing Then
                For Each R As DataRowView In Source
                    Rows.Add(R)
                Next
            End If

            Dim Detail As DetailSection = Report.Items.OfType(Of DetailSection)().FirstOrDefault
            If Detail IsNot Nothing AndAlso Detail.Visible Then RenderRows(Detail)
            RenderFields()
            RenderPictures()
            Grd.DataSource = Rendered

            ' Footer: the report footer's text, the paper and its orientation.
            Dim FooterText As String = ""
            For Each S As ReportFooterSection In Report.Items.OfType(Of ReportFooterSection)()
                If S.Visible Then
                    For Each T As TextBox In S.Items.OfType(Of TextBox)()
                        FooterText &= CStr(Evaluate(T.Value, Nothing)) & "   "
                    Next
                End If
            Next
            lblfooter.Text = FooterText & "[" & Report.PageSettings.PaperKind.ToString & If(Report.PageSettings.Landscape, ", landscape", "") & "]"
        End Sub

        ''' <summary>The detail rows, the group rows and the totals row into Rendered.</summary>
        Private Sub RenderRows(ByVal Detail As DetailSection)
            ' Every cell, shown or hidden, so that the header band pairs with it cell for cell.
            Dim Cells As List(Of TextBox) = LaidOut(Detail, True)
            Dim Shown As List(Of TextBox) = LaidOut(Detail)

            ' The header band: a group header printed on every page or heading all the rows (its group
            ' groups by nothing), or the page header, cell for cell with the detail.
            Dim Heads As New List(Of SectionBase)
            For Each G As Group In Report.Groups
                If G.Grouping.Count = 0 AndAlso G.GroupHeader IsNot Nothing Then Heads.Add(G.GroupHeader)
            Next
            For Each S As SectionBase In Report.Items.OfType(Of SectionBase)()
                If (TypeOf S Is GroupHeaderSection AndAlso (S.PrintOnEveryPage OrElse Heads.Contains(S))) OrElse TypeOf S Is PageHeaderSection Then
                    Dim H As List(Of TextBox) = LaidOut(S, True)
                    If H.Count = Cells.Count AndAlso H.Count > 0 Then HeaderCells = H : Exit For
                End If
            Next

            For i As Integer = 0 To Cells.Count - 1
                If Not Shown.Contains(Cells(i)) Then Continue For ' a hidden column
                If String.IsNullOrEmpty(Cells(i).Value) Then Continue For ' a spacer
                Columns.Add(Cells(i))
                Headers.Add(If(HeaderCells IsNot Nothing, HeaderCells(i).Value, FieldOf(Cells(i).Value)))
                Dim C As New DataGridViewTextBoxColumn
                C.Name = "c" & Columns.Count
                C.HeaderText = Headers(Headers.Count - 1)
                C.DataPropertyName = C.Name
                C.Width = Math.Max(30, CInt(Cells(i).Width.To(Telerik.Reporting.Drawing.UnitType.Pixel).Value))
                C.DefaultCellStyle.Alignment = ToAlignment(Cells(i).Style.TextAlign)
                C.SortMode = DataGridViewColumnSortMode.NotSortable
                Grd.Columns.Add(C)
                Rendered.Columns.Add(C.Name, GetType(String)).Caption = C.HeaderText
            Next

            If Source Is Nothing Then Exit Sub
            ' Groups with fields: rows sorted by them, a row with the group's header text where one begins.
            Dim GroupFields As New List(Of String)
            Dim GroupHeaders As New List(Of TextBox)
            For Each G As Group In Report.Groups
                If G.Grouping.Count > 0 Then
                    GroupFields.AddRange(G.Grouping.Select(Function(x) x.TrimStart("="c).Trim))
                    If G.GroupHeader IsNot Nothing AndAlso G.GroupHeader.Visible Then
                        GroupHeaders.AddRange(G.GroupHeader.Items.OfType(Of TextBox)().Where(Function(t) Not String.IsNullOrEmpty(t.Value)))
                    End If
                End If
            Next
            If GroupFields.Count > 0 Then
                Rows = Rows.OrderBy(Function(r) String.Join(ChrW(1), GroupFields.Select(Function(f) CStr(ValueOf(r, f))))).ToList
            End If

            Dim LastKey As String = Nothing
            RowNumber = 0
            For Each R As DataRowView In Rows
                If GroupFields.Count > 0 AndAlso GroupHeaders.Count > 0 AndAlso Rendered.Columns.Count > 0 Then
                    Dim Key As String = String.Join(ChrW(1), GroupFields.Select(Function(f) CStr(ValueOf(R, f))))
                    If Key <> LastKey Then
                        Dim GR As DataRow = Rendered.NewRow
                        GR(0) = String.Join(" ", GroupHeaders.Select(Function(t) Show(t, Evaluate(t.Value, R))))
                        Rendered.Rows.Add(GR)
                        LastKey = Key
                    End If
                End If
                RowNumber += 1
                Dim NR As DataRow = Rendered.NewRow
                For c As Integer = 0 To Columns.Count - 1
                    NR(c) = Show(Columns(c), Evaluate(Columns(c).Value, R))
                Next
                Rendered.Rows.Add(NR)
            Next

            ' Totals: the "=sum(Field)" cells of the visible footers, under the column of that field.
            Dim Sums As New List(Of TextBox)
            For Each S As GroupFooterSection In Report.Items.OfType(Of GroupFooterSection)()
                If S.Visible Then Sums.AddRange(LaidOut(S).Where(Function(t) AggregateOf(t.Value) IsNot Nothing))
            Next
            If Sums.Count > 0 Then
                Dim TR As DataRow = Rendered.NewRow
                For Each T As TextBox In Sums
                    Dim Field As String = AggregateOf(T.Value)
                    For c As Integer = 0 To Columns.Count - 1
                        If String.Equals(FieldOf(Columns(c).Value), Field, StringComparison.OrdinalIgnoreCase) Then TR(c) = Show(T, Evaluate(T.Value, Nothing))
                    Next
                Next
                Rendered.Rows.Add(TR)
            End If
        End Sub

        ''' <summary>
        ''' The fields outside the rows: the visible text boxes of the header sections (page, report,
        ''' group headers but the column captions and the headers of grouped rows), then those of the
        ''' footers (group, report, page), into Fields and the two panes.
        ''' </summary>
        Private Sub RenderFields()
            Fields.Clear()
            If Fields.Columns.Count = 0 Then
                Fields.Columns.Add("Section", GetType(String))
                Fields.Columns.Add("Name", GetType(String))
                Fields.Columns.Add("Text", GetType(String))
            End If
            Dim Grouped As New List(Of SectionBase)
            For Each G As Group In Report.Groups
                If G.Grouping.Count > 0 AndAlso G.GroupHeader IsNot Nothing Then Grouped.Add(G.GroupHeader)
            Next
            Dim Sections As List(Of SectionBase) = Report.Items.OfType(Of SectionBase)().ToList
            Dim Order() As Type = {GetType(PageHeaderSection), GetType(ReportHeaderSection), GetType(GroupHeaderSection),
                                   GetType(GroupFooterSection), GetType(ReportFooterSection), GetType(PageFooterSection)}
            Dim HeaderLines As New List(Of String), FooterLines As New List(Of String)
            ' A detail band of plain texts (a notice printed once) shows them as fields too.
            For Each S As DetailSection In Sections.OfType(Of DetailSection)()
                If Not S.Visible Then Continue For
                For Each T As TextBox In LaidOut(S)
                    If Not If(T.Value, "").TrimStart.StartsWith("=") Then Fields.Rows.Add(S.Name, T.Name, Show(T, T.Value))
                Next
            Next
            For o As Integer = 0 To Order.Length - 1
                For Each S As SectionBase In Sections.Where(Function(x) x.GetType Is Order(o))
                    If Not S.Visible OrElse Grouped.Contains(S) Then Continue For
                    ' The cells side by side on one line of the pane (a caption beside its value),
                    ' left to right as printed.
                    Dim Lines As New List(Of List(Of String)), LastKey As String = Nothing
                    For Each T As TextBox In LaidOut(S)
                        If HeaderCells IsNot Nothing AndAlso HeaderCells.Contains(T) Then Continue For
                        Dim Shown As String = Show(T, Evaluate(T.Value, Nothing))
                        Fields.Rows.Add(S.Name, T.Name, Shown)
                        If Shown.Trim.Length = 0 Then Continue For
                        Dim Key As String = LineOf(T)
                        If Key <> LastKey Then Lines.Add(New List(Of String)) : LastKey = Key
                        Lines(Lines.Count - 1).Add(Shown.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " "))
                    Next
                    For Each L As List(Of String) In Lines
                        If o < 3 Then HeaderLines.Add(String.Join("  ", L)) Else FooterLines.Add(String.Join("  ", L))
                    Next
                Next
            Next
            GrdHeader.Rows.Clear()
            GrdFooter.Rows.Clear()
            For Each L As String In HeaderLines
                GrdHeader.Rows.Add(L)
            Next
            For Each L As String In FooterLines
                GrdFooter.Rows.Add(L)
            Next
            GrdHeader.Visible = HeaderLines.Count > 0
            GrdFooter.Visible = FooterLines.Count > 0
        End Sub

        ''' <summary>
        ''' The line of a pane a cell shows on: cells side by side in one panel share it; a cell
        ''' docked at the top or bottom, or placed lower down, has a line of its own.
        ''' </summary>
        Private Shared Function LineOf(ByVal T As TextBox) As String
            Dim Owner As String = If(T.Parent Is Nothing, "", T.Parent.GetHashCode.ToString)
            If T.Dock = DockStyle.Top OrElse T.Dock = DockStyle.Bottom Then Return Owner & "/" & T.GetHashCode.ToString
            If T.Dock = DockStyle.None Then Return Owner & "@" & Math.Round(T.Location.Y.To(Telerik.Reporting.Drawing.UnitType.Mm).Value).ToString
            Return Owner
        End Function

        ''' <summary>The visible picture boxes that hold an image (logos, header and footer pictures), shown above.</summary>
        Private Sub RenderPictures()
            PnlPictures.Controls.Clear()
            For Each S As SectionBase In Report.Items.OfType(Of SectionBase)()
                If S.Visible Then AddPictures(S)
            Next
            PnlPictures.Visible = PnlPictures.Controls.Count > 0
        End Sub

        Private Sub AddPictures(ByVal Owner As ReportItemBase)
            For Each Item As ReportItem In Owner.Items.OfType(Of ReportItem)()
                If Not Item.Visible Then Continue For
                If TypeOf Item Is Telerik.Reporting.PictureBox AndAlso TypeOf CType(Item, Telerik.Reporting.PictureBox).Value Is Image Then
                    Dim Img As Image = CType(CType(Item, Telerik.Reporting.PictureBox).Value, Image)
                    Dim P As New System.Windows.Forms.PictureBox With {.Name = Item.Name}
                    P.Image = Img
                    P.SizeMode = PictureBoxSizeMode.Zoom
                    P.Size = New Size(Math.Min(Img.Width, 400), Math.Min(Img.Height, 100))
                    PnlPictures.Controls.Add(P)
                ElseIf TypeOf Item Is Panel Then
                    AddPictures(Item)
                End If
            Next
        End Sub

        Private Shared Function ToAlignment(ByVal A As Telerik.Reporting.Drawing.HorizontalAlign) As DataGridViewContentAlignment
            Select Case A
                Case Telerik.Reporting.Drawing.HorizontalAlign.Center : Return DataGridViewContentAlignment.MiddleCenter
                Case Telerik.Reporting.Drawing.HorizontalAlign.Right : Return DataGridViewContentAlignment.MiddleRight
                Case Else : Return DataGridViewContentAlignment.MiddleLeft
            End Select
        End Function

        Private Sub cmbSort_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Try
                If Source Is Nothing OrElse cmbSort.SelectedItem Is Nothing Then Exit Sub
                Source.Sort = "[" & CStr(CType(cmbSort.SelectedItem, SoftexCTLS2.ListItem).MyValue) & "]"
                Render()
            Catch ex As Exception
                LogError(ex.ToString & " :: @FrmTelerikReportViewer.cmbSort_SelectedIndexChanged")
            End Try
        End Sub
#End Region

#Region "Expressions"
        ''' <summary>The field a cell shows: "=Field" or "=Function(Field)" gives Field.</summary>
        Private Shared Function FieldOf(ByVal Expr As String) As String
            Dim E As String = If(Expr, "").Trim
            If Not E.StartsWith("=") Then Return E
            E = E.Substring(1).Trim
            Dim P As Integer = E.IndexOf("("c)
            If P > 0 AndAlso E.EndsWith(")") Then E = E.Substring(P + 1, E.Length - P - 2).Trim
            Return E
        End Function

        ''' <summary>The field of "=sum(Field)", else Nothing.</summary>
        Private Shared Function AggregateOf(ByVal Expr As String) As String
            Dim E As String = If(Expr, "").Replace(" ", "")
            If E.StartsWith("=sum(", StringComparison.OrdinalIgnoreCase) AndAlso E.EndsWith(")") Then Return E.Substring(5, E.Length - 6)
            Return Nothing
        End Function

        Private Shared Function ValueOf(ByVal R As DataRowView, ByVal Field As String) As Object
            If R Is Nothing OrElse Not R.DataView.Table.Columns.Contains(Field) Then Return Nothing
            Return R(Field)
        End Function

        ''' <summary>A cell's value as text, through its Format ("{0:N2}") and the report's culture.</summary>
        Private Function Show(ByVal T As TextBox, ByVal Value As Object) As String
            If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
            If Not String.IsNullOrEmpty(T.Format) Then
                Try
                    Return String.Format(Culture, T.Format, Value)
                Catch ex As FormatException
                End Try
            End If
            Return Convert.ToString(Value, Culture)
        End Function

        ''' <summary>
        ''' The value of a cell's expression for a row (Nothing outside the rows): text not starting
        ''' with "=" is itself; an expression that can't be read is shown as written.
        ''' </summary>
        Private Function Evaluate(ByVal Expr As String, ByVal R As DataRowView) As Object
            If Expr Is Nothing OrElse Not Expr.TrimStart.StartsWith("=") Then Return Expr
            Try
                Dim P As New ExpressionReader(Expr.TrimStart.Substring(1), Me)
                Dim Node As Func(Of DataRowView, Object) = P.ReadAll
                Return Node(R)
            Catch ex As FormatException
                Return Expr
            End Try
        End Function

        Private Shared Function IsNumber(ByVal V As Object) As Boolean
            Return TypeOf V Is Decimal OrElse TypeOf V Is Double OrElse TypeOf V Is Single OrElse TypeOf V Is Integer OrElse
                   TypeOf V Is Long OrElse TypeOf V Is Short OrElse TypeOf V Is Byte
        End Function

        ''' <summary>"+": numbers are added, text is joined (an empty value joins as nothing).</summary>
        Private Function Plus(ByVal A As Object, ByVal B As Object) As Object
            If IsNumber(A) AndAlso IsNumber(B) Then Return CDec(A) + CDec(B)
            If TypeOf A Is String OrElse TypeOf B Is String OrElse TypeOf A Is Date OrElse TypeOf B Is Date Then
                Return AsText(A) & AsText(B)
            End If
            Return Nothing
        End Function

        Private Function AsText(ByVal V As Object) As String
            If V Is Nothing OrElse IsDBNull(V) Then Return ""
            Return Convert.ToString(V, Culture)
        End Function

        ''' <summary>- * /: on numbers only; an empty value or a division by zero gives an empty value.</summary>
        Private Shared Function Arith(ByVal Op As Char, ByVal A As Object, ByVal B As Object) As Object
            If Not IsNumber(A) OrElse Not IsNumber(B) Then Return Nothing
            Select Case Op
                Case "-"c : Return CDec(A) - CDec(B)
                Case "*"c : Return CDec(A) * CDec(B)
                Case Else : If CDec(B) = 0 Then Return Nothing Else Return CDec(A) / CDec(B)
            End Select
        End Function

        ''' <summary>
        ''' Reads an expression into a function of the row: numbers, 'text', fields, brackets,
        ''' + - * /, and calls: RowNumber(), Now(), sum(x) over the report's rows, and a user
        ''' function named with its class. PageNumber and PageCount are 1 (one page).
        ''' </summary>
        Private Class ExpressionReader
            Private ReadOnly E As String
            Private ReadOnly V As FrmTelerikReportViewer
            Private Pos As Integer

            Public Sub New(ByVal Expr As String, ByVal Viewer As FrmTelerikReportViewer)
                E = Expr
                V = Viewer
            End Sub

            Public Function ReadAll() As Func(Of DataRowView, Object)
                Dim N As Func(Of DataRowView, Object) = ReadSum()
                SkipSpaces()
                If Pos < E.Length Then Throw New FormatException(E)
                Return N
            End Function

            Private Sub SkipSpaces()
                While Pos < E.Length AndAlso Char.IsWhiteSpace(E(Pos))
                    Pos += 1
                End While
            End Sub

            Private Function Peek() As Char
                SkipSpaces()
                Return If(Pos < E.Length, E(Pos), ChrW(0))
            End Function

            Private Function ReadSum() As Func(Of DataRowView, Object)
                Dim Left As Func(Of DataRowView, Object) = ReadProduct()
                While Peek() = "+"c OrElse Peek() = "-"c
                    Dim Op As Char = E(Pos) : Pos += 1
                    Left = Combine(Op, Left, ReadProduct())
                End While
                Return Left
            End Function

            Private Function ReadProduct() As Func(Of DataRowView, Object)
                Dim Left As Func(Of DataRowView, Object) = ReadUnary()
                While Peek() = "*"c OrElse Peek() = "/"c
                    Dim Op As Char = E(Pos) : Pos += 1
                    Left = Combine(Op, Left, ReadUnary())
                End While
                Return Left
            End Function

            ''' <summary>Two operands joined by an operator.</summary>
            Private Function Combine(ByVal Op As Char, ByVal A As Func(Of DataRowView, Object), ByVal B As Func(Of DataRowView, Object)) As Func(Of DataRowView, Object)
                If Op = "+"c Then Return Function(r) V.Plus(A(r), B(r))
                Return Function(r) Arith(Op, A(r), B(r))
            End Function

            Private Function ReadUnary() As Func(Of DataRowView, Object)
                If Peek() = "-"c Then
                    Pos += 1
                    Dim A As Func(Of DataRowView, Object) = ReadUnary()
                    Return Function(r) Arith("-"c, 0D, A(r))
                End If
                Return ReadPrimary()
            End Function

            Private Function ReadPrimary() As Func(Of DataRowView, Object)
                Dim C As Char = Peek()
                If C = "("c Then
                    Pos += 1
                    Dim Inner As Func(Of DataRowView, Object) = ReadSum()
                    If Peek() <> ")"c Then Throw New FormatException(E)
                    Pos += 1
                    Return Inner
                End If
                If C = "'"c Then
                    Dim Close As Integer = E.IndexOf("'"c, Pos + 1)
                    If Close < 0 Then Throw New FormatException(E)
                    Dim Lit As String = E.Substring(Pos + 1, Close - Pos - 1)
                    Pos = Close + 1
                    Return Function(r) Lit
                End If
                If Char.IsDigit(C) OrElse C = "."c Then
                    Dim Start As Integer = Pos
                    While Pos < E.Length AndAlso (Char.IsDigit(E(Pos)) OrElse E(Pos) = "."c)
                        Pos += 1
                    End While
                    Dim Num As Decimal = Decimal.Parse(E.Substring(Start, Pos - Start), Globalization.CultureInfo.InvariantCulture)
                    Return Function(r) Num
                End If
                If Char.IsLetter(C) OrElse C = "_"c OrElse C = "["c Then Return ReadName()
                Throw New FormatException(E)
            End Function

            ''' <summary>A field, a name, or a call with its arguments.</summary>
            Private Function ReadName() As Func(Of DataRowView, Object)
                Dim Name As String
                If E(Pos) = "["c Then
                    Dim Close As Integer = E.IndexOf("]"c, Pos)
                    If Close < 0 Then Throw New FormatException(E)
                    Name = E.Substring(Pos + 1, Close - Pos - 1)
                    Pos = Close + 1
                Else
                    Dim Start As Integer = Pos
                    While Pos < E.Length AndAlso (Char.IsLetterOrDigit(E(Pos)) OrElse E(Pos) = "_"c OrElse E(Pos) = "."c)
                        Pos += 1
                    End While
                    Name = E.Substring(Start, Pos - Start)
                End If

                If Peek() = "("c Then
                    Pos += 1
                    Dim Args As New List(Of Func(Of DataRowView, Object))
                    If Peek() <> ")"c Then
                        Args.Add(ReadSum())
                        While Peek() = ","c
                            Pos += 1
                            Args.Add(ReadSum())
                        End While
                    End If
                    If Peek() <> ")"c Then Throw New FormatException(E)
                    Pos += 1
                    Return MakeCall(Name, Args)
                End If

                Select Case Name.ToLowerInvariant
                    Case "pagenumber", "pagecount" : Return Function(r) 1D
                End Select
                Return Function(r)
                           If r IsNot Nothing AndAlso r.DataView.Table.Columns.Contains(Name) Then Return r(Name)
                           Return Name
                       End Function
            End Function

            Private Function MakeCall(ByVal Fn As String, ByVal Args As List(Of Func(Of DataRowView, Object))) As Func(Of DataRowView, Object)
                Dim Arg As Func(Of DataRowView, Object) = If(Args.Count > 0, Args(0), Function(r) Nothing)
                Select Case Fn.ToLowerInvariant
                    Case "rownumber" : Return Function(r) CDec(V.RowNumber)
                    Case "now" : Return Function(r) Now
                    Case "sum"
                        Return Function(r)
                                   Dim Total As Decimal = 0
                                   For Each Row As DataRowView In V.Rows
                                       Dim X As Object = Arg(Row)
                                       If IsNumber(X) Then Total += CDec(X)
                                   Next
                                   Return Total
                               End Function
                End Select
                Return Function(r) CallFunction(Fn, Arg(r))
            End Function
        End Class

        ''' <summary>
        ''' A user function named with its class ("ElvaTra.Report3.GetAmount"): the Shared method of
        ''' that name whose parameter takes the value. Other names give the value unchanged.
        ''' </summary>
        Private Shared Function CallFunction(ByVal Fn As String, ByVal Arg As Object) As Object
            Dim Dot As Integer = Fn.LastIndexOf("."c)
            If Dot <= 0 Then Return Arg
            Dim TypeName As String = Fn.Substring(0, Dot), MethodName As String = Fn.Substring(Dot + 1)
            For Each Asm As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies
                Dim Ty As Type = Asm.GetType(TypeName, False, True)
                If Ty Is Nothing Then Continue For
                Dim Methods = Ty.GetMethods(Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.IgnoreCase).
                    Where(Function(m) m.Name.Equals(MethodName, StringComparison.OrdinalIgnoreCase) AndAlso m.GetParameters.Length = 1)
                ' The overload whose parameter type is the value's own comes first, then any that converts.
                For Each M As Reflection.MethodInfo In Methods.OrderBy(Function(x) If(Arg IsNot Nothing AndAlso x.GetParameters(0).ParameterType Is Arg.GetType, 0, 1))
                    Try
                        Dim V As Object = If(Arg Is Nothing OrElse IsDBNull(Arg), Nothing, Convert.ChangeType(Arg, M.GetParameters(0).ParameterType))
                        Return M.Invoke(Nothing, New Object() {V})
                    Catch ex As Exception
                    End Try
                Next
            Next
            Return Arg
        End Function
#End Region

    End Class

End Namespace
