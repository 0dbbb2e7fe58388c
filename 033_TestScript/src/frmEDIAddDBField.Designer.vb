<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEDIAddDBField
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvListview = New System.Windows.Forms.ListView
        Me.cboForm = New System.Windows.Forms.ListBox
        Me.BtnAdd = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvListview
        '
        Me.lvListview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvListview.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lvListview.FullRowSelect = True
        Me.lvListview.GridLines = True
        Me.lvListview.Location = New System.Drawing.Point(341, 4)
        Me.lvListview.Name = "lvListview"
        Me.lvListview.Size = New System.Drawing.Size(710, 532)
        Me.lvListview.TabIndex = 43
        Me.lvListview.UseCompatibleStateImageBehavior = False
        Me.lvListview.View = System.Windows.Forms.View.Details
        '
        'cboForm
        '
        Me.cboForm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboForm.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cboForm.FormattingEnabled = True
        Me.cboForm.ItemHeight = 16
        Me.cboForm.Location = New System.Drawing.Point(3, 7)
        Me.cboForm.Name = "cboForm"
        Me.cboForm.Size = New System.Drawing.Size(332, 564)
        Me.cboForm.TabIndex = 68
        '
        'BtnAdd
        '
        Me.BtnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAdd.BackColor = System.Drawing.Color.Cyan
        Me.BtnAdd.Location = New System.Drawing.Point(358, 542)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(91, 30)
        Me.BtnAdd.TabIndex = 74
        Me.BtnAdd.Text = "添加字段"
        Me.BtnAdd.UseVisualStyleBackColor = False
        '
        'frmEDIAddDBField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1052, 573)
        Me.Controls.Add(Me.BtnAdd)
        Me.Controls.Add(Me.cboForm)
        Me.Controls.Add(Me.lvListview)
        Me.Name = "frmEDIAddDBField"
        Me.Text = "frmEDIAddDBField"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvListview As System.Windows.Forms.ListView
    Friend WithEvents cboForm As System.Windows.Forms.ListBox
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
End Class
