' Builds a Telerik report at run time from a list of RepColumns, creating header, detail and group
' footer totals, plus an optional grouping header, laid out left to right for English or right to
' left for Arabic. The constructor first sets paper size, data source, title and a
' culture-specific footer. GetLoop then walks the columns once to record which ones are summed and
' which single column would cross the paper width, so that a spacer of the leftover width can be
' placed before that column. All later item creation reads that state, so the order of calls in
' the constructor matters. A named fill column splits the layout: columns before it are added in
' list order, and the rest are added from the end back to it with the opposite alignment flag.
Partial Friend Class Report3
    Inherits Telerik.Reporting.Report
    Public Sub New(ByVal col As List(Of RepColumns), ByVal lg As SoftexEngine.Languages,
                   ByVal repTitle As String, ByVal tbl As DataView, ByVal _PaperWidth As Integer,
                    Optional ByVal FillColumnName As String = "",
                    Optional ByVal GroupBy As List(Of RepColumns) = Nothing,
                    Optional ByVal FontSize As Integer = 0,
                    Optional ByVal IsSubReport As Boolean = False,
                    Optional ByVal DefaultString_ As String = "")
        InitializeComponent()
        ' DefaultString is Shared, so this value becomes the zero text that GetAmount returns for
        ' every Report3, not only this one.
        DefaultString = DefaultString_
        Dim ind As Integer = -1,
            FF As Boolean = False

        ' PaperWidth has to be set before setPaperKind and GetLoop, because both compare against
        ' it.
        PaperWidth = _PaperWidth
        setPaperKind()

        Me.DataSource = tbl
        Me.RepTitle.Value = repTitle
        ' A subreport hides the end-of-report footer, so only the outer report shows it.
        ReportFooterSection1.Visible = Not (IsSubReport)
        SetCultureFooter(lg)

        ' GetLoop fills SumArray, arrayNum, RepLeftSpace and EnableGroupFooter, which every loop
        ' below reads, so it must run before any item is added.
        GetLoop(col, lg)
        ' FF is True for English and False for Arabic, and it is passed to each text box and to
        ' StyleMe as the alignment flag.
        FF = LanguageTextBoxStyle(lg)
        Dim txt As Telerik.Reporting.TextBox
        For Each c As RepColumns In col
            ' On reaching the fill column, its index is kept, FF is flipped and this loop stops;
            ' that column and the ones after it are added by the reverse loop below.
            If FillColumnName = c.ColumnName Then
                ind = col.IndexOf(c)
                FF = FF Xor True
                Exit For
            End If

            ' arrayNum is the column that would cross the paper width, so a spacer RepLeftSpace
            ' wide goes before it in both header and detail. When arrayNum is -1, no index matches
            ' and no spacer is added.
            If arrayNum = col.IndexOf(c) Then

                txt = New SpaceTextBox(RepLeftSpace, SoftexEngine.Languages.Arabic, FF)
                GroupHeaderSection1.Items.Add(txt)
                detail.Items.Add(txt)
            End If
            txt = New HeaderTextBox(c.HeaderText, c.Width, FF, lg, FontSize)
            ' The last column in the list gets the closing style; when a fill column stops the
            ' loop early, this branch is not reached and the fill column gets that style instead.
            If c.Equals(col.Item(col.Count - 1)) Then
                StyleMe(txt, FF, True, True)
            End If
            GroupHeaderSection1.Items.Add(txt)

            txt = New DetailTextBox(c.DataProperty, c.Width, c.DetailBackColor, c.DetailForeColor, c.DetailFormat, c.DetailAlignment, c.EnablePadding, FF, lg, False, True, FontSize, False, c.Datatype)
            If c.Equals(col.Item(col.Count - 1)) Then
                StyleMe(txt, FF, True, True)
            End If
            detail.Items.Add(txt)
        Next
        ' ind stays -1 when FillColumnName matches no column, and then this block is skipped.
        If (Not ind = -1) And ind < col.Count Then
            ' Walks from the last column back to the fill column with the flipped FF. With five
            ' columns and the fill column at index 2, items are added for columns 0, 1, 4, 3, 2.
            For i As Integer = col.Count - 1 To ind Step -1
                If arrayNum = col.IndexOf(col.Item(i)) Then
                    txt = New SpaceTextBox(RepLeftSpace, SoftexEngine.Languages.Arabic, FF)
                    GroupHeaderSection1.Items.Add(txt)
                    detail.Items.Add(txt)

                End If
                txt = New HeaderTextBox(col.Item(i).HeaderText, col.Item(i).Width, FF, lg, FontSize)
                ' Here the fill column, added last, is the one that gets the closing style.
                If i = ind Then
                    StyleMe(txt, FF, True, True)
                End If
                GroupHeaderSection1.Items.Add(txt)

                txt = New DetailTextBox(col.Item(i).DataProperty, col.Item(i).Width, col.Item(i).DetailBackColor, col.Item(i).DetailForeColor, col.Item(i).DetailFormat, col.Item(i).DetailAlignment, col.Item(i).EnablePadding, FF, lg, False, True, FontSize, False, col.Item(i).Datatype)
                If i = ind Then
                    StyleMe(txt, FF, True, True)
                End If
                detail.Items.Add(txt)

            Next
        End If

        ' FF is reset because the fill column handling above may have flipped it.
        FF = LanguageTextBoxStyle(lg)

        ' EnableGroupFooter is True only if AddSumCol saw at least one column with EnableSum.
        If EnableGroupFooter Then
            For i As Integer = 0 To SumArray.Count - 1
                If FillColumnName = col.Item(i).ColumnName Then
                    ind = col.IndexOf(col.Item(i))
                    FF = FF Xor True
                    Exit For
                End If

                ' The footer repeats the spacer before the straddling column, so the totals line
                ' up with the detail columns above.
                If arrayNum = i Then
                    txt = New SpaceTextBox(RepLeftSpace, lg, FF)
                    GroupFooterSection1.Items.Add(txt)
                End If
                ' Summed columns get a text box on the same data property, with the flag set True
                ' and type String_. Other columns get an empty spacer of the column width, so
                ' later totals keep their position.
                If SumArray(i) Then
                    txt = New DetailTextBox(col.Item(i).DataProperty, col.Item(i).Width, col.Item(i).DetailBackColor, col.Item(i).DetailForeColor, col.Item(i).DetailFormat, col.Item(i).DetailAlignment, col.Item(i).EnablePadding, FF, lg, True, True, FontSize, False, RepColumns.EnumDatatype.String_)
                    ' The closing style goes on the last column; otherwise a summed column
                    ' followed by an unsummed one is closed. For example, flags False, True, False
                    ' close column 1 because column 2 is not summed.
                    If i = SumArray.Count - 1 Then
                        StyleMe(txt, FF, True, True)
                    ElseIf Not SumArray(i + 1) Then
                        CloseColumn(txt, FF)
                    End If
                Else
                    txt = New SpaceTextBox(col.Item(i).Width, lg, FF)
                End If
                GroupFooterSection1.Items.Add(txt)
            Next
            ' Repeats the reverse walk for the footer, from the last column back to the fill
            ' column, and makes the footer visible.
            If (Not ind = -1) And ind < col.Count Then
                GroupFooterSection1.Visible = True
                For i As Integer = SumArray.Count - 1 To ind Step -1
                    If arrayNum = i Then
                        txt = New SpaceTextBox(RepLeftSpace, lg, FF)
                        GroupFooterSection1.Items.Add(txt)
                    End If
                    If SumArray(i) Then
                        txt = New DetailTextBox(col.Item(i).DataProperty, col.Item(i).Width, col.Item(i).DetailBackColor, col.Item(i).DetailForeColor, col.Item(i).DetailFormat, col.Item(i).DetailAlignment, col.Item(i).EnablePadding, FF, lg, True, True, FontSize, False, RepColumns.EnumDatatype.String_)
                        ' In reverse order the neighbour checked is i - 1; i is above ind in that
                        ' branch, so i - 1 never drops below zero.
                        If i = ind Then
                            StyleMe(txt, FF, True, True)
                        ElseIf Not SumArray(i - 1) Then
                            CloseColumn(txt, FF)
                        End If
                    Else
                        txt = New SpaceTextBox(col.Item(i).Width, lg, FF)

                    End If
                    GroupFooterSection1.Items.Add(txt)
                Next
            End If

        Else
            ' No column is summed, so the footer section is hidden.
            GroupFooterSection1.Visible = False
        End If

        ' Grouping applies only to a non-empty GroupBy list; Nothing or an empty list hides the
        ' custom group header.
        If Not IsNothing(GroupBy) Then
            If GroupBy.Count > 0 Then
                CustomGroupHeader.Visible = True
                FF = LanguageTextBoxStyle(lg)
                ' Each GroupBy property is added as a grouping and joined into one header
                ' expression; for example, properties A and B give A + ' - ' + B.
                Dim strb As New System.Text.StringBuilder(GroupBy.Item(0).DataProperty)
                CustomGroup.Grouping.Add(GroupBy.Item(0).DataProperty)
                For i As Integer = 1 To GroupBy.Count - 1
                    CustomGroup.Grouping.Add(GroupBy.Item(i).DataProperty)
                    strb.Append(" + ' - ' + ").Append(GroupBy.Item(i).DataProperty)
                Next
                With GroupBy.Item(0)
                    ' The group header box is 500 wide, uses the first group column's colours, and
                    ' aligns left for English or right for Arabic through FF.
                    CustomGroupHeader.Items.Add(New DetailTextBox(strb.ToString, 500, .DetailBackColor, .DetailForeColor, "", CInt(IIf(FF, Telerik.Reporting.Drawing.HorizontalAlign.Left, Telerik.Reporting.Drawing.HorizontalAlign.Right)),
                                                                  False, FF, lg, False, False, FontSize, True, RepColumns.EnumDatatype.String_))
                End With
                strb = Nothing
            Else
                CustomGroupHeader.Visible = False
            End If
        Else
            CustomGroupHeader.Visible = False
        End If

    End Sub
    Private Shared DefaultString As String = ""
    ''' <summary>
    ''' Appends one SumArray entry per call, so the calling order decides which column each entry
    ''' belongs to; any True entry turns the group footer on.
    ''' </summary>
    Private Sub AddSumCol(ByVal EnableSum As Boolean)
        If EnableSum Then
            EnableGroupFooter = True
            SumArray.Add(True)
        Else
            SumArray.Add(False)
        End If
    End Sub
    ''' <summary>
    ''' Any language other than these two falls through and yields the Boolean default False.
    ''' </summary>
    Private Function LanguageTextBoxStyle(ByVal lg As SoftexEngine.Languages) As Boolean

        Select Case lg
            Case SoftexEngine.Languages.Arabic
                Return False
            Case SoftexEngine.Languages.English
                Return True
        End Select
    End Function
    ''' <summary>
    ''' RepLeftSpace is the width left before the straddling column and arrayNum is its index, which
    ''' stays -1 when no column crosses the paper width.
    ''' </summary>
    Private RepLeftSpace As Double = 0, arrayNum As Integer = -1
    ''' <summary>
    ''' Only the A3 width also widens the report body; a width matching neither constant leaves the
    ''' page settings unchanged.
    ''' </summary>
    Private Sub setPaperKind()
        If PaperWidth = A3Width Then
            Me.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A3
            Me.Width = New Telerik.Reporting.Drawing.Unit(A3Width)
        ElseIf PaperWidth = A4Width Then
            Me.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A4
        End If
    End Sub

    ''' <summary>
    ''' Sets the report culture, the title and end-caption fonts, and the page number expression and
    ''' alignment for the language; any other language value changes nothing.
    ''' </summary>
    Private Sub SetCultureFooter(ByVal lg As SoftexEngine.Languages)


        Select Case lg
            Case SoftexEngine.Languages.Arabic
                Me.Culture = New System.Globalization.CultureInfo("ar-EG")
                With RepTitle.Style
                    .Font.Name = "Arial"
                    .Font.Size = New Telerik.Reporting.Drawing.Unit(11, Telerik.Reporting.Drawing.UnitType.Point)
                End With
                With txtEnd
                    .Value = "نهاية التقرير"
                    With .Style
                        .Font.Name = "Arial"
                        .Font.Size = New Telerik.Reporting.Drawing.Unit(11, Telerik.Reporting.Drawing.UnitType.Point)
                    End With
                End With
                With txtPageNumber
                    ' The page number is a Telerik expression joining PageNumber and PageCount
                    ' with a word in the report language.
                    .Value = "= PageNumber +' من '+ PageCount"
                    .Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
                End With
            Case SoftexEngine.Languages.English
                Me.Culture = New System.Globalization.CultureInfo("en-US")
                With RepTitle.Style
                    .Font.Name = "Verdana"
                    .Font.Size = New Telerik.Reporting.Drawing.Unit(10, Telerik.Reporting.Drawing.UnitType.Point)
                End With
                With txtEnd
                    .Value = "End Of Report"
                    With .Style
                        .Font.Name = "Verdana"
                        .Font.Size = New Telerik.Reporting.Drawing.Unit(10, Telerik.Reporting.Drawing.UnitType.Point)
                    End With
                End With
                With txtPageNumber
                    .Value = "= PageNumber+' of '+ PageCount"
                    .Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
                End With
        End Select

    End Sub
    ''' <summary>
    ''' Holds one flag per column, in col order, telling whether that column is totalled in the
    ''' group footer.
    ''' </summary>
    Private SumArray As New List(Of Boolean)
    Private PaperWidth As Integer, EnableGroupFooter As Boolean = False
    ''' <summary>
    ''' Sums column widths in display order and records the column whose span covers the paper edge.
    ''' Example: width 100, English widths 40, 40, 40. At column 2 the counter is 80 and 20 is less
    ''' than 40, so RepLeftSpace is 20 and arrayNum is 2. The final counter of 120 sets the report
    ''' width to 140.
    ''' </summary>
    Private Sub GetLoop(ByVal col As List(Of RepColumns), ByVal lg As SoftexEngine.Languages)
        Dim counter As Integer = 0

        Select Case lg
            Case SoftexEngine.Languages.Arabic
                For i As Integer = col.Count - 1 To 0 Step -1
                    AddSumCol(col.Item(i).EnableSum)
                    ' This passes only while the counter is below the paper width, so with
                    ' non-negative widths at most one column is recorded.
                    If (PaperWidth - counter > 0) Then
                        If (PaperWidth - counter < col.Item(i).Width) Then
                            RepLeftSpace = PaperWidth - counter
                            arrayNum = i
                        End If
                    End If
                    counter += col.Item(i).Width
                Next
                ' The Arabic loop appended flags from the last column to the first, so the list is
                ' reversed to match col indexes.
                SumArray.Reverse()
            Case SoftexEngine.Languages.English
                For i As Integer = 0 To col.Count - 1
                    AddSumCol(col.Item(i).EnableSum)
                    If (PaperWidth - counter > 0) Then
                        If (PaperWidth - counter < col.Item(i).Width) Then
                            RepLeftSpace = PaperWidth - counter
                            arrayNum = i
                        End If
                    End If
                    counter += col.Item(i).Width
                Next
        End Select
        ' When the columns exceed the paper width, the report is widened to their total plus the
        ' spacer.
        If counter > PaperWidth Then
            Me.Width = New Telerik.Reporting.Drawing.Unit(counter + RepLeftSpace)
        End If

    End Sub


    ''' <summary>
    ''' Formats a non-zero decimal with group separators and two decimals in the current culture, so
    ''' 1234.5 gives 1,234.50 under en-US; zero returns DefaultString.
    ''' </summary>
    Public Shared Function GetAmount(ByVal Amount As Decimal) As String
        If Amount <> 0 Then
            Return Format(Amount, "n2")
        Else
            Return DefaultString
        End If
    End Function
    ''' <summary>
    ''' This overload returns a non-zero integer through implicit string conversion, without
    ''' formatting; zero returns DefaultString.
    ''' </summary>
    Public Shared Function GetAmount(ByVal Amount As Integer) As String
        If Amount <> 0 Then
            Return Amount
        Else
            Return DefaultString
        End If
    End Function
End Class
