<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSecurityLogs
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents btnSearch As Telerik.WinControls.UI.RadButton
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents Strip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuViewDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GRD As Telerik.WinControls.UI.RadGridView
    Friend WithEvents txtUser As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents txtActionType As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents txtFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnSave As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panelx As System.Windows.Forms.Panel
    Friend WithEvents btnexit As System.Windows.Forms.PictureBox
    Friend WithEvents BtnHolderPanel As System.Windows.Forms.Panel
    Friend WithEvents PanelSearch As Telerik.WinControls.UI.RadPanel
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents lblActionType As System.Windows.Forms.Label
    Friend WithEvents lblFilter As Telerik.WinControls.UI.RadButton
    Friend WithEvents toppanel As Telerik.WinControls.UI.RadPanel
    Friend WithEvents ChkAdvancedSearch As Telerik.WinControls.UI.RadCheckBox
    Friend WithEvents txtMaxResultsCount As SoftexEngine.SoftexCTLS2.LongX
    Friend WithEvents LblMaxResultsCount As System.Windows.Forms.Label
End Class
