<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSysTools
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtnMakeConst = New System.Windows.Forms.Button()
        Me.BtnUpdateBtn = New System.Windows.Forms.Button()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.BtnUrlEncode = New System.Windows.Forms.Button()
        Me.BtnURLDeCode = New System.Windows.Forms.Button()
        Me.BtnDeCryPwd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BtnMakeConst
        '
        Me.BtnMakeConst.Location = New System.Drawing.Point(43, 31)
        Me.BtnMakeConst.Name = "BtnMakeConst"
        Me.BtnMakeConst.Size = New System.Drawing.Size(124, 36)
        Me.BtnMakeConst.TabIndex = 0
        Me.BtnMakeConst.Text = "检查常量类型"
        Me.BtnMakeConst.UseVisualStyleBackColor = True
        '
        'BtnUpdateBtn
        '
        Me.BtnUpdateBtn.Location = New System.Drawing.Point(43, 103)
        Me.BtnUpdateBtn.Name = "BtnUpdateBtn"
        Me.BtnUpdateBtn.Size = New System.Drawing.Size(135, 36)
        Me.BtnUpdateBtn.TabIndex = 1
        Me.BtnUpdateBtn.Text = "动态按钮代码升级"
        Me.BtnUpdateBtn.UseVisualStyleBackColor = True
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(12, 253)
        Me.txtFrom.Multiline = True
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(475, 100)
        Me.txtFrom.TabIndex = 2
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(12, 398)
        Me.txtTo.Multiline = True
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(475, 100)
        Me.txtTo.TabIndex = 3
        '
        'BtnUrlEncode
        '
        Me.BtnUrlEncode.Location = New System.Drawing.Point(43, 367)
        Me.BtnUrlEncode.Name = "BtnUrlEncode"
        Me.BtnUrlEncode.Size = New System.Drawing.Size(98, 25)
        Me.BtnUrlEncode.TabIndex = 4
        Me.BtnUrlEncode.Text = "URLEnCode"
        Me.BtnUrlEncode.UseVisualStyleBackColor = True
        '
        'BtnURLDeCode
        '
        Me.BtnURLDeCode.Location = New System.Drawing.Point(178, 367)
        Me.BtnURLDeCode.Name = "BtnURLDeCode"
        Me.BtnURLDeCode.Size = New System.Drawing.Size(98, 25)
        Me.BtnURLDeCode.TabIndex = 5
        Me.BtnURLDeCode.Text = "URLDeCode"
        Me.BtnURLDeCode.UseVisualStyleBackColor = True
        '
        'BtnDeCryPwd
        '
        Me.BtnDeCryPwd.Location = New System.Drawing.Point(332, 367)
        Me.BtnDeCryPwd.Name = "BtnDeCryPwd"
        Me.BtnDeCryPwd.Size = New System.Drawing.Size(98, 25)
        Me.BtnDeCryPwd.TabIndex = 6
        Me.BtnDeCryPwd.Text = "密码解密"
        Me.BtnDeCryPwd.UseVisualStyleBackColor = True
        '
        'frmSysTools
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(846, 510)
        Me.Controls.Add(Me.BtnDeCryPwd)
        Me.Controls.Add(Me.BtnURLDeCode)
        Me.Controls.Add(Me.BtnUrlEncode)
        Me.Controls.Add(Me.txtTo)
        Me.Controls.Add(Me.txtFrom)
        Me.Controls.Add(Me.BtnUpdateBtn)
        Me.Controls.Add(Me.BtnMakeConst)
        Me.Name = "frmSysTools"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSysTools"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnMakeConst As System.Windows.Forms.Button
    Friend WithEvents BtnUpdateBtn As System.Windows.Forms.Button
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents BtnUrlEncode As System.Windows.Forms.Button
    Friend WithEvents BtnURLDeCode As System.Windows.Forms.Button
    Friend WithEvents BtnDeCryPwd As System.Windows.Forms.Button
End Class
