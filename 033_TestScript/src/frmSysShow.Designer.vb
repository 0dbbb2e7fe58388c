<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSysShow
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
        Me.txtShowText = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'txtShowText
        '
        Me.txtShowText.AcceptsTab = True
        Me.txtShowText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtShowText.AutoWordSelection = True
        Me.txtShowText.Location = New System.Drawing.Point(1, 2)
        Me.txtShowText.Name = "txtShowText"
        Me.txtShowText.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.txtShowText.Size = New System.Drawing.Size(912, 550)
        Me.txtShowText.TabIndex = 0
        Me.txtShowText.Text = ""
        '
        'frmSysShow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(916, 556)
        Me.Controls.Add(Me.txtShowText)
        Me.Name = "frmSysShow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSysShow"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtShowText As System.Windows.Forms.RichTextBox
End Class
