<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEDIObject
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
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtEDIRuleIdx = New System.Windows.Forms.TextBox
        Me.ID = New System.Windows.Forms.Label
        Me.txtEDIObjectID = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtEDIDesc = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtEDIType = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtSheetIdx = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtValidFlag = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtRowStart = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtExcelType = New System.Windows.Forms.TextBox
        Me.BtnSave = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.Location = New System.Drawing.Point(275, 30)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(71, 16)
        Me.Label9.TabIndex = 94
        Me.Label9.Text = "RuleIdx"
        '
        'txtEDIRuleIdx
        '
        Me.txtEDIRuleIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtEDIRuleIdx.Location = New System.Drawing.Point(360, 26)
        Me.txtEDIRuleIdx.Name = "txtEDIRuleIdx"
        Me.txtEDIRuleIdx.Size = New System.Drawing.Size(100, 26)
        Me.txtEDIRuleIdx.TabIndex = 93
        '
        'ID
        '
        Me.ID.AutoSize = True
        Me.ID.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ID.Location = New System.Drawing.Point(60, 29)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(26, 16)
        Me.ID.TabIndex = 92
        Me.ID.Text = "ID"
        '
        'txtEDIObjectID
        '
        Me.txtEDIObjectID.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtEDIObjectID.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtEDIObjectID.Location = New System.Drawing.Point(100, 26)
        Me.txtEDIObjectID.Name = "txtEDIObjectID"
        Me.txtEDIObjectID.Size = New System.Drawing.Size(163, 26)
        Me.txtEDIObjectID.TabIndex = 91
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 16)
        Me.Label1.TabIndex = 96
        Me.Label1.Text = "RuleIdx"
        '
        'txtEDIDesc
        '
        Me.txtEDIDesc.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtEDIDesc.Location = New System.Drawing.Point(100, 67)
        Me.txtEDIDesc.Name = "txtEDIDesc"
        Me.txtEDIDesc.Size = New System.Drawing.Size(360, 26)
        Me.txtEDIDesc.TabIndex = 95
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(275, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 16)
        Me.Label2.TabIndex = 98
        Me.Label2.Text = "EDIType"
        '
        'txtEDIType
        '
        Me.txtEDIType.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtEDIType.Location = New System.Drawing.Point(360, 108)
        Me.txtEDIType.Name = "txtEDIType"
        Me.txtEDIType.Size = New System.Drawing.Size(100, 26)
        Me.txtEDIType.TabIndex = 97
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(15, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 100
        Me.Label3.Text = "SheetIdx"
        '
        'txtSheetIdx
        '
        Me.txtSheetIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtSheetIdx.Location = New System.Drawing.Point(100, 108)
        Me.txtSheetIdx.Name = "txtSheetIdx"
        Me.txtSheetIdx.Size = New System.Drawing.Size(163, 26)
        Me.txtSheetIdx.TabIndex = 99
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(502, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 16)
        Me.Label4.TabIndex = 102
        Me.Label4.Text = "有效"
        '
        'txtValidFlag
        '
        Me.txtValidFlag.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtValidFlag.Location = New System.Drawing.Point(561, 27)
        Me.txtValidFlag.Name = "txtValidFlag"
        Me.txtValidFlag.Size = New System.Drawing.Size(100, 26)
        Me.txtValidFlag.TabIndex = 101
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(489, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 16)
        Me.Label5.TabIndex = 104
        Me.Label5.Text = "标题行"
        '
        'txtRowStart
        '
        Me.txtRowStart.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtRowStart.Location = New System.Drawing.Point(561, 71)
        Me.txtRowStart.Name = "txtRowStart"
        Me.txtRowStart.Size = New System.Drawing.Size(100, 26)
        Me.txtRowStart.TabIndex = 103
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.Location = New System.Drawing.Point(466, 115)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 16)
        Me.Label6.TabIndex = 106
        Me.Label6.Text = "ExcelType"
        '
        'txtExcelType
        '
        Me.txtExcelType.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtExcelType.Location = New System.Drawing.Point(561, 112)
        Me.txtExcelType.Name = "txtExcelType"
        Me.txtExcelType.Size = New System.Drawing.Size(100, 26)
        Me.txtExcelType.TabIndex = 105
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnSave.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnSave.Location = New System.Drawing.Point(278, 192)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(150, 30)
        Me.BtnSave.TabIndex = 107
        Me.BtnSave.Text = "保存代码"
        Me.BtnSave.UseVisualStyleBackColor = False
        '
        'frmEDIObject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(754, 253)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtExcelType)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtRowStart)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtValidFlag)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtSheetIdx)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtEDIType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtEDIDesc)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtEDIRuleIdx)
        Me.Controls.Add(Me.ID)
        Me.Controls.Add(Me.txtEDIObjectID)
        Me.Name = "frmEDIObject"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Excel导入设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtEDIRuleIdx As System.Windows.Forms.TextBox
    Friend WithEvents ID As System.Windows.Forms.Label
    Friend WithEvents txtEDIObjectID As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtEDIDesc As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtEDIType As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSheetIdx As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtValidFlag As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtRowStart As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtExcelType As System.Windows.Forms.TextBox
    Friend WithEvents BtnSave As System.Windows.Forms.Button
End Class
