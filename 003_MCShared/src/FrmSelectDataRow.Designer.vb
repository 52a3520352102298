<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelectDataRow
    Inherits MC_Shared.AddBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.data1 = New System.Windows.Forms.DataGridView()
        Me.lblselection = New System.Windows.Forms.Label()
        Me.BaseTopPanel.SuspendLayout()
        CType(Me.data1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BaseTopPanel
        '
        Me.BaseTopPanel.Size = New System.Drawing.Size(508, 55)
        '
        'lbltitle
        '
        Me.lbltitle.BackColor = System.Drawing.Color.DarkSlateBlue
        Me.lbltitle.Size = New System.Drawing.Size(508, 55)
        Me.lbltitle.Text = "رجاء الإختيار من القائمة"
        '
        'BaseBottomPanel
        '
        Me.BaseBottomPanel.Location = New System.Drawing.Point(0, 460)
        Me.BaseBottomPanel.Size = New System.Drawing.Size(508, 41)
        '
        'data1
        '
        Me.data1.AllowUserToAddRows = False
        Me.data1.AllowUserToDeleteRows = False
        Me.data1.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.data1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.data1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.data1.Location = New System.Drawing.Point(0, 98)
        Me.data1.Name = "data1"
        Me.data1.ReadOnly = True
        Me.data1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.data1.Size = New System.Drawing.Size(508, 362)
        Me.data1.TabIndex = 101
        '
        'lblselection
        '
        Me.lblselection.BackColor = System.Drawing.Color.Black
        Me.lblselection.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblselection.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblselection.Location = New System.Drawing.Point(0, 55)
        Me.lblselection.Name = "lblselection"
        Me.lblselection.Size = New System.Drawing.Size(508, 43)
        Me.lblselection.TabIndex = 102
        Me.lblselection.Text = "الإختيار الحالى"
        Me.lblselection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrmSelectDataRow
        '
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(508, 501)
        Me.Controls.Add(Me.data1)
        Me.Controls.Add(Me.lblselection)
        Me.Name = "FrmSelectDataRow"
        Me.Controls.SetChildIndex(Me.BaseBottomPanel, 0)
        Me.Controls.SetChildIndex(Me.BaseTopPanel, 0)
        Me.Controls.SetChildIndex(Me.lblselection, 0)
        Me.Controls.SetChildIndex(Me.data1, 0)
        Me.BaseTopPanel.ResumeLayout(False)
        CType(Me.data1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents data1 As System.Windows.Forms.DataGridView
    Friend WithEvents lblselection As System.Windows.Forms.Label
End Class
