<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDisplayPack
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTitle = New System.Windows.Forms.Label
        Me.btnPack = New System.Windows.Forms.Button
        Me.btnUnit = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.Location = New System.Drawing.Point(12, 9)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblTitle.Size = New System.Drawing.Size(290, 30)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "عرض الكميات بـ"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPack
        '
        Me.btnPack.Location = New System.Drawing.Point(160, 48)
        Me.btnPack.Name = "btnPack"
        Me.btnPack.Size = New System.Drawing.Size(120, 32)
        Me.btnPack.TabIndex = 1
        Me.btnPack.Text = "العبوة"
        '
        'btnUnit
        '
        Me.btnUnit.Location = New System.Drawing.Point(34, 48)
        Me.btnUnit.Name = "btnUnit"
        Me.btnUnit.Size = New System.Drawing.Size(120, 32)
        Me.btnUnit.TabIndex = 2
        Me.btnUnit.Text = "الوحدة"
        '
        'FrmDisplayPack
        '
        Me.ClientSize = New System.Drawing.Size(314, 94)
        Me.Controls.Add(Me.btnUnit)
        Me.Controls.Add(Me.btnPack)
        Me.Controls.Add(Me.lblTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDisplayPack"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnPack As System.Windows.Forms.Button
    Friend WithEvents btnUnit As System.Windows.Forms.Button
End Class
