Partial Public Class GalvazoInvoice
    Inherits Telerik.Reporting.Report
    ''' <summary>
    ''' As Friend WithEvents fields, these report items can be reached from anywhere in the
    ''' assembly, and methods of this class can handle their events with Handles clauses; each stays
    ''' Nothing until it is assigned.
    ''' </summary>
    Friend WithEvents Panel29 As Telerik.Reporting.Panel
    Friend WithEvents TextBox72 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox86 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox74 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox78 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox80 As Telerik.Reporting.TextBox
    Friend WithEvents Panel30 As Telerik.Reporting.Panel
    Friend WithEvents TextBox75 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox87 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox76 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox81 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox82 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox83 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox84 As Telerik.Reporting.TextBox
    Friend WithEvents Panel26 As Telerik.Reporting.Panel
    Friend WithEvents Panel32 As Telerik.Reporting.Panel
    ''' <summary>
    ''' References and Handles clauses must match these names exactly, including the spelling
    ''' txtadditionsPrecentage.
    ''' </summary>
    Friend WithEvents lbladditions As Telerik.Reporting.TextBox
    Friend WithEvents txtadditions As Telerik.Reporting.TextBox
    Friend WithEvents txtadditionsPrecentage As Telerik.Reporting.TextBox
    ''' <summary>
    ''' Renaming or removing TextBox9, or any field here, breaks every Handles clause that names it.
    ''' </summary>
    Friend WithEvents TextBox9 As Telerik.Reporting.TextBox
End Class
