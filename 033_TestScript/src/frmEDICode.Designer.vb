<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEDICode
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEDICode))
        Me.BtnCompile = New System.Windows.Forms.Button()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.txtServerBody = New System.Windows.Forms.RichTextBox()
        Me.BtnVBSingle = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.BtnEDIObjectBef = New System.Windows.Forms.Button()
        Me.ssTab = New System.Windows.Forms.TabControl()
        Me.txtError = New System.Windows.Forms.RichTextBox()
        Me.BtnSave = New System.Windows.Forms.Button()
        Me.TabPage4.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.ssTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnCompile
        '
        Me.BtnCompile.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnCompile.Location = New System.Drawing.Point(179, 12)
        Me.BtnCompile.Name = "BtnCompile"
        Me.BtnCompile.Size = New System.Drawing.Size(152, 30)
        Me.BtnCompile.TabIndex = 53
        Me.BtnCompile.Text = "编译代码"
        Me.BtnCompile.UseVisualStyleBackColor = False
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.RichTextBox1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(950, 323)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "使用帮助"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.Location = New System.Drawing.Point(6, 6)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(964, 321)
        Me.RichTextBox1.TabIndex = 52
        Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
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
        Me.txtServerBody.Size = New System.Drawing.Size(946, 283)
        Me.txtServerBody.TabIndex = 45
        Me.txtServerBody.TabStop = False
        Me.txtServerBody.Text = resources.GetString("txtServerBody.Text")
        '
        'BtnVBSingle
        '
        Me.BtnVBSingle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnVBSingle.BackColor = System.Drawing.Color.Cyan
        Me.BtnVBSingle.Location = New System.Drawing.Point(6, 293)
        Me.BtnVBSingle.Name = "BtnVBSingle"
        Me.BtnVBSingle.Size = New System.Drawing.Size(147, 30)
        Me.BtnVBSingle.TabIndex = 55
        Me.BtnVBSingle.Text = "例: EDI字段转换"
        Me.BtnVBSingle.UseVisualStyleBackColor = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.BtnEDIObjectBef)
        Me.TabPage2.Controls.Add(Me.BtnVBSingle)
        Me.TabPage2.Controls.Add(Me.txtServerBody)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(950, 323)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "服务端代码"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'BtnEDIObjectBef
        '
        Me.BtnEDIObjectBef.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnEDIObjectBef.BackColor = System.Drawing.Color.Cyan
        Me.BtnEDIObjectBef.Location = New System.Drawing.Point(165, 293)
        Me.BtnEDIObjectBef.Name = "BtnEDIObjectBef"
        Me.BtnEDIObjectBef.Size = New System.Drawing.Size(147, 30)
        Me.BtnEDIObjectBef.TabIndex = 56
        Me.BtnEDIObjectBef.Text = "例: EDI字段保存时"
        Me.BtnEDIObjectBef.UseVisualStyleBackColor = False
        '
        'ssTab
        '
        Me.ssTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ssTab.Controls.Add(Me.TabPage2)
        Me.ssTab.Controls.Add(Me.TabPage4)
        Me.ssTab.Location = New System.Drawing.Point(10, 24)
        Me.ssTab.Name = "ssTab"
        Me.ssTab.SelectedIndex = 0
        Me.ssTab.Size = New System.Drawing.Size(958, 349)
        Me.ssTab.TabIndex = 62
        '
        'txtError
        '
        Me.txtError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtError.Location = New System.Drawing.Point(10, 379)
        Me.txtError.Name = "txtError"
        Me.txtError.Size = New System.Drawing.Size(958, 115)
        Me.txtError.TabIndex = 59
        Me.txtError.Text = ""
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnSave.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnSave.Location = New System.Drawing.Point(783, 12)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(183, 30)
        Me.BtnSave.TabIndex = 63
        Me.BtnSave.Text = "保存代码并关闭"
        Me.BtnSave.UseVisualStyleBackColor = False
        '
        'frmEDICode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(980, 497)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.BtnCompile)
        Me.Controls.Add(Me.ssTab)
        Me.Controls.Add(Me.txtError)
        Me.Name = "frmEDICode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SysEDICode"
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ssTab.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnCompile As System.Windows.Forms.Button
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents txtServerBody As System.Windows.Forms.RichTextBox
    Friend WithEvents BtnVBSingle As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ssTab As System.Windows.Forms.TabControl
    Friend WithEvents txtError As System.Windows.Forms.RichTextBox
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnEDIObjectBef As System.Windows.Forms.Button

End Class
