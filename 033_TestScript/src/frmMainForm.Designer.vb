<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainForm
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("FormListBtn 设置")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ajax按钮设置 （独立Ajax服务器端功能）")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("FormListBtn比较")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Excel导入设置")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("MonthGrp设置")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("菜单权限")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("树形权限")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("按钮权限")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("权限设置", New System.Windows.Forms.TreeNode() {TreeNode6, TreeNode7, TreeNode8})
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("工具")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Excel导入设置（旧版）")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Setting", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4, TreeNode5, TreeNode9, TreeNode10, TreeNode11})
        Me.txtConn = New System.Windows.Forms.TextBox
        Me.BtnConn = New System.Windows.Forms.Button
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'txtConn
        '
        Me.txtConn.Location = New System.Drawing.Point(12, 12)
        Me.txtConn.Name = "txtConn"
        Me.txtConn.Size = New System.Drawing.Size(648, 21)
        Me.txtConn.TabIndex = 0
        '
        'BtnConn
        '
        Me.BtnConn.Location = New System.Drawing.Point(666, 10)
        Me.BtnConn.Name = "BtnConn"
        Me.BtnConn.Size = New System.Drawing.Size(76, 27)
        Me.BtnConn.TabIndex = 1
        Me.BtnConn.Text = "Connect"
        Me.BtnConn.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TreeView1.Location = New System.Drawing.Point(12, 39)
        Me.TreeView1.Name = "TreeView1"
        TreeNode1.Name = "AjaxBtn"
        TreeNode1.Text = "FormListBtn 设置"
        TreeNode2.Name = "AjaxIndex"
        TreeNode2.Text = "Ajax按钮设置 （独立Ajax服务器端功能）"
        TreeNode3.Name = "AjaxBtnCompare"
        TreeNode3.Text = "FormListBtn比较"
        TreeNode4.Name = "EDIImport"
        TreeNode4.Text = "Excel导入设置"
        TreeNode5.Name = "MonthGrp"
        TreeNode5.Text = "MonthGrp设置"
        TreeNode6.Name = "PrvMenu"
        TreeNode6.Text = "菜单权限"
        TreeNode7.Name = "PrvTree"
        TreeNode7.Text = "树形权限"
        TreeNode8.Name = "PrvBtn"
        TreeNode8.Text = "按钮权限"
        TreeNode9.Name = "节点0"
        TreeNode9.Text = "权限设置"
        TreeNode10.Name = "tools"
        TreeNode10.Text = "工具"
        TreeNode11.Name = "EDIImportOld"
        TreeNode11.Text = "Excel导入设置（旧版）"
        TreeNode12.Checked = True
        TreeNode12.Name = "节点0"
        TreeNode12.Text = "Setting"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode12})
        Me.TreeView1.Size = New System.Drawing.Size(740, 529)
        Me.TreeView1.TabIndex = 87
        '
        'frmMainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(767, 580)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.BtnConn)
        Me.Controls.Add(Me.txtConn)
        Me.Name = "frmMainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMainForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtConn As System.Windows.Forms.TextBox
    Friend WithEvents BtnConn As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
End Class
