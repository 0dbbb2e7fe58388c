<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrvSetAllUser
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

    'Windows 窗体设计器所必需的
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtnAllUserN = New System.Windows.Forms.Button
        Me.BtnAllUserY = New System.Windows.Forms.Button
        Me.txtPrvBtnBitIdx = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtPrvBtnValIdx = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'BtnAllUserN
        '
        Me.BtnAllUserN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAllUserN.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnAllUserN.Location = New System.Drawing.Point(69, 208)
        Me.BtnAllUserN.Name = "BtnAllUserN"
        Me.BtnAllUserN.Size = New System.Drawing.Size(190, 30)
        Me.BtnAllUserN.TabIndex = 136
        Me.BtnAllUserN.Text = "设置所有用户无权"
        Me.BtnAllUserN.UseVisualStyleBackColor = False
        '
        'BtnAllUserY
        '
        Me.BtnAllUserY.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAllUserY.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnAllUserY.Location = New System.Drawing.Point(70, 141)
        Me.BtnAllUserY.Name = "BtnAllUserY"
        Me.BtnAllUserY.Size = New System.Drawing.Size(190, 30)
        Me.BtnAllUserY.TabIndex = 135
        Me.BtnAllUserY.Text = "设置所有用户有权"
        Me.BtnAllUserY.UseVisualStyleBackColor = False
        '
        'txtPrvBtnBitIdx
        '
        Me.txtPrvBtnBitIdx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrvBtnBitIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPrvBtnBitIdx.Location = New System.Drawing.Point(159, 67)
        Me.txtPrvBtnBitIdx.Name = "txtPrvBtnBitIdx"
        Me.txtPrvBtnBitIdx.Size = New System.Drawing.Size(101, 26)
        Me.txtPrvBtnBitIdx.TabIndex = 133
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.Location = New System.Drawing.Point(67, 39)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 16)
        Me.Label8.TabIndex = 132
        Me.Label8.Text = "PrvValIdx"
        '
        'txtPrvBtnValIdx
        '
        Me.txtPrvBtnValIdx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrvBtnValIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPrvBtnValIdx.Location = New System.Drawing.Point(159, 35)
        Me.txtPrvBtnValIdx.Name = "txtPrvBtnValIdx"
        Me.txtPrvBtnValIdx.Size = New System.Drawing.Size(101, 26)
        Me.txtPrvBtnValIdx.TabIndex = 131
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.Location = New System.Drawing.Point(66, 70)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(89, 16)
        Me.Label15.TabIndex = 134
        Me.Label15.Text = "PrvBitIdx"
        '
        'frmPrvSetAllUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(333, 299)
        Me.Controls.Add(Me.BtnAllUserN)
        Me.Controls.Add(Me.BtnAllUserY)
        Me.Controls.Add(Me.txtPrvBtnBitIdx)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtPrvBtnValIdx)
        Me.Controls.Add(Me.Label15)
        Me.Name = "frmPrvSetAllUser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置所有用户权限"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnAllUserN As System.Windows.Forms.Button
    Friend WithEvents BtnAllUserY As System.Windows.Forms.Button
    Friend WithEvents txtPrvBtnBitIdx As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtPrvBtnValIdx As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
End Class
