<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFilterComboItems
    Inherits MC_Shared.AddBase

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
        Me.TxtSearch_Contains = New System.Windows.Forms.TextBox
        Me.LST = New Telerik.WinControls.UI.RadListControl
        Me.BaseTopPanel.SuspendLayout()
        CType(Me.LST, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.Text = "بحث متقدم"
        '
        'BaseBottomPanel
        '
        Me.BaseBottomPanel.Location = New System.Drawing.Point(0, 383)
        Me.BaseBottomPanel.TabIndex = 2
        '
        'TxtSearch_Contains
        '
        Me.TxtSearch_Contains.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSearch_Contains.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSearch_Contains.Location = New System.Drawing.Point(5, 61)
        Me.TxtSearch_Contains.Name = "TxtSearch_Contains"
        Me.TxtSearch_Contains.Size = New System.Drawing.Size(603, 25)
        Me.TxtSearch_Contains.TabIndex = 0
        '
        'LST
        '
        Me.LST.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LST.CaseSensitiveSort = True
        Me.LST.ItemHeight = 18
        Me.LST.Location = New System.Drawing.Point(5, 92)
        Me.LST.Name = "LST"
        Me.LST.Size = New System.Drawing.Size(603, 288)
        Me.LST.TabIndex = 1
        Me.LST.Text = "RadListControl1"
        '
        'FrmFilterComboItems
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(612, 424)
        Me.Controls.Add(Me.LST)
        Me.Controls.Add(Me.TxtSearch_Contains)
        Me.Name = "FrmFilterComboItems"
        Me.Controls.SetChildIndex(Me.BaseTopPanel, 0)
        Me.Controls.SetChildIndex(Me.BaseBottomPanel, 0)
        Me.Controls.SetChildIndex(Me.TxtSearch_Contains, 0)
        Me.Controls.SetChildIndex(Me.LST, 0)
        Me.BaseTopPanel.ResumeLayout(False)
        CType(Me.LST, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TxtSearch_Contains As System.Windows.Forms.TextBox
    Friend WithEvents LST As Telerik.WinControls.UI.RadListControl
End Class
