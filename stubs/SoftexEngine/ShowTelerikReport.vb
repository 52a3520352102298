' Stand-in for the maker's engine library (SoftexEngine): its Telerik report viewer. Telerik
' Reporting's renderer can't be had, so the viewer shows a report plainly: its title, a grid of its
' DataSource's rows with the detail section's columns (headers from the header band printed on
' every page, in the order the cells are docked), a row per group when the report groups, the
' totals of its "=sum(Field)" cells, and its paper. Expressions are evaluated simply: literal text,
' "=Field", "=sum(Field)", "=Namespace.Class.Function(Field)", "'text'" joined with "+", "=now()".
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

    ''' <summary>The report viewer: the report drawn plainly as a title, a grid and its totals.</summary>
    Partial Public Class FrmTelerikReportViewer
        Inherits Form

#Region "Variables"
        Public ReadOnly Report As Report
        ''' <summary>The report as shown: one text per cell, detail rows then group and total rows.</summary>
        Public ReadOnly Rendered As New DataTable("Report")
        Private ReadOnly lbltitle As New Label
        Private ReadOnly lblfooter As New Label
        Private ReadOnly Grd As New DataGridView
        Private ReadOnly cmbSort As New ComboBox
        Private Columns As New List(Of TextBox)
        Private Headers As New List(Of String)
        Private Source As DataView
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
            Controls.Add(lbltitle)
            Controls.Add(lblfooter)

            Source = ToView(Rep.DataSource)
            Render()
        End Sub

