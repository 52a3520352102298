''' <summary>
''' Creates a text box with no value, SpaceWidth wide and ColHeight centimetres tall, docked left
''' for left-to-right layouts and docked right otherwise.
''' </summary>
Friend Class SpaceTextBox
    Inherits Telerik.Reporting.TextBox
    Public Sub New(ByVal SpaceWidth As Double, ByVal lg As SoftexEngine.Languages, ByVal LeftToRight As Boolean)
        Me.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(SpaceWidth), New Telerik.Reporting.Drawing.Unit(ColHeight, Telerik.Reporting.Drawing.UnitType.Cm))
        If LeftToRight Then
            Me.Dock = System.Windows.Forms.DockStyle.Left
        Else
            Me.Dock = System.Windows.Forms.DockStyle.Right

        End If
    End Sub
End Class
