''' <summary>
''' Builds the report text box for one data column, choosing its value expression from the flags: a
''' sum aggregate such as =sum(Qty) when SumTextBox is set, the GetAmount call for decimal columns,
''' and a plain field reference otherwise. Width is ColWidth, and height in centimetres comes from
''' ColGPHeight for group-by rows or from ColHeight otherwise. A non-empty format starting with "{0"
''' is kept as it is, and any other is wrapped, so "N2" becomes "{0:N2}". The background and text
''' colours, middle alignment and the top and bottom borders (added only when ShowBorders is true)
''' are set first. The box then goes to setFont and StyleMe with the language, padding, alignment,
''' size, direction and border flags.
''' </summary>
Friend Class DetailTextBox
    Inherits Telerik.Reporting.TextBox
    Public Sub New(ByVal dataProperty As String, ByVal ColWidth As Double, _
                   ByVal backColor As Color, ByVal foreColor As Color, _
                   ByVal detailFormat As String _
                   , ByVal DetailAlignment As Telerik.Reporting.Drawing.HorizontalAlign _
                   , ByVal EnablePadding As Boolean, ByVal LeftToRight As Boolean, lg As SoftexEngine.Languages, Optional ByVal SumTextBox As Boolean = False, Optional ByVal ShowBorders As Boolean = True, Optional ByVal FontSize As Integer = 0 _
                   , Optional ByVal IsGroupBy As Boolean = False, Optional Datatype As RepColumns.EnumDatatype = RepColumns.EnumDatatype.String_)
        If SumTextBox Then
            Me.Value = "=sum(" & dataProperty & ")"
        Else
            ' Example: field Price becomes =ElvaTra.Report3.GetAmount(Price).
            If Datatype = RepColumns.EnumDatatype.Decimal_ Then
                Me.Value = "=ElvaTra.Report3.GetAmount(" & dataProperty & ")"
            Else
                Me.Value = "=" & dataProperty

            End If

        End If

        Me.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(ColWidth), New Telerik.Reporting.Drawing.Unit(CDbl(IIf(IsGroupBy, ColGPHeight, ColHeight)), Telerik.Reporting.Drawing.UnitType.Cm))

        If detailFormat <> "" Then
            Me.Format = CStr(IIf(detailFormat.StartsWith("{0"), detailFormat, "{0:" & detailFormat & "}"))
        End If

        With Me.Style
            .BackgroundColor = backColor
            If ShowBorders Then
                .BorderStyle.Bottom = Telerik.Reporting.Drawing.BorderType.Solid
                .BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
            End If
            .Color = foreColor
            .VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        End With
        setFont(Me, lg, EnablePadding, DetailAlignment, FontSize, IsGroupBy)
        StyleMe(Me, LeftToRight, False, ShowBorders)
    End Sub
End Class
