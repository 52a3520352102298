''' <summary>
''' Builds a column heading box that shows HeaderText, ColWidth wide and ColHeight centimetres tall,
''' in bold centred text on silver with solid top and bottom borders. It then calls setFont with
''' centre alignment, passing only whether FontSize is non-zero rather than the size itself, and
''' calls StyleMe with the text direction.
''' </summary>
Friend Class HeaderTextBox
    Inherits Telerik.Reporting.TextBox
    Public Sub New(ByVal HeaderText As String, ByVal ColWidth As Double, ByVal LeftToRight As Boolean _
                                            , ByVal lg As SoftexEngine.Languages, Optional ByVal FontSize As Integer = 0)

        Me.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(ColWidth), New Telerik.Reporting.Drawing.Unit(ColHeight, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.Value = HeaderText

        With Me.Style
            .BackgroundColor = Color.Silver
            .Font.Bold = True
            .TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
            .VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
            .BorderStyle.Bottom = Telerik.Reporting.Drawing.BorderType.Solid
            .BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
        End With
        setFont(Me, lg, FontSize <> 0, Telerik.Reporting.Drawing.HorizontalAlign.Center)
        StyleMe(Me, LeftToRight)
    End Sub

End Class
