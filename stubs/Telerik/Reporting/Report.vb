' Stand-in for Telerik Reporting (Telerik.Reporting), which can't be had: the report, its sections,
' groups and page settings, as the report designers and code set them. It holds what is set; nothing
' is rendered (the engine's report viewer shows the bound data plainly). Written from the project's
' callers only.
Imports Telerik.Reporting.Drawing

Namespace Telerik.Reporting

#Region "Sections"
    ''' <summary>A band of the report: its items, its height and how it prints.</summary>
    Partial Public MustInherit Class SectionBase
        Inherits ReportItemBase

        Public Height As New Unit(0, UnitType.Cm)
        Public KeepTogether As Boolean
        Public PrintOnEveryPage As Boolean
    End Class

    ''' <summary>Printed once for each data row.</summary>
    Partial Public Class DetailSection
        Inherits SectionBase
    End Class

    Partial Public Class PageHeaderSection
        Inherits SectionBase
    End Class

    Partial Public Class PageFooterSection
        Inherits SectionBase
    End Class

    ''' <summary>Printed once before the first row.</summary>
    Partial Public Class ReportHeaderSection
        Inherits SectionBase
    End Class

    ''' <summary>Printed once after the last row.</summary>
    Partial Public Class ReportFooterSection
        Inherits SectionBase
    End Class

    ''' <summary>Printed before each group's rows.</summary>
    Partial Public Class GroupHeaderSection
        Inherits SectionBase
    End Class

    ''' <summary>Printed after each group's rows (totals).</summary>
    Partial Public Class GroupFooterSection
        Inherits SectionBase
    End Class
#End Region

#Region "Groups"
    ''' <summary>
    ''' A grouping of the rows with its header and footer. Grouping holds the expressions the rows
    ''' are grouped by (a group with none takes all the rows as one group).
    ''' </summary>
    Partial Public Class Group
        Public Name As String = ""
        Public GroupHeader As GroupHeaderSection
        Public GroupFooter As GroupFooterSection
        Public ReadOnly Grouping As New ItemList(Of String)
    End Class
#End Region

#Region "Report"
    ''' <summary>The page: paper, orientation and margins.</summary>
    Partial Public Class PageSettings
        Public PaperKind As Global.System.Drawing.Printing.PaperKind = Global.System.Drawing.Printing.PaperKind.Letter
        Public Landscape As Boolean
        Public ReadOnly Margins As New EdgeValues(Of Unit)(New Unit(1, UnitType.Inch))
    End Class

    ''' <summary>
    ''' A report: its sections (Items), groups, data, page and culture. Derived reports build
    ''' themselves in InitializeComponent between BeginInit and EndInit.
    ''' </summary>
    Partial Public Class Report
        Inherits ReportItemBase
        Implements Global.System.ComponentModel.ISupportInitialize

        ''' <summary>The rows: a DataView, a DataTable or any list.</summary>
        Public DataSource As Object
        Public ReadOnly PageSettings As New PageSettings
        Public ReadOnly Groups As New ItemList(Of Group)
        Public ReadOnly StyleSheet As New ItemList(Of StyleRule)
        Public Width As New Unit(6.5, UnitType.Inch)
        Public Culture As Global.System.Globalization.CultureInfo
        Public UnitOfMeasure As UnitType = UnitType.Inch

        Public Sub BeginInit() Implements Global.System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements Global.System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
#End Region

End Namespace
