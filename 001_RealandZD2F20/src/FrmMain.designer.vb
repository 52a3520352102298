<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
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

    Friend WithEvents bPoxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents TAttendance As System.Windows.Forms.TabControl
    Friend WithEvents TConnect As System.Windows.Forms.TabPage
    Friend WithEvents PanelFilter As System.Windows.Forms.Panel
    Friend WithEvents PanelConnect As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents TSheet As System.Windows.Forms.TabPage
    Friend WithEvents txtFromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtToDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblToDate As System.Windows.Forms.Label
    Friend WithEvents lblFromDate As System.Windows.Forms.Label
    Friend WithEvents btnConnectAndFilter As Telerik.WinControls.UI.RadButton
    Friend WithEvents lblFilters As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblConnection As Telerik.WinControls.UI.RadLabel
    Friend WithEvents btnFilter As Telerik.WinControls.UI.RadButton
    Friend WithEvents PanelButtonsAttendance As System.Windows.Forms.Panel
    Friend WithEvents btnSaveSheet As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnClearLog As Telerik.WinControls.UI.RadButton
    Friend WithEvents Grd As Telerik.WinControls.UI.RadGridView
    Friend WithEvents PanelFilterButton As System.Windows.Forms.Panel
    Friend WithEvents PanelConnectButton As System.Windows.Forms.Panel
    Friend WithEvents lblDatabaseName As System.Windows.Forms.Label
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents lblComputerName As System.Windows.Forms.Label
    Friend WithEvents txtComputerName As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents ChckSQLAuthentication As System.Windows.Forms.CheckBox
    Friend WithEvents lblLogin As System.Windows.Forms.Label
    Friend WithEvents txtLogin As System.Windows.Forms.TextBox
    Friend WithEvents ChkAutoIdentification As System.Windows.Forms.CheckBox
End Class
