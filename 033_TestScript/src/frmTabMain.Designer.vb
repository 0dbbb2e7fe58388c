<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTabMain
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
        Me.BtnCopyTab = New System.Windows.Forms.Button
        Me.BtnDelTab = New System.Windows.Forms.Button
        Me.BtnDelFrame = New System.Windows.Forms.Button
        Me.BtnEditFrame = New System.Windows.Forms.Button
        Me.BtnNewFrame = New System.Windows.Forms.Button
        Me.lvListview = New System.Windows.Forms.ListView
        Me.ListViewField = New System.Windows.Forms.ListView
        Me.BtnEditTab = New System.Windows.Forms.Button
        Me.BtnNewTab = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'BtnCopyTab
        '
        Me.BtnCopyTab.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnCopyTab.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnCopyTab.Location = New System.Drawing.Point(410, 544)
        Me.BtnCopyTab.Name = "BtnCopyTab"
        Me.BtnCopyTab.Size = New System.Drawing.Size(85, 30)
        Me.BtnCopyTab.TabIndex = 58
        Me.BtnCopyTab.Text = "拷贝"
        Me.BtnCopyTab.UseVisualStyleBackColor = False
        '
        'BtnDelTab
        '
        Me.BtnDelTab.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelTab.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnDelTab.Location = New System.Drawing.Point(893, 544)
        Me.BtnDelTab.Name = "BtnDelTab"
        Me.BtnDelTab.Size = New System.Drawing.Size(77, 30)
        Me.BtnDelTab.TabIndex = 57
        Me.BtnDelTab.Text = "删除"
        Me.BtnDelTab.UseVisualStyleBackColor = False
        '
        'BtnDelFrame
        '
        Me.BtnDelFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelFrame.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnDelFrame.Location = New System.Drawing.Point(297, 544)
        Me.BtnDelFrame.Name = "BtnDelFrame"
        Me.BtnDelFrame.Size = New System.Drawing.Size(77, 30)
        Me.BtnDelFrame.TabIndex = 56
        Me.BtnDelFrame.Text = "删除"
        Me.BtnDelFrame.UseVisualStyleBackColor = False
        '
        'BtnEditFrame
        '
        Me.BtnEditFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnEditFrame.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnEditFrame.Location = New System.Drawing.Point(203, 544)
        Me.BtnEditFrame.Name = "BtnEditFrame"
        Me.BtnEditFrame.Size = New System.Drawing.Size(77, 30)
        Me.BtnEditFrame.TabIndex = 55
        Me.BtnEditFrame.Text = "修改"
        Me.BtnEditFrame.UseVisualStyleBackColor = False
        '
        'BtnNewFrame
        '
        Me.BtnNewFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnNewFrame.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnNewFrame.Location = New System.Drawing.Point(3, 544)
        Me.BtnNewFrame.Name = "BtnNewFrame"
        Me.BtnNewFrame.Size = New System.Drawing.Size(77, 30)
        Me.BtnNewFrame.TabIndex = 54
        Me.BtnNewFrame.Text = "新增"
        Me.BtnNewFrame.UseVisualStyleBackColor = False
        '
        'lvListview
        '
        Me.lvListview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvListview.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lvListview.FullRowSelect = True
        Me.lvListview.GridLines = True
        Me.lvListview.Location = New System.Drawing.Point(3, 5)
        Me.lvListview.Name = "lvListview"
        Me.lvListview.Size = New System.Drawing.Size(371, 533)
        Me.lvListview.TabIndex = 53
        Me.lvListview.UseCompatibleStateImageBehavior = False
        Me.lvListview.View = System.Windows.Forms.View.Details
        '
        'ListViewField
        '
        Me.ListViewField.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewField.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListViewField.FullRowSelect = True
        Me.ListViewField.GridLines = True
        Me.ListViewField.Location = New System.Drawing.Point(380, 5)
        Me.ListViewField.Name = "ListViewField"
        Me.ListViewField.Size = New System.Drawing.Size(596, 533)
        Me.ListViewField.TabIndex = 61
        Me.ListViewField.UseCompatibleStateImageBehavior = False
        Me.ListViewField.View = System.Windows.Forms.View.Details
        '
        'BtnEditTab
        '
        Me.BtnEditTab.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnEditTab.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnEditTab.Location = New System.Drawing.Point(795, 544)
        Me.BtnEditTab.Name = "BtnEditTab"
        Me.BtnEditTab.Size = New System.Drawing.Size(77, 30)
        Me.BtnEditTab.TabIndex = 63
        Me.BtnEditTab.Text = "修改"
        Me.BtnEditTab.UseVisualStyleBackColor = False
        '
        'BtnNewTab
        '
        Me.BtnNewTab.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnNewTab.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnNewTab.Location = New System.Drawing.Point(695, 544)
        Me.BtnNewTab.Name = "BtnNewTab"
        Me.BtnNewTab.Size = New System.Drawing.Size(77, 30)
        Me.BtnNewTab.TabIndex = 62
        Me.BtnNewTab.Text = "新增"
        Me.BtnNewTab.UseVisualStyleBackColor = False
        '
        'frmTabMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(979, 579)
        Me.Controls.Add(Me.BtnEditTab)
        Me.Controls.Add(Me.BtnNewTab)
        Me.Controls.Add(Me.ListViewField)
        Me.Controls.Add(Me.BtnCopyTab)
        Me.Controls.Add(Me.BtnDelTab)
        Me.Controls.Add(Me.BtnDelFrame)
        Me.Controls.Add(Me.BtnEditFrame)
        Me.Controls.Add(Me.BtnNewFrame)
        Me.Controls.Add(Me.lvListview)
        Me.Name = "frmTabMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmTabMain"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnCopyTab As System.Windows.Forms.Button
    Friend WithEvents BtnDelTab As System.Windows.Forms.Button
    Friend WithEvents BtnDelFrame As System.Windows.Forms.Button
    Friend WithEvents BtnEditFrame As System.Windows.Forms.Button
    Friend WithEvents BtnNewFrame As System.Windows.Forms.Button
    Friend WithEvents lvListview As System.Windows.Forms.ListView
    Friend WithEvents ListViewField As System.Windows.Forms.ListView
    Friend WithEvents BtnEditTab As System.Windows.Forms.Button
    Friend WithEvents BtnNewTab As System.Windows.Forms.Button
End Class
