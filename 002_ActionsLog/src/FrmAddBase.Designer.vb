<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAddBase
    Inherits Telerik.WinControls.UI.RadForm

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
        Me.lbltitle = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BtnHolderPanel = New System.Windows.Forms.Panel()
        Me.saveimage = New System.Windows.Forms.PictureBox()
        Me.closeimage = New System.Windows.Forms.PictureBox()
        Me.btnsave = New System.Windows.Forms.Button()
        Me.btnexit = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.BtnHolderPanel.SuspendLayout()
        CType(Me.saveimage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.closeimage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.BackColor = System.Drawing.Color.Transparent
        Me.lbltitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbltitle.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltitle.ForeColor = System.Drawing.Color.Black
        Me.lbltitle.Location = New System.Drawing.Point(0, 0)
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.Size = New System.Drawing.Size(446, 56)
        Me.lbltitle.TabIndex = 19
        Me.lbltitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.Controls.Add(Me.BtnHolderPanel)
        Me.Panel1.Controls.Add(Me.btnsave)
        Me.Panel1.Controls.Add(Me.btnexit)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 311)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(446, 47)
        Me.Panel1.TabIndex = 20
        Me.Panel1.Tag = "dontsave"
        '
        'BtnHolderPanel
        '
        Me.BtnHolderPanel.BackColor = System.Drawing.Color.Transparent
        Me.BtnHolderPanel.Controls.Add(Me.saveimage)
        Me.BtnHolderPanel.Controls.Add(Me.closeimage)
        Me.BtnHolderPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnHolderPanel.Location = New System.Drawing.Point(263, 0)
        Me.BtnHolderPanel.Name = "BtnHolderPanel"
        Me.BtnHolderPanel.Size = New System.Drawing.Size(183, 47)
        Me.BtnHolderPanel.TabIndex = 101
        '
        'saveimage
        '
        Me.saveimage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.saveimage.BackColor = System.Drawing.Color.Transparent
        Me.saveimage.Image = Global.ActionsLog.My.Resources.Resources.btn_ok
        Me.saveimage.Location = New System.Drawing.Point(6, 10)
        Me.saveimage.Name = "saveimage"
        Me.saveimage.Size = New System.Drawing.Size(82, 31)
        Me.saveimage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.saveimage.TabIndex = 102
        Me.saveimage.TabStop = False
        '
        'closeimage
        '
        Me.closeimage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.closeimage.BackColor = System.Drawing.Color.Transparent
        Me.closeimage.Image = Global.ActionsLog.My.Resources.Resources.btn_cancel
        Me.closeimage.Location = New System.Drawing.Point(94, 10)
        Me.closeimage.Name = "closeimage"
        Me.closeimage.Size = New System.Drawing.Size(82, 31)
        Me.closeimage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.closeimage.TabIndex = 101
        Me.closeimage.TabStop = False
        '
        'btnsave
        '
        Me.btnsave.BackColor = System.Drawing.SystemColors.Control
        Me.btnsave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnsave.ForeColor = System.Drawing.Color.White
        Me.btnsave.Location = New System.Drawing.Point(-200, 3)
        Me.btnsave.Name = "btnsave"
        Me.btnsave.Size = New System.Drawing.Size(48, 44)
        Me.btnsave.TabIndex = 99
        Me.btnsave.TabStop = False
        Me.btnsave.UseVisualStyleBackColor = False
        '
        'btnexit
        '
        Me.btnexit.BackColor = System.Drawing.SystemColors.Control
        Me.btnexit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnexit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnexit.ForeColor = System.Drawing.Color.White
        Me.btnexit.Location = New System.Drawing.Point(-200, 3)
        Me.btnexit.Name = "btnexit"
        Me.btnexit.Size = New System.Drawing.Size(48, 44)
        Me.btnexit.TabIndex = 100
        Me.btnexit.TabStop = False
        Me.btnexit.UseVisualStyleBackColor = False
        '
        'FrmAddBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(446, 358)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lbltitle)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBehavior = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FrmAddBase"
        Me.Text = ""
        Me.Panel1.ResumeLayout(False)
        Me.BtnHolderPanel.ResumeLayout(False)
        Me.BtnHolderPanel.PerformLayout()
        CType(Me.saveimage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.closeimage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents lbltitle As System.Windows.Forms.Label
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BtnHolderPanel As System.Windows.Forms.Panel
    Friend WithEvents saveimage As System.Windows.Forms.PictureBox
    Friend WithEvents closeimage As System.Windows.Forms.PictureBox
    Friend WithEvents btnsave As System.Windows.Forms.Button
    Friend WithEvents btnexit As System.Windows.Forms.Button
End Class
