<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrvUsed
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
        Me.chkValid = New System.Windows.Forms.CheckBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnMakeAuto = New System.Windows.Forms.Button()
        Me.txtValIdxFrom = New System.Windows.Forms.TextBox()
        Me.txtPrvBtnBitIdx = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.BtnUpdate = New System.Windows.Forms.Button()
        Me.txtPrvBtnValIdx = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lvListview = New System.Windows.Forms.ListView()
        Me.chkFormList = New System.Windows.Forms.CheckBox()
        Me.chkFormBtn = New System.Windows.Forms.CheckBox()
        Me.chkMnuFolder = New System.Windows.Forms.CheckBox()
        Me.chkMnuItem = New System.Windows.Forms.CheckBox()
        Me.chkOpItem = New System.Windows.Forms.CheckBox()
        Me.chkMonGrp = New System.Windows.Forms.CheckBox()
        Me.chkMnuTree = New System.Windows.Forms.CheckBox()
        Me.chkTab = New System.Windows.Forms.CheckBox()
        Me.ChkShowFlag = New System.Windows.Forms.CheckBox()
        Me.BtnClearValBitIdx = New System.Windows.Forms.Button()
        Me.BtnYesPrvShow = New System.Windows.Forms.Button()
        Me.BtnNoPrvShow = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkValid
        '
        Me.chkValid.AutoSize = True
        Me.chkValid.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkValid.Location = New System.Drawing.Point(21, 12)
        Me.chkValid.Name = "chkValid"
        Me.chkValid.Size = New System.Drawing.Size(151, 18)
        Me.chkValid.TabIndex = 132
        Me.chkValid.Text = "只显示Valid=True"
        Me.chkValid.UseVisualStyleBackColor = True
        '
        'TextBox3
        '
        Me.TextBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox3.Location = New System.Drawing.Point(844, 203)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(117, 28)
        Me.TextBox3.TabIndex = 128
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(735, 207)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 18)
        Me.Label3.TabIndex = 129
        Me.Label3.Text = "PrvBitIdx"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(736, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 18)
        Me.Label1.TabIndex = 127
        Me.Label1.Text = "ValIdx从"
        '
        'BtnMakeAuto
        '
        Me.BtnMakeAuto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnMakeAuto.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnMakeAuto.Location = New System.Drawing.Point(844, 97)
        Me.BtnMakeAuto.Name = "BtnMakeAuto"
        Me.BtnMakeAuto.Size = New System.Drawing.Size(117, 33)
        Me.BtnMakeAuto.TabIndex = 125
        Me.BtnMakeAuto.Text = "自动设置"
        Me.BtnMakeAuto.UseVisualStyleBackColor = False
        '
        'txtValIdxFrom
        '
        Me.txtValIdxFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtValIdxFrom.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtValIdxFrom.Location = New System.Drawing.Point(844, 53)
        Me.txtValIdxFrom.Name = "txtValIdxFrom"
        Me.txtValIdxFrom.Size = New System.Drawing.Size(117, 28)
        Me.txtValIdxFrom.TabIndex = 126
        '
        'txtPrvBtnBitIdx
        '
        Me.txtPrvBtnBitIdx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrvBtnBitIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPrvBtnBitIdx.Location = New System.Drawing.Point(844, 237)
        Me.txtPrvBtnBitIdx.Name = "txtPrvBtnBitIdx"
        Me.txtPrvBtnBitIdx.Size = New System.Drawing.Size(117, 28)
        Me.txtPrvBtnBitIdx.TabIndex = 123
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.Location = New System.Drawing.Point(736, 275)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 18)
        Me.Label8.TabIndex = 122
        Me.Label8.Text = "PrvValIdx"
        '
        'BtnUpdate
        '
        Me.BtnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnUpdate.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnUpdate.Location = New System.Drawing.Point(844, 321)
        Me.BtnUpdate.Name = "BtnUpdate"
        Me.BtnUpdate.Size = New System.Drawing.Size(117, 33)
        Me.BtnUpdate.TabIndex = 120
        Me.BtnUpdate.Text = "手工更新"
        Me.BtnUpdate.UseVisualStyleBackColor = False
        '
        'txtPrvBtnValIdx
        '
        Me.txtPrvBtnValIdx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrvBtnValIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPrvBtnValIdx.Location = New System.Drawing.Point(844, 271)
        Me.txtPrvBtnValIdx.Name = "txtPrvBtnValIdx"
        Me.txtPrvBtnValIdx.Size = New System.Drawing.Size(117, 28)
        Me.txtPrvBtnValIdx.TabIndex = 121
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.Location = New System.Drawing.Point(735, 241)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(98, 18)
        Me.Label15.TabIndex = 124
        Me.Label15.Text = "PrvBitIdx"
        '
        'lvListview
        '
        Me.lvListview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvListview.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lvListview.FullRowSelect = True
        Me.lvListview.GridLines = True
        Me.lvListview.HideSelection = False
        Me.lvListview.Location = New System.Drawing.Point(12, 60)
        Me.lvListview.Name = "lvListview"
        Me.lvListview.Size = New System.Drawing.Size(717, 517)
        Me.lvListview.TabIndex = 119
        Me.lvListview.UseCompatibleStateImageBehavior = False
        Me.lvListview.View = System.Windows.Forms.View.Details
        '
        'chkFormList
        '
        Me.chkFormList.AutoSize = True
        Me.chkFormList.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkFormList.Location = New System.Drawing.Point(21, 36)
        Me.chkFormList.Name = "chkFormList"
        Me.chkFormList.Size = New System.Drawing.Size(90, 18)
        Me.chkFormList.TabIndex = 133
        Me.chkFormList.Text = "FormList"
        Me.chkFormList.UseVisualStyleBackColor = True
        '
        'chkFormBtn
        '
        Me.chkFormBtn.AutoSize = True
        Me.chkFormBtn.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkFormBtn.Location = New System.Drawing.Point(118, 36)
        Me.chkFormBtn.Name = "chkFormBtn"
        Me.chkFormBtn.Size = New System.Drawing.Size(82, 18)
        Me.chkFormBtn.TabIndex = 134
        Me.chkFormBtn.Text = "FormBtn"
        Me.chkFormBtn.UseVisualStyleBackColor = True
        '
        'chkMnuFolder
        '
        Me.chkMnuFolder.AutoSize = True
        Me.chkMnuFolder.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkMnuFolder.Location = New System.Drawing.Point(207, 36)
        Me.chkMnuFolder.Name = "chkMnuFolder"
        Me.chkMnuFolder.Size = New System.Drawing.Size(98, 18)
        Me.chkMnuFolder.TabIndex = 135
        Me.chkMnuFolder.Text = "MnuFolder"
        Me.chkMnuFolder.UseVisualStyleBackColor = True
        '
        'chkMnuItem
        '
        Me.chkMnuItem.AutoSize = True
        Me.chkMnuItem.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkMnuItem.Location = New System.Drawing.Point(312, 36)
        Me.chkMnuItem.Name = "chkMnuItem"
        Me.chkMnuItem.Size = New System.Drawing.Size(82, 18)
        Me.chkMnuItem.TabIndex = 136
        Me.chkMnuItem.Text = "MnuItem"
        Me.chkMnuItem.UseVisualStyleBackColor = True
        '
        'chkOpItem
        '
        Me.chkOpItem.AutoSize = True
        Me.chkOpItem.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkOpItem.Location = New System.Drawing.Point(571, 36)
        Me.chkOpItem.Name = "chkOpItem"
        Me.chkOpItem.Size = New System.Drawing.Size(74, 18)
        Me.chkOpItem.TabIndex = 139
        Me.chkOpItem.Text = "OpItem"
        Me.chkOpItem.UseVisualStyleBackColor = True
        '
        'chkMonGrp
        '
        Me.chkMonGrp.AutoSize = True
        Me.chkMonGrp.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkMonGrp.Location = New System.Drawing.Point(490, 36)
        Me.chkMonGrp.Name = "chkMonGrp"
        Me.chkMonGrp.Size = New System.Drawing.Size(74, 18)
        Me.chkMonGrp.TabIndex = 138
        Me.chkMonGrp.Text = "MonGrp"
        Me.chkMonGrp.UseVisualStyleBackColor = True
        '
        'chkMnuTree
        '
        Me.chkMnuTree.AutoSize = True
        Me.chkMnuTree.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkMnuTree.Location = New System.Drawing.Point(401, 36)
        Me.chkMnuTree.Name = "chkMnuTree"
        Me.chkMnuTree.Size = New System.Drawing.Size(82, 18)
        Me.chkMnuTree.TabIndex = 137
        Me.chkMnuTree.Text = "MnuTree"
        Me.chkMnuTree.UseVisualStyleBackColor = True
        '
        'chkTab
        '
        Me.chkTab.AutoSize = True
        Me.chkTab.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkTab.Location = New System.Drawing.Point(652, 36)
        Me.chkTab.Name = "chkTab"
        Me.chkTab.Size = New System.Drawing.Size(82, 18)
        Me.chkTab.TabIndex = 140
        Me.chkTab.Text = "FormTab"
        Me.chkTab.UseVisualStyleBackColor = True
        '
        'ChkShowFlag
        '
        Me.ChkShowFlag.AutoSize = True
        Me.ChkShowFlag.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ChkShowFlag.Location = New System.Drawing.Point(207, 12)
        Me.ChkShowFlag.Name = "ChkShowFlag"
        Me.ChkShowFlag.Size = New System.Drawing.Size(161, 18)
        Me.ChkShowFlag.TabIndex = 141
        Me.ChkShowFlag.Text = "只显示参与权限管理"
        Me.ChkShowFlag.UseVisualStyleBackColor = True
        '
        'BtnClearValBitIdx
        '
        Me.BtnClearValBitIdx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClearValBitIdx.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnClearValBitIdx.Location = New System.Drawing.Point(743, 405)
        Me.BtnClearValBitIdx.Name = "BtnClearValBitIdx"
        Me.BtnClearValBitIdx.Size = New System.Drawing.Size(215, 47)
        Me.BtnClearValBitIdx.TabIndex = 147
        Me.BtnClearValBitIdx.Text = "清空不参与权限管理Val和Bit"
        Me.BtnClearValBitIdx.UseVisualStyleBackColor = False
        '
        'BtnYesPrvShow
        '
        Me.BtnYesPrvShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnYesPrvShow.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnYesPrvShow.Location = New System.Drawing.Point(743, 477)
        Me.BtnYesPrvShow.Name = "BtnYesPrvShow"
        Me.BtnYesPrvShow.Size = New System.Drawing.Size(117, 33)
        Me.BtnYesPrvShow.TabIndex = 146
        Me.BtnYesPrvShow.Text = "参与权限管理"
        Me.BtnYesPrvShow.UseVisualStyleBackColor = False
        '
        'BtnNoPrvShow
        '
        Me.BtnNoPrvShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnNoPrvShow.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnNoPrvShow.Location = New System.Drawing.Point(742, 537)
        Me.BtnNoPrvShow.Name = "BtnNoPrvShow"
        Me.BtnNoPrvShow.Size = New System.Drawing.Size(117, 33)
        Me.BtnNoPrvShow.TabIndex = 145
        Me.BtnNoPrvShow.Text = "不参与权限管理"
        Me.BtnNoPrvShow.UseVisualStyleBackColor = False
        '
        'frmPrvUsed
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(970, 578)
        Me.Controls.Add(Me.BtnClearValBitIdx)
        Me.Controls.Add(Me.BtnYesPrvShow)
        Me.Controls.Add(Me.BtnNoPrvShow)
        Me.Controls.Add(Me.ChkShowFlag)
        Me.Controls.Add(Me.chkTab)
        Me.Controls.Add(Me.chkOpItem)
        Me.Controls.Add(Me.chkMonGrp)
        Me.Controls.Add(Me.chkMnuTree)
        Me.Controls.Add(Me.chkMnuItem)
        Me.Controls.Add(Me.chkMnuFolder)
        Me.Controls.Add(Me.chkFormBtn)
        Me.Controls.Add(Me.chkFormList)
        Me.Controls.Add(Me.chkValid)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnMakeAuto)
        Me.Controls.Add(Me.txtValIdxFrom)
        Me.Controls.Add(Me.txtPrvBtnBitIdx)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.BtnUpdate)
        Me.Controls.Add(Me.txtPrvBtnValIdx)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.lvListview)
        Me.Name = "frmPrvUsed"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "已经使用的ValIdx和BitIdx"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkValid As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnMakeAuto As System.Windows.Forms.Button
    Friend WithEvents txtValIdxFrom As System.Windows.Forms.TextBox
    Friend WithEvents txtPrvBtnBitIdx As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents BtnUpdate As System.Windows.Forms.Button
    Friend WithEvents txtPrvBtnValIdx As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lvListview As System.Windows.Forms.ListView
    Friend WithEvents chkFormList As System.Windows.Forms.CheckBox
    Friend WithEvents chkFormBtn As System.Windows.Forms.CheckBox
    Friend WithEvents chkMnuFolder As System.Windows.Forms.CheckBox
    Friend WithEvents chkMnuItem As System.Windows.Forms.CheckBox
    Friend WithEvents chkOpItem As System.Windows.Forms.CheckBox
    Friend WithEvents chkMonGrp As System.Windows.Forms.CheckBox
    Friend WithEvents chkMnuTree As System.Windows.Forms.CheckBox
    Friend WithEvents chkTab As System.Windows.Forms.CheckBox
    Friend WithEvents ChkShowFlag As System.Windows.Forms.CheckBox
    Friend WithEvents BtnClearValBitIdx As System.Windows.Forms.Button
    Friend WithEvents BtnYesPrvShow As System.Windows.Forms.Button
    Friend WithEvents BtnNoPrvShow As System.Windows.Forms.Button
End Class
