<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditGridScript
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditGridScript))
        Me.BtnCompile = New System.Windows.Forms.Button
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.txtServerBody = New System.Windows.Forms.RichTextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.BtnVBSingle = New System.Windows.Forms.Button
        Me.ssTab = New System.Windows.Forms.TabControl
        Me.BtnRunning = New System.Windows.Forms.Button
        Me.txtError = New System.Windows.Forms.RichTextBox
        Me.BtnSave = New System.Windows.Forms.Button
        Me.TabPage4.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.ssTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnCompile
        '
        Me.BtnCompile.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnCompile.Location = New System.Drawing.Point(367, 8)
        Me.BtnCompile.Name = "BtnCompile"
        Me.BtnCompile.Size = New System.Drawing.Size(152, 30)
        Me.BtnCompile.TabIndex = 53
        Me.BtnCompile.Text = "编译代码"
        Me.BtnCompile.UseVisualStyleBackColor = False
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.Location = New System.Drawing.Point(6, 6)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(941, 377)
        Me.RichTextBox1.TabIndex = 52
        Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.RichTextBox1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(947, 389)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "使用帮助"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'txtServerBody
        '
        Me.txtServerBody.AcceptsTab = True
        Me.txtServerBody.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServerBody.AutoWordSelection = True
        Me.txtServerBody.Location = New System.Drawing.Point(6, 6)
        Me.txtServerBody.Name = "txtServerBody"
        Me.txtServerBody.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.txtServerBody.Size = New System.Drawing.Size(943, 343)
        Me.txtServerBody.TabIndex = 45
        Me.txtServerBody.TabStop = False
        Me.txtServerBody.Text = resources.GetString("txtServerBody.Text")
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.BtnVBSingle)
        Me.TabPage2.Controls.Add(Me.txtServerBody)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(947, 389)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "服务端代码"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'BtnVBSingle
        '
        Me.BtnVBSingle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnVBSingle.BackColor = System.Drawing.Color.Cyan
        Me.BtnVBSingle.Location = New System.Drawing.Point(6, 354)
        Me.BtnVBSingle.Name = "BtnVBSingle"
        Me.BtnVBSingle.Size = New System.Drawing.Size(91, 30)
        Me.BtnVBSingle.TabIndex = 55
        Me.BtnVBSingle.Text = "例: ID判断"
        Me.BtnVBSingle.UseVisualStyleBackColor = False
        '
        'ssTab
        '
        Me.ssTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ssTab.Controls.Add(Me.TabPage2)
        Me.ssTab.Controls.Add(Me.TabPage4)
        Me.ssTab.Location = New System.Drawing.Point(2, 20)
        Me.ssTab.Name = "ssTab"
        Me.ssTab.SelectedIndex = 0
        Me.ssTab.Size = New System.Drawing.Size(955, 415)
        Me.ssTab.TabIndex = 62
        '
        'BtnRunning
        '
        Me.BtnRunning.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnRunning.Location = New System.Drawing.Point(557, 8)
        Me.BtnRunning.Name = "BtnRunning"
        Me.BtnRunning.Size = New System.Drawing.Size(152, 30)
        Me.BtnRunning.TabIndex = 58
        Me.BtnRunning.Text = "执行代码"
        Me.BtnRunning.UseVisualStyleBackColor = False
        Me.BtnRunning.Visible = False
        '
        'txtError
        '
        Me.txtError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtError.Location = New System.Drawing.Point(3, 441)
        Me.txtError.Name = "txtError"
        Me.txtError.Size = New System.Drawing.Size(955, 101)
        Me.txtError.TabIndex = 59
        Me.txtError.Text = ""
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnSave.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnSave.Location = New System.Drawing.Point(797, 8)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(151, 30)
        Me.BtnSave.TabIndex = 63
        Me.BtnSave.Text = "保存代码"
        Me.BtnSave.UseVisualStyleBackColor = False
        '
        'frmEditGridScript
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(959, 545)
        Me.Controls.Add(Me.BtnCompile)
        Me.Controls.Add(Me.BtnRunning)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.ssTab)
        Me.Controls.Add(Me.txtError)
        Me.Name = "frmEditGridScript"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EditGrid 锁定行动态代码"
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ssTab.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnCompile As System.Windows.Forms.Button
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents txtServerBody As System.Windows.Forms.RichTextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents BtnVBSingle As System.Windows.Forms.Button
    Friend WithEvents ssTab As System.Windows.Forms.TabControl
    Friend WithEvents BtnRunning As System.Windows.Forms.Button
    Friend WithEvents txtError As System.Windows.Forms.RichTextBox
    Friend WithEvents BtnSave As System.Windows.Forms.Button

End Class