#Region "Rendering"
        ''' <summary>The report's rows as a view: a DataView as it is, a DataTable's default view.</summary>
        Private Shared Function ToView(ByVal DataSource As Object) As DataView
            If TypeOf DataSource Is DataView Then Return CType(DataSource, DataView)
            If TypeOf DataSource Is DataTable Then Return CType(DataSource, DataTable).DefaultView
            If TypeOf DataSource Is DataSet AndAlso CType(DataSource, DataSet).Tables.Count > 0 Then Return CType(DataSource, DataSet).Tables(0).DefaultView
            Return Nothing
        End Function

        ''' <summary>
        ''' The cells of a band from left to right, as docking lays them: the cells docked left in
        ''' the order added, then the filling ones, then those docked right from the last added.
        ''' </summary>
        Private Shared Function LaidOut(ByVal S As SectionBase) As List(Of TextBox)
            Dim Boxes As List(Of TextBox) = S.Items.OfType(Of TextBox)().ToList
            Dim Result As New List(Of TextBox)
            Result.AddRange(Boxes.Where(Function(b) b.Dock = DockStyle.Left OrElse b.Dock = DockStyle.None OrElse b.Dock = DockStyle.Top OrElse b.Dock = DockStyle.Bottom))
            Result.AddRange(Boxes.Where(Function(b) b.Dock = DockStyle.Fill))
            Dim Rights As List(Of TextBox) = Boxes.Where(Function(b) b.Dock = DockStyle.Right).ToList
            Rights.Reverse()
            Result.AddRange(Rights)
            Return Result
        End Function

        ''' <summary>Draws the report into Rendered and binds the grid to it.</summary>
        Private Sub Render()
            Rendered.Clear()
            Rendered.Columns.Clear()
            Grd.Columns.Clear()
            Columns.Clear()
            Headers.Clear()

            Dim Detail As DetailSection = Report.Items.OfType(Of DetailSection)().FirstOrDefault
            If Detail Is Nothing Then Exit Sub
            Dim Cells As List(Of TextBox) = LaidOut(Detail)

            ' The header band: a group or page header printed on every page, cell for cell with the detail.
            Dim HeaderCells As List(Of TextBox) = Nothing
            For Each S As SectionBase In Report.Items.OfType(Of SectionBase)()
                If (TypeOf S Is GroupHeaderSection AndAlso S.PrintOnEveryPage) OrElse TypeOf S Is PageHeaderSection Then
                    Dim H As List(Of TextBox) = LaidOut(S)
                    If H.Count = Cells.Count Then HeaderCells = H : Exit For
                End If
            Next

            For i As Integer = 0 To Cells.Count - 1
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
                Rendered.Columns.Add(C.Name, GetType(String))
            Next

            If Source IsNot Nothing Then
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
                Dim Rows As New List(Of DataRowView)
                For Each R As DataRowView In Source
                    Rows.Add(R)
                Next
                If GroupFields.Count > 0 Then
                    Rows = Rows.OrderBy(Function(r) String.Join(ChrW(1), GroupFields.Select(Function(f) CStr(ValueOf(r, f))))).ToList
                End If

                Dim LastKey As String = Nothing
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
                    Dim NR As DataRow = Rendered.NewRow
                    For c As Integer = 0 To Columns.Count - 1
                        NR(c) = Show(Columns(c), Evaluate(Columns(c).Value, R))
                    Next
                    Rendered.Rows.Add(NR)
                Next

                ' Totals: the "=sum(Field)" cells of the visible footers, under the column of that field.
                Dim Sums As New List(Of TextBox)
                For Each S As GroupFooterSection In Report.Items.OfType(Of GroupFooterSection)()
                    If S.Visible Then Sums.AddRange(S.Items.OfType(Of TextBox)().Where(Function(t) AggregateOf(t.Value) IsNot Nothing))
                Next
                If Sums.Count > 0 Then
                    Dim TR As DataRow = Rendered.NewRow
                    For Each T As TextBox In Sums
                        Dim Field As String = AggregateOf(T.Value)
                        For c As Integer = 0 To Columns.Count - 1
                            If String.Equals(FieldOf(Columns(c).Value), Field, StringComparison.OrdinalIgnoreCase) Then
                                Dim Total As Decimal = 0
                                For Each R As DataRowView In Rows
                                    If Not IsDBNull(ValueOf(R, Field)) AndAlso IsNumeric(ValueOf(R, Field)) Then Total += CDec(ValueOf(R, Field))
                                Next
                                TR(c) = Show(T, Total)
                            End If
                        Next
                    Next
                    Rendered.Rows.Add(TR)
                End If
            End If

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
        ''' The value of a cell's expression for a row: text not starting with "=" is itself; terms
        ''' joined by "+" are added (numbers) or joined (text).
        ''' </summary>
        Private Function Evaluate(ByVal Expr As String, ByVal R As DataRowView) As Object
            If Expr Is Nothing OrElse Not Expr.TrimStart.StartsWith("=") Then Return Expr
            Dim Terms As New List(Of Object)
            For Each Term As String In SplitTerms(Expr.TrimStart.Substring(1))
                Terms.Add(EvaluateTerm(Term.Trim, R))
            Next
            If Terms.Count = 1 Then Return Terms(0)
            If Terms.All(Function(t) t IsNot Nothing AndAlso Not IsDBNull(t) AndAlso Not TypeOf t Is String AndAlso IsNumeric(t)) Then
                Return Terms.Sum(Function(t) CDec(t))
            End If
            Return String.Concat(Terms.Select(Function(t) If(t Is Nothing OrElse IsDBNull(t), "", Convert.ToString(t, Culture))))
        End Function

        ''' <summary>Splits at "+" outside quotes and brackets.</summary>
        Private Shared Function SplitTerms(ByVal E As String) As List(Of String)
            Dim Result As New List(Of String)
            Dim Depth As Integer = 0, Quoted As Boolean = False, Start As Integer = 0
            For i As Integer = 0 To E.Length - 1
                Select Case E(i)
                    Case "'"c : Quoted = Not Quoted
                    Case "("c : If Not Quoted Then Depth += 1
                    Case ")"c : If Not Quoted Then Depth -= 1
                    Case "+"c
                        If Not Quoted AndAlso Depth = 0 Then
                            Result.Add(E.Substring(Start, i - Start))
                            Start = i + 1
                        End If
                End Select
            Next
            Result.Add(E.Substring(Start))
            Return Result
        End Function

        Private Function EvaluateTerm(ByVal T As String, ByVal R As DataRowView) As Object
            If T.Length >= 2 AndAlso T.StartsWith("'") AndAlso T.EndsWith("'") Then Return T.Substring(1, T.Length - 2)
            Dim N As Decimal
            If Decimal.TryParse(T, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, N) Then Return N
            If T.Equals("now()", StringComparison.OrdinalIgnoreCase) Then Return Now
            Dim P As Integer = T.IndexOf("("c)
            If P > 0 AndAlso T.EndsWith(")") Then
                Dim Fn As String = T.Substring(0, P).Trim
                Dim Arg As Object = EvaluateTerm(T.Substring(P + 1, T.Length - P - 2).Trim, R)
                Return CallFunction(Fn, Arg)
            End If
            If R IsNot Nothing AndAlso R.DataView.Table.Columns.Contains(T) Then Return R(T)
            Return T
        End Function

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
