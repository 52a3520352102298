<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDynamicRadGrid
    Inherits MC_Shared.BlankDocBase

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Data1 = New Telerik.WinControls.UI.RadGridView()
        Me.btnPrintReport = New Telerik.WinControls.UI.RadButton()
        Me.chkAdvancesSearch = New System.Windows.Forms.CheckBox()
        Me.PnlTools = New System.Windows.Forms.Panel()
        Me.PnlBtnReportPrint = New System.Windows.Forms.Panel()
        Me.TopPanel_BaseClass.SuspendLayout()
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnPrintReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlTools.SuspendLayout()
        Me.PnlBtnReportPrint.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopPanel_BaseClass
        '
        Me.TopPanel_BaseClass.Size = New System.Drawing.Size(856, 56)
        '
        'lbltitle
        '
        Me.lbltitle.Size = New System.Drawing.Size(529, 56)
        '
        'Data1
        '
        Me.Data1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Data1.Location = New System.Drawing.Point(0, 84)
        Me.Data1.Name = "Data1"
        Me.Data1.Size = New System.Drawing.Size(856, 313)
        Me.Data1.TabIndex = 4
        Me.Data1.Text = "RadGridView1"
        '
        'btnPrintReport
        '
        Me.btnPrintReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPrintReport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrintReport.ForeColor = System.Drawing.Color.Black
        Me.btnPrintReport.Location = New System.Drawing.Point(5, 2)
        Me.btnPrintReport.Name = "btnPrintReport"
        Me.btnPrintReport.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnPrintReport.RootElement.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.btnPrintReport.Size = New System.Drawing.Size(126, 25)
        Me.btnPrintReport.TabIndex = 0
        Me.btnPrintReport.Tag = ""
        Me.btnPrintReport.Text = "طباعة التقرير"
        '
        'chkAdvancesSearch
        '
        Me.chkAdvancesSearch.AutoSize = True
        Me.chkAdvancesSearch.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkAdvancesSearch.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAdvancesSearch.ForeColor = System.Drawing.Color.White
        Me.chkAdvancesSearch.Location = New System.Drawing.Point(136, 0)
        Me.chkAdvancesSearch.Name = "chkAdvancesSearch"
        Me.chkAdvancesSearch.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.chkAdvancesSearch.Size = New System.Drawing.Size(74, 28)
        Me.chkAdvancesSearch.TabIndex = 0
        Me.chkAdvancesSearch.Tag = ""
        Me.chkAdvancesSearch.Text = "بحث متقدم "
        Me.chkAdvancesSearch.UseVisualStyleBackColor = True
        '
        'PnlTools
        '
        Me.PnlTools.Controls.Add(Me.chkAdvancesSearch)
        Me.PnlTools.Controls.Add(Me.PnlBtnReportPrint)
        Me.PnlTools.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTools.Location = New System.Drawing.Point(0, 56)
        Me.PnlTools.Name = "PnlTools"
        Me.PnlTools.Size = New System.Drawing.Size(856, 28)
        Me.PnlTools.TabIndex = 7
        Me.PnlTools.Tag = "mirror"
        '
        'PnlBtnReportPrint
        '
        Me.PnlBtnReportPrint.Controls.Add(Me.btnPrintReport)
        Me.PnlBtnReportPrint.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlBtnReportPrint.Location = New System.Drawing.Point(0, 0)
        Me.PnlBtnReportPrint.Name = "PnlBtnReportPrint"
        Me.PnlBtnReportPrint.Padding = New System.Windows.Forms.Padding(5, 2, 5, 1)
        Me.PnlBtnReportPrint.Size = New System.Drawing.Size(136, 28)
        Me.PnlBtnReportPrint.TabIndex = 1
        '
        'FrmDynamicRadGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(856, 397)
        Me.Controls.Add(Me.Data1)
        Me.Controls.Add(Me.PnlTools)
        Me.Name = "FrmDynamicRadGrid"
        Me.Controls.SetChildIndex(Me.TopPanel_BaseClass, 0)
        Me.Controls.SetChildIndex(Me.PnlTools, 0)
        Me.Controls.SetChildIndex(Me.Data1, 0)
        Me.TopPanel_BaseClass.ResumeLayout(False)
        Me.TopPanel_BaseClass.PerformLayout()
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPrintReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlTools.ResumeLayout(False)
        Me.PnlTools.PerformLayout()
        Me.PnlBtnReportPrint.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Data1 As Telerik.WinControls.UI.RadGridView
    Friend WithEvents btnPrintReport As Telerik.WinControls.UI.RadButton
    Friend WithEvents chkAdvancesSearch As System.Windows.Forms.CheckBox
    Friend WithEvents PnlTools As System.Windows.Forms.Panel
    Friend WithEvents PnlBtnReportPrint As System.Windows.Forms.Panel

End Class
