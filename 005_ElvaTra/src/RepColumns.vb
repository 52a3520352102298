''' <summary>
''' One column of a built report: the grid column it comes from, its header, the field it shows,
''' its width, the detail cells' colours, alignment and format, whether it is totalled and padded,
''' its place among the columns and the kind of value it holds.
''' </summary>
Public Class RepColumns

#Region "Enums"
    ''' <summary>Decimal_ values are printed through Report3.GetAmount; String_ values as they are.</summary>
    Public Enum EnumDatatype
        String_
        Decimal_
    End Enum
#End Region

#Region "Properties"
    Public Property ColumnName As String
    Public Property HeaderText As String
    Public Property DataProperty As String
    Public Property Width As Integer
    Public Property DetailForeColor As Color = Color.Black
    Public Property DetailBackColor As Color = Color.White
    Public Property DetailAlignment As Telerik.Reporting.Drawing.HorizontalAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
    Public Property DetailFormat As String = ""
    Public Property EnableSum As Boolean = False
    Public Property EnablePadding As Boolean = True
    ''' <summary>The column's place in the grid (display index); the report sorts the columns by it.</summary>
    Public Property OrderId As Integer
    Public Property Datatype As EnumDatatype = EnumDatatype.String_
#End Region

#Region "Constructors"
    ''' <summary>A column known by its name, header, field and width only (a group-by column).</summary>
    Public Sub New(ByVal ColumnName As String, ByVal HeaderText As String, ByVal DataProperty As String, ByVal Width As Integer)
        Me.ColumnName = ColumnName
        Me.HeaderText = HeaderText
        Me.DataProperty = DataProperty
        Me.Width = Width
    End Sub

    Public Sub New(ByVal ColumnName As String, ByVal HeaderText As String, ByVal DataProperty As String, ByVal Width As Integer,
                   ByVal DetailForeColor As Color, ByVal DetailBackColor As Color,
                   ByVal DetailAlignment As Telerik.Reporting.Drawing.HorizontalAlign, ByVal DetailFormat As String,
                   ByVal EnableSum As Boolean, ByVal EnablePadding As Boolean, ByVal OrderId As Integer,
                   ByVal Datatype As EnumDatatype)
        Me.New(ColumnName, HeaderText, DataProperty, Width)
        Me.DetailForeColor = DetailForeColor
        Me.DetailBackColor = DetailBackColor
        Me.DetailAlignment = DetailAlignment
        Me.DetailFormat = DetailFormat
        Me.EnableSum = EnableSum
        Me.EnablePadding = EnablePadding
        Me.OrderId = OrderId
        Me.Datatype = Datatype
    End Sub
#End Region

End Class
