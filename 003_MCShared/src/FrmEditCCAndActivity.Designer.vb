<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEditCCAndActivity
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtCC = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.txtActivities = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.BaseTopPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.Size = New System.Drawing.Size(407, 56)
        Me.lbltitle.Text = "تعديل توجيه مركز التكلفة والنشاط"
        '
        'BaseTopPanel
        '
        Me.BaseTopPanel.Size = New System.Drawing.Size(407, 56)
        '
        'BaseBottomPanel
        '
        Me.BaseBottomPanel.Location = New System.Drawing.Point(0, 164)
        Me.BaseBottomPanel.Size = New System.Drawing.Size(407, 41)
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(297, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 15)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "مركز التكلفة"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(297, 115)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 15)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "النشاط"
        '
        'txtCC
        '
        Me.txtCC.AllowSelectNone = True
        Me.txtCC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCC.FormattingEnabled = True
        Me.txtCC.FreeEdit = False
        Me.txtCC.IsListLoaded = False
        Me.txtCC.Location = New System.Drawing.Point(10, 81)
        Me.txtCC.Name = "txtCC"
        Me.txtCC.Size = New System.Drawing.Size(387, 21)
        Me.txtCC.TabIndex = 0
        '
        'txtActivities
        '
        Me.txtActivities.AllowSelectNone = True
        Me.txtActivities.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtActivities.FormattingEnabled = True
        Me.txtActivities.FreeEdit = False
        Me.txtActivities.IsListLoaded = False
        Me.txtActivities.Location = New System.Drawing.Point(10, 130)
        Me.txtActivities.Name = "txtActivities"
        Me.txtActivities.Size = New System.Drawing.Size(387, 21)
        Me.txtActivities.TabIndex = 1
        '
        'FrmEditCCAndActivity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(407, 205)
        Me.Controls.Add(Me.txtActivities)
        Me.Controls.Add(Me.txtCC)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Name = "FrmEditCCAndActivity"
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.txtCC, 0)
        Me.Controls.SetChildIndex(Me.BaseBottomPanel, 0)
        Me.Controls.SetChildIndex(Me.BaseTopPanel, 0)
        Me.Controls.SetChildIndex(Me.txtActivities, 0)
        Me.BaseTopPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCC As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents txtActivities As SoftexEngine.SoftexCTLS2.ComboX2
End Class
