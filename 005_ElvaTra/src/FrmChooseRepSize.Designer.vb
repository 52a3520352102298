<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmChooseRepSize
    Inherits ElvaTra.Addbase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmChooseRepSize))
        Me.chkA4 = New System.Windows.Forms.RadioButton()
        Me.chkA3 = New System.Windows.Forms.RadioButton()
        Me.BaseTopPanel.SuspendLayout()
        CType(Me.err1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.ForeColor = System.Drawing.Color.Black
        Me.lbltitle.Size = New System.Drawing.Size(299, 56)
        Me.lbltitle.Text = "أختار حجم ورقة التقرير"
        '
        'BaseTopPanel
        '
        Me.BaseTopPanel.Size = New System.Drawing.Size(299, 56)
        '
        'BaseBottomPanel
        '
        Me.BaseBottomPanel.Location = New System.Drawing.Point(0, 149)
        Me.BaseBottomPanel.Size = New System.Drawing.Size(299, 41)
        '
        'chkA4
        '
        Me.chkA4.AutoSize = True
        Me.chkA4.Checked = True
        Me.chkA4.ForeColor = System.Drawing.Color.Black
        Me.chkA4.Location = New System.Drawing.Point(82, 76)
        Me.chkA4.Name = "chkA4"
        Me.chkA4.Size = New System.Drawing.Size(134, 17)
        Me.chkA4.TabIndex = 17
        Me.chkA4.TabStop = True
        Me.chkA4.Text = "A4  :  210mm x 297mm"
        Me.chkA4.UseVisualStyleBackColor = True
        '
        'chkA3
        '
        Me.chkA3.AutoSize = True
        Me.chkA3.ForeColor = System.Drawing.Color.Black
        Me.chkA3.Location = New System.Drawing.Point(82, 107)
        Me.chkA3.Name = "chkA3"
        Me.chkA3.Size = New System.Drawing.Size(134, 17)
        Me.chkA3.TabIndex = 18
        Me.chkA3.Text = "A3  :  297mm x 420mm"
        Me.chkA3.UseVisualStyleBackColor = True
        '
        'FrmChooseRepSize
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(299, 190)
        Me.Controls.Add(Me.chkA3)
        Me.Controls.Add(Me.chkA4)
        Me.Name = "FrmChooseRepSize"
        Me.Opacity = 0.9R
        Me.Controls.SetChildIndex(Me.chkA4, 0)
        Me.Controls.SetChildIndex(Me.BaseBottomPanel, 0)
        Me.Controls.SetChildIndex(Me.BaseTopPanel, 0)
        Me.Controls.SetChildIndex(Me.chkA3, 0)
        Me.BaseTopPanel.ResumeLayout(False)
        CType(Me.err1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkA4 As System.Windows.Forms.RadioButton
    Friend WithEvents chkA3 As System.Windows.Forms.RadioButton
End Class
