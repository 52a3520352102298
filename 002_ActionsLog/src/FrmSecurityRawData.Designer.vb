<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSecurityRawData
    Inherits FrmAddBase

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
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltitle.Size = New System.Drawing.Size(748, 56)
        Me.lbltitle.Text = "View Raw Data"
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(0, 451)
        Me.Panel1.Size = New System.Drawing.Size(748, 47)
        '
        'Data1
        '
        Me.Data1.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Data1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Data1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Data1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Data1.ForeColor = System.Drawing.Color.White
        Me.Data1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Data1.Location = New System.Drawing.Point(0, 56)
        Me.Data1.MasterTemplate.AllowAddNewRow = False
        Me.Data1.MasterTemplate.AllowDragToGroup = False
        Me.Data1.Name = "Data1"
        Me.Data1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.Data1.ReadOnly = True
        Me.Data1.RootElement.ForeColor = System.Drawing.Color.White
        Me.Data1.RootElement.Padding = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.Data1.ShowGroupPanel = False
        Me.Data1.Size = New System.Drawing.Size(748, 395)
        Me.Data1.TabIndex = 22
        Me.Data1.Text = "RadGridView1"
        '
        'FrmSecurityRawData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(748, 498)
        Me.Controls.Add(Me.Data1)
        Me.Name = "FrmSecurityRawData"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Controls.SetChildIndex(Me.lbltitle, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.Data1, 0)
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Data1 As Telerik.WinControls.UI.RadGridView
End Class
