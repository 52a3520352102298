<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmIndustryLocalization
    Inherits MC_Shared.AddBase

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
        Me.Lst = New SoftexEngine.SoftexCTLS2.ListX2
        Me.BtModify = New System.Windows.Forms.Button
        Me.btnreset = New System.Windows.Forms.Button
        Me.txttype = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.BaseTopPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.Size = New System.Drawing.Size(581, 56)
        Me.lbltitle.Text = "ضبط أسماء الخانات داخل نظام الماركت كونترول"
        '
        'BaseTopPanel
        '
        Me.BaseTopPanel.Size = New System.Drawing.Size(581, 56)
        '
        'BaseBottomPanel
        '
        Me.BaseBottomPanel.Location = New System.Drawing.Point(0, 433)
        Me.BaseBottomPanel.Size = New System.Drawing.Size(581, 41)
        '
        'Lst
        '
        Me.Lst.Font = New System.Drawing.Font("Simplified Arabic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Lst.IntegralHeight = False
        Me.Lst.ItemHeight = 28
        Me.Lst.Location = New System.Drawing.Point(8, 86)
        Me.Lst.Name = "Lst"
        Me.Lst.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Lst.Size = New System.Drawing.Size(566, 292)
        Me.Lst.TabIndex = 100
        Me.Lst.Tag = "dontsave"
        '
        'BtModify
        '
        Me.BtModify.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtModify.Location = New System.Drawing.Point(422, 384)
        Me.BtModify.Name = "BtModify"
        Me.BtModify.Size = New System.Drawing.Size(147, 41)
        Me.BtModify.TabIndex = 101
        Me.BtModify.Text = "تعديل"
        Me.BtModify.UseVisualStyleBackColor = True
        '
        'btnreset
        '
        Me.btnreset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnreset.Location = New System.Drawing.Point(211, 384)
        Me.btnreset.Name = "btnreset"
        Me.btnreset.Size = New System.Drawing.Size(205, 41)
        Me.btnreset.TabIndex = 102
        Me.btnreset.Text = "إسترجاع القيمة الأساسية"
        Me.btnreset.UseVisualStyleBackColor = True
        '
        'txttype
        '
        Me.txttype.AllowSelectNone = True
        Me.txttype.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txttype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txttype.FreeEdit = False
        Me.txttype.IsListLoaded = False
        Me.txttype.Location = New System.Drawing.Point(229, 59)
        Me.txttype.Name = "txttype"
        Me.txttype.Size = New System.Drawing.Size(345, 21)
        Me.txttype.TabIndex = 103
        '
        'FrmIndustryLocalization
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(581, 474)
        Me.Controls.Add(Me.txttype)
        Me.Controls.Add(Me.btnreset)
        Me.Controls.Add(Me.BtModify)
        Me.Controls.Add(Me.Lst)
        Me.Name = "FrmIndustryLocalization"
        Me.Controls.SetChildIndex(Me.BaseBottomPanel, 0)
        Me.Controls.SetChildIndex(Me.BaseTopPanel, 0)
        Me.Controls.SetChildIndex(Me.Lst, 0)
        Me.Controls.SetChildIndex(Me.BtModify, 0)
        Me.Controls.SetChildIndex(Me.btnreset, 0)
        Me.Controls.SetChildIndex(Me.txttype, 0)
        Me.BaseTopPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Lst As SoftexEngine.SoftexCTLS2.ListX2
    Friend WithEvents BtModify As System.Windows.Forms.Button
    Friend WithEvents btnreset As System.Windows.Forms.Button
    Friend WithEvents txttype As SoftexEngine.SoftexCTLS2.ComboX2
End Class
