<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFormListStdBtn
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
        Me.lstBtn = New System.Windows.Forms.CheckedListBox
        Me.左列表数据库 = New System.Windows.Forms.Label
        Me.BtnSave = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtTempletIndex = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lstBtn
        '
        Me.lstBtn.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lstBtn.FormattingEnabled = True
        Me.lstBtn.Items.AddRange(New Object() {"AAAAA", "BBBBB", "CCCC", "DDDD"})
        Me.lstBtn.Location = New System.Drawing.Point(12, 34)
        Me.lstBtn.Name = "lstBtn"
        Me.lstBtn.Size = New System.Drawing.Size(206, 214)
        Me.lstBtn.TabIndex = 0
        '
        '左列表数据库
        '
        Me.左列表数据库.AutoSize = True
        Me.左列表数据库.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.左列表数据库.ForeColor = System.Drawing.Color.Blue
        Me.左列表数据库.Location = New System.Drawing.Point(9, 11)
        Me.左列表数据库.Name = "左列表数据库"
        Me.左列表数据库.Size = New System.Drawing.Size(144, 16)
        Me.左列表数据库.TabIndex = 47
        Me.左列表数据库.Text = "要显示的标准按钮"
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.BackColor = System.Drawing.Color.Cyan
        Me.BtnSave.Location = New System.Drawing.Point(62, 297)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(91, 30)
        Me.BtnSave.TabIndex = 74
        Me.BtnSave.Text = "保存"
        Me.BtnSave.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(12, 258)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(121, 16)
        Me.Label2.TabIndex = 76
        Me.Label2.Text = "打印模板Index"
        '
        'txtTempletIndex
        '
        Me.txtTempletIndex.Location = New System.Drawing.Point(135, 256)
        Me.txtTempletIndex.Name = "txtTempletIndex"
        Me.txtTempletIndex.Size = New System.Drawing.Size(80, 21)
        Me.txtTempletIndex.TabIndex = 75
        '
        'frmFormListStdBtn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(227, 331)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtTempletIndex)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.左列表数据库)
        Me.Controls.Add(Me.lstBtn)
        Me.Name = "frmFormListStdBtn"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstBtn As System.Windows.Forms.CheckedListBox
    Friend WithEvents 左列表数据库 As System.Windows.Forms.Label
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTempletIndex As System.Windows.Forms.TextBox
End Class
