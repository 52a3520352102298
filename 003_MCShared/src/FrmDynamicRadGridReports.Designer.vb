<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDynamicRadGridReports
    Inherits MC_Shared.BlankDocBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GRD = New Telerik.WinControls.UI.RadGridView
        Me.TopPanel_BaseClass.SuspendLayout()
        CType(Me.GRD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GRD.MasterTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GRD
        '
        Me.GRD.BackColor = System.Drawing.Color.SteelBlue
        Me.GRD.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.GRD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GRD.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.GRD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GRD.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.GRD.Location = New System.Drawing.Point(0, 50)
        '
        '
        '
        Me.GRD.MasterTemplate.AllowAddNewRow = False
        Me.GRD.MasterTemplate.AllowDeleteRow = False
        Me.GRD.MasterTemplate.AutoGenerateColumns = False
        Me.GRD.MasterTemplate.EnableAlternatingRowColor = True
        Me.GRD.MasterTemplate.EnableFiltering = True
        Me.GRD.Name = "GRD"
        Me.GRD.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.GRD.Size = New System.Drawing.Size(726, 338)
        Me.GRD.TabIndex = 59
        Me.GRD.Text = "RadGridView1"
        '
        'FrmDynamicRadGridReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(726, 388)
        Me.Controls.Add(Me.GRD)
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Name = "FrmDynamicRadGridReports"
        Me.Controls.SetChildIndex(Me.TopPanel_BaseClass, 0)
        Me.Controls.SetChildIndex(Me.GRD, 0)
        Me.TopPanel_BaseClass.ResumeLayout(False)
        CType(Me.GRD.MasterTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GRD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents GRD As Telerik.WinControls.UI.RadGridView


End Class
