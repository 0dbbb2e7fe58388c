<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEDIImportMainOld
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
        Me.Button1 = New System.Windows.Forms.Button
        Me.BtnScriptPreview = New System.Windows.Forms.Button
        Me.BtnMakeSQL = New System.Windows.Forms.Button
        Me.BtnScripOver = New System.Windows.Forms.Button
        Me.BtnScriptBef = New System.Windows.Forms.Button
        Me.BtnScriptAft = New System.Windows.Forms.Button
        Me.BtnAddField = New System.Windows.Forms.Button
        Me.BtnSave = New System.Windows.Forms.Button
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.BtnScript = New System.Windows.Forms.Button
        Me.BtnDelField = New System.Windows.Forms.Button
        Me.lvListview = New System.Windows.Forms.ListView
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.Button1.Location = New System.Drawing.Point(23, 508)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(126, 30)
        Me.Button1.TabIndex = 71
        Me.Button1.Text = "创建后动态代码(行)"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'BtnScriptPreview
        '
        Me.BtnScriptPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnScriptPreview.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnScriptPreview.Location = New System.Drawing.Point(174, 472)
        Me.BtnScriptPreview.Name = "BtnScriptPreview"
        Me.BtnScriptPreview.Size = New System.Drawing.Size(126, 30)
        Me.BtnScriptPreview.TabIndex = 70
        Me.BtnScriptPreview.Text = "预览动态代码(总)"
        Me.BtnScriptPreview.UseVisualStyleBackColor = False
        '
        'BtnMakeSQL
        '
        Me.BtnMakeSQL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnMakeSQL.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnMakeSQL.Location = New System.Drawing.Point(23, 472)
        Me.BtnMakeSQL.Name = "BtnMakeSQL"
        Me.BtnMakeSQL.Size = New System.Drawing.Size(126, 30)
        Me.BtnMakeSQL.TabIndex = 69
        Me.BtnMakeSQL.Text = "Make SQL"
        Me.BtnMakeSQL.UseVisualStyleBackColor = False
        '
        'BtnScripOver
        '
        Me.BtnScripOver.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnScripOver.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnScripOver.Location = New System.Drawing.Point(174, 544)
        Me.BtnScripOver.Name = "BtnScripOver"
        Me.BtnScripOver.Size = New System.Drawing.Size(126, 30)
        Me.BtnScripOver.TabIndex = 68
        Me.BtnScripOver.Text = "完成后动态代码(总)"
        Me.BtnScripOver.UseVisualStyleBackColor = False
        '
        'BtnScriptBef
        '
        Me.BtnScriptBef.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnScriptBef.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnScriptBef.Location = New System.Drawing.Point(174, 508)
        Me.BtnScriptBef.Name = "BtnScriptBef"
        Me.BtnScriptBef.Size = New System.Drawing.Size(126, 30)
        Me.BtnScriptBef.TabIndex = 67
        Me.BtnScriptBef.Text = "保存前动态代码(行)"
        Me.BtnScriptBef.UseVisualStyleBackColor = False
        '
        'BtnScriptAft
        '
        Me.BtnScriptAft.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnScriptAft.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnScriptAft.Location = New System.Drawing.Point(23, 544)
        Me.BtnScriptAft.Name = "BtnScriptAft"
        Me.BtnScriptAft.Size = New System.Drawing.Size(126, 30)
        Me.BtnScriptAft.TabIndex = 66
        Me.BtnScriptAft.Text = "保存后动态代码(行)"
        Me.BtnScriptAft.UseVisualStyleBackColor = False
        '
        'BtnAddField
        '
        Me.BtnAddField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAddField.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnAddField.Location = New System.Drawing.Point(595, 543)
        Me.BtnAddField.Name = "BtnAddField"
        Me.BtnAddField.Size = New System.Drawing.Size(112, 30)
        Me.BtnAddField.TabIndex = 65
        Me.BtnAddField.Text = "添加字段"
        Me.BtnAddField.UseVisualStyleBackColor = False
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnSave.Location = New System.Drawing.Point(780, 543)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(77, 30)
        Me.BtnSave.TabIndex = 64
        Me.BtnSave.Text = "保存"
        Me.BtnSave.UseVisualStyleBackColor = False
        '
        'DataGridView1
        '
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(361, 4)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.Size = New System.Drawing.Size(612, 533)
        Me.DataGridView1.TabIndex = 63
        '
        'BtnScript
        '
        Me.BtnScript.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnScript.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnScript.Location = New System.Drawing.Point(465, 543)
        Me.BtnScript.Name = "BtnScript"
        Me.BtnScript.Size = New System.Drawing.Size(112, 30)
        Me.BtnScript.TabIndex = 62
        Me.BtnScript.Text = "动态代码"
        Me.BtnScript.UseVisualStyleBackColor = False
        '
        'BtnDelField
        '
        Me.BtnDelField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelField.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnDelField.Location = New System.Drawing.Point(890, 543)
        Me.BtnDelField.Name = "BtnDelField"
        Me.BtnDelField.Size = New System.Drawing.Size(77, 30)
        Me.BtnDelField.TabIndex = 61
        Me.BtnDelField.Text = "删除"
        Me.BtnDelField.UseVisualStyleBackColor = False
        '
        'lvListview
        '
        Me.lvListview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvListview.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lvListview.FullRowSelect = True
        Me.lvListview.GridLines = True
        Me.lvListview.HideSelection = False
        Me.lvListview.Location = New System.Drawing.Point(3, 4)
        Me.lvListview.Name = "lvListview"
        Me.lvListview.Size = New System.Drawing.Size(352, 462)
        Me.lvListview.TabIndex = 60
        Me.lvListview.UseCompatibleStateImageBehavior = False
        Me.lvListview.View = System.Windows.Forms.View.Details
        '
        'frmEDIImportMainOld
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(976, 579)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.BtnScriptPreview)
        Me.Controls.Add(Me.BtnMakeSQL)
        Me.Controls.Add(Me.BtnScripOver)
        Me.Controls.Add(Me.BtnScriptBef)
        Me.Controls.Add(Me.BtnScriptAft)
        Me.Controls.Add(Me.BtnAddField)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.BtnScript)
        Me.Controls.Add(Me.BtnDelField)
        Me.Controls.Add(Me.lvListview)
        Me.Name = "frmEDIImportMainOld"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Excel导入设置（帮助请查看动态代码设置页面）"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents BtnScriptPreview As System.Windows.Forms.Button
    Friend WithEvents BtnMakeSQL As System.Windows.Forms.Button
    Friend WithEvents BtnScripOver As System.Windows.Forms.Button
    Friend WithEvents BtnScriptBef As System.Windows.Forms.Button
    Friend WithEvents BtnScriptAft As System.Windows.Forms.Button
    Friend WithEvents BtnAddField As System.Windows.Forms.Button
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents BtnScript As System.Windows.Forms.Button
    Friend WithEvents BtnDelField As System.Windows.Forms.Button
    Friend WithEvents lvListview As System.Windows.Forms.ListView
End Class
