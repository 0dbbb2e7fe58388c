<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEDIImportMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEDIImportMain))
        Me.lvListview = New System.Windows.Forms.ListView
        Me.BtnDelField = New System.Windows.Forms.Button
        Me.BtnScript = New System.Windows.Forms.Button
        Me.BtnSave = New System.Windows.Forms.Button
        Me.BtnAddField = New System.Windows.Forms.Button
        Me.BtnScripOver = New System.Windows.Forms.Button
        Me.BtnMakeSQL = New System.Windows.Forms.Button
        Me.ssTab = New System.Windows.Forms.TabControl
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.BtnNew = New System.Windows.Forms.Button
        Me.BtnEdit = New System.Windows.Forms.Button
        Me.BtnTest = New System.Windows.Forms.Button
        Me.ssTab.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvListview
        '
        Me.lvListview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvListview.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lvListview.FullRowSelect = True
        Me.lvListview.GridLines = True
        Me.lvListview.HideSelection = False
        Me.lvListview.Location = New System.Drawing.Point(3, 3)
        Me.lvListview.Name = "lvListview"
        Me.lvListview.Size = New System.Drawing.Size(352, 476)
        Me.lvListview.TabIndex = 42
        Me.lvListview.UseCompatibleStateImageBehavior = False
        Me.lvListview.View = System.Windows.Forms.View.Details
        '
        'BtnDelField
        '
        Me.BtnDelField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelField.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnDelField.Location = New System.Drawing.Point(912, 542)
        Me.BtnDelField.Name = "BtnDelField"
        Me.BtnDelField.Size = New System.Drawing.Size(77, 30)
        Me.BtnDelField.TabIndex = 49
        Me.BtnDelField.Text = "删除"
        Me.BtnDelField.UseVisualStyleBackColor = False
        '
        'BtnScript
        '
        Me.BtnScript.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnScript.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnScript.Location = New System.Drawing.Point(516, 542)
        Me.BtnScript.Name = "BtnScript"
        Me.BtnScript.Size = New System.Drawing.Size(112, 30)
        Me.BtnScript.TabIndex = 50
        Me.BtnScript.Text = "行动态代码"
        Me.BtnScript.UseVisualStyleBackColor = False
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnSave.Location = New System.Drawing.Point(819, 542)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(77, 30)
        Me.BtnSave.TabIndex = 52
        Me.BtnSave.Text = "保存"
        Me.BtnSave.UseVisualStyleBackColor = False
        '
        'BtnAddField
        '
        Me.BtnAddField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAddField.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnAddField.Location = New System.Drawing.Point(387, 542)
        Me.BtnAddField.Name = "BtnAddField"
        Me.BtnAddField.Size = New System.Drawing.Size(112, 30)
        Me.BtnAddField.TabIndex = 53
        Me.BtnAddField.Text = "添加字段"
        Me.BtnAddField.UseVisualStyleBackColor = False
        '
        'BtnScripOver
        '
        Me.BtnScripOver.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnScripOver.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnScripOver.Location = New System.Drawing.Point(12, 537)
        Me.BtnScripOver.Name = "BtnScripOver"
        Me.BtnScripOver.Size = New System.Drawing.Size(165, 30)
        Me.BtnScripOver.TabIndex = 56
        Me.BtnScripOver.Text = "保存时调用动态代码"
        Me.BtnScripOver.UseVisualStyleBackColor = False
        '
        'BtnMakeSQL
        '
        Me.BtnMakeSQL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMakeSQL.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnMakeSQL.Location = New System.Drawing.Point(273, 485)
        Me.BtnMakeSQL.Name = "BtnMakeSQL"
        Me.BtnMakeSQL.Size = New System.Drawing.Size(82, 30)
        Me.BtnMakeSQL.TabIndex = 57
        Me.BtnMakeSQL.Text = "Make SQL"
        Me.BtnMakeSQL.UseVisualStyleBackColor = False
        '
        'ssTab
        '
        Me.ssTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ssTab.Controls.Add(Me.TabPage2)
        Me.ssTab.Controls.Add(Me.TabPage4)
        Me.ssTab.Location = New System.Drawing.Point(361, 3)
        Me.ssTab.Name = "ssTab"
        Me.ssTab.SelectedIndex = 0
        Me.ssTab.Size = New System.Drawing.Size(638, 533)
        Me.ssTab.TabIndex = 63
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.DataGridView1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(630, 507)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "服务端代码"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(6, 6)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.Size = New System.Drawing.Size(621, 495)
        Me.DataGridView1.TabIndex = 52
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.RichTextBox1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(630, 507)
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
        Me.RichTextBox1.Size = New System.Drawing.Size(618, 498)
        Me.RichTextBox1.TabIndex = 52
        Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
        '
        'BtnNew
        '
        Me.BtnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnNew.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnNew.Location = New System.Drawing.Point(12, 485)
        Me.BtnNew.Name = "BtnNew"
        Me.BtnNew.Size = New System.Drawing.Size(82, 30)
        Me.BtnNew.TabIndex = 64
        Me.BtnNew.Text = "新建"
        Me.BtnNew.UseVisualStyleBackColor = False
        '
        'BtnEdit
        '
        Me.BtnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnEdit.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnEdit.Location = New System.Drawing.Point(113, 485)
        Me.BtnEdit.Name = "BtnEdit"
        Me.BtnEdit.Size = New System.Drawing.Size(82, 30)
        Me.BtnEdit.TabIndex = 65
        Me.BtnEdit.Text = "修改"
        Me.BtnEdit.UseVisualStyleBackColor = False
        Me.BtnEdit.Visible = False
        '
        'BtnTest
        '
        Me.BtnTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnTest.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnTest.Location = New System.Drawing.Point(190, 537)
        Me.BtnTest.Name = "BtnTest"
        Me.BtnTest.Size = New System.Drawing.Size(165, 30)
        Me.BtnTest.TabIndex = 66
        Me.BtnTest.Text = "测试Excel导入"
        Me.BtnTest.UseVisualStyleBackColor = False
        '
        'frmEDIImportMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(998, 579)
        Me.Controls.Add(Me.BtnTest)
        Me.Controls.Add(Me.BtnEdit)
        Me.Controls.Add(Me.BtnNew)
        Me.Controls.Add(Me.ssTab)
        Me.Controls.Add(Me.BtnMakeSQL)
        Me.Controls.Add(Me.BtnScripOver)
        Me.Controls.Add(Me.BtnAddField)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.BtnScript)
        Me.Controls.Add(Me.BtnDelField)
        Me.Controls.Add(Me.lvListview)
        Me.Name = "frmEDIImportMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Excel导入设置（帮助请查看动态代码设置页面）"
        Me.ssTab.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvListview As System.Windows.Forms.ListView
    Friend WithEvents BtnDelField As System.Windows.Forms.Button
    Friend WithEvents BtnScript As System.Windows.Forms.Button
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnAddField As System.Windows.Forms.Button
    Friend WithEvents BtnScripOver As System.Windows.Forms.Button
    Friend WithEvents BtnMakeSQL As System.Windows.Forms.Button
    Friend WithEvents ssTab As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents BtnNew As System.Windows.Forms.Button
    Friend WithEvents BtnEdit As System.Windows.Forms.Button
    Friend WithEvents BtnTest As System.Windows.Forms.Button
End Class
