' Shared styling helpers for Telerik report text boxes. setFont picks the font face and size by
' language and can pad the side the text is aligned to. StyleMe docks a box left or right by
' reading direction, with a border on its leading edge. For the last or fill column, StyleMe docks
' the box to fill and hands it to CloseColumn, which draws the trailing border instead.
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Module Functions
    Friend Sub setFont(ByVal tb As TextBox, ByVal lg As SoftexEngine.Languages, Optional ByVal EnablePadding As Boolean = False, Optional ByVal DetailAlignment As HorizontalAlign = HorizontalAlign.Center, Optional ByVal FontSize As Integer = 0, Optional ByVal IsGroupBy As Boolean = False)
        With tb.Style
            .Font.Bold = IsGroupBy
            ' Languages other than English and Arabic leave font name, size and alignment
            ' unchanged; only Bold is set.
            Select Case lg
                Case SoftexEngine.Languages.English
                    .Font.Name = "Verdana"
                    ' A FontSize of 0 means the language default, which is 8 points for English.
                    If FontSize = 0 Then
                        .Font.Size = New Unit(8, UnitType.Point)
                    Else
                        .Font.Size = New Unit(FontSize, UnitType.Point)
                    End If
                    .TextAlign = DetailAlignment

                Case SoftexEngine.Languages.Arabic
                    .Font.Name = "Arial"
                    If FontSize = 0 Then
                        .Font.Size = New Unit(9, UnitType.Point)
                    Else
                        ' Arabic text is set one point larger than requested, so a FontSize of 8
                        ' gives 9 points, the same as the Arabic default.
                        .Font.Size = New Unit(FontSize + 1, UnitType.Point)
                    End If
                    ' The callers pass the alignment already mirrored for right-to-left text.
                    .TextAlign = DetailAlignment
            End Select

            If EnablePadding Then
                ' Padding goes on the side the text is aligned to; centred text gets none.
                Select Case DetailAlignment
                    Case Telerik.Reporting.Drawing.HorizontalAlign.Left
                        .Padding.Left = New Unit(0.05, UnitType.Cm)
                    Case Telerik.Reporting.Drawing.HorizontalAlign.Right
                        .Padding.Right = New Unit(0.05, UnitType.Cm)
                End Select
            End If
        End With
    End Sub
    Friend Sub StyleMe(ByVal tb As TextBox, ByVal LeftToRight As Boolean, Optional ByVal LastOrFillColumn As Boolean = False, Optional ByVal showborders As Boolean = True)
        With tb.Style
            ' A fill column gets only the trailing border from CloseColumn, not a leading one,
            ' whatever showborders says.
            If LastOrFillColumn Then
                tb.Dock = DockStyle.Fill
                CloseColumn(tb, LeftToRight)
            Else
                If LeftToRight Then
                    If showborders Then .BorderStyle.Left = BorderType.Solid

                    tb.Dock = DockStyle.Left
                Else
                    If showborders Then .BorderStyle.Right = BorderType.Solid
                    tb.Dock = DockStyle.Right
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Puts the border on the side opposite the docking edge: right for left-to-right, left
    ''' otherwise.
    ''' </summary>
    Friend Sub CloseColumn(ByVal tb As TextBox, ByVal LeftToRight As Boolean)
        With tb.Style
            If LeftToRight Then
                .BorderStyle.Right = BorderType.Solid
            Else
                .BorderStyle.Left = BorderType.Solid
            End If
        End With
    End Sub
End Module
