<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrvMenu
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
        Me.lvListview = New System.Windows.Forms.ListView
        Me.txtPrvBtnBitIdx = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.BtnUpdate = New System.Windows.Forms.Button
        Me.txtPrvBtnValIdx = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.BtnMakeAuto = New System.Windows.Forms.Button
        Me.txtValIdxFrom = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.BtnNoPrvShow = New System.Windows.Forms.Button
        Me.cboPruduct = New System.Windows.Forms.ComboBox
        Me.chkValid = New System.Windows.Forms.CheckBox
        Me.ChkShowFlag = New System.Windows.Forms.CheckBox
        Me.BtnYesPrvShow = New System.Windows.Forms.Button
        Me.BtnClearValBitIdx = New System.Windows.Forms.Button
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lvListview
        '
        Me.lvListview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvListview.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lvListview.FullRowSelect = True
        Me.lvListview.GridLines = True
        Me.lvListview.HideSelection = False
        Me.lvListview.Location = New System.Drawing.Point(2, 36)
        Me.lvListview.Name = "lvListview"
        Me.lvListview.Size = New System.Drawing.Size(810, 535)
        Me.lvListview.TabIndex = 58
        Me.lvListview.UseCompatibleStateImageBehavior = False
        Me.lvListview.View = System.Windows.Forms.View.Details
        '
        'txtPrvBtnBitIdx
        '
        Me.txtPrvBtnBitIdx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrvBtnBitIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPrvBtnBitIdx.Location = New System.Drawing.Point(927, 231)
        Me.txtPrvBtnBitIdx.Name = "txtPrvBtnBitIdx"
        Me.txtPrvBtnBitIdx.Size = New System.Drawing.Size(117, 28)
        Me.txtPrvBtnBitIdx.TabIndex = 106
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.Location = New System.Drawing.Point(819, 269)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 18)
        Me.Label8.TabIndex = 105
        Me.Label8.Text = "PrvValIdx"
        '
        'BtnUpdate
        '
        Me.BtnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnUpdate.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnUpdate.Location = New System.Drawing.Point(927, 315)
        Me.BtnUpdate.Name = "BtnUpdate"
        Me.BtnUpdate.Size = New System.Drawing.Size(117, 33)
        Me.BtnUpdate.TabIndex = 103
        Me.BtnUpdate.Text = "手工更新"
        Me.BtnUpdate.UseVisualStyleBackColor = False
        '
        'txtPrvBtnValIdx
        '
        Me.txtPrvBtnValIdx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrvBtnValIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPrvBtnValIdx.Location = New System.Drawing.Point(927, 265)
        Me.txtPrvBtnValIdx.Name = "txtPrvBtnValIdx"
        Me.txtPrvBtnValIdx.Size = New System.Drawing.Size(117, 28)
        Me.txtPrvBtnValIdx.TabIndex = 104
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.Location = New System.Drawing.Point(818, 235)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(98, 18)
        Me.Label15.TabIndex = 107
        Me.Label15.Text = "PrvBitIdx"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(819, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 18)
        Me.Label1.TabIndex = 110
        Me.Label1.Text = "ValIdx从"
        '
        'BtnMakeAuto
        '
        Me.BtnMakeAuto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnMakeAuto.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnMakeAuto.Location = New System.Drawing.Point(927, 96)
        Me.BtnMakeAuto.Name = "BtnMakeAuto"
        Me.BtnMakeAuto.Size = New System.Drawing.Size(117, 33)
        Me.BtnMakeAuto.TabIndex = 108
        Me.BtnMakeAuto.Text = "自动设置"
        Me.BtnMakeAuto.UseVisualStyleBackColor = False
        '
        'txtValIdxFrom
        '
        Me.txtValIdxFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtValIdxFrom.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtValIdxFrom.Location = New System.Drawing.Point(927, 47)
        Me.txtValIdxFrom.Name = "txtValIdxFrom"
        Me.txtValIdxFrom.Size = New System.Drawing.Size(117, 28)
        Me.txtValIdxFrom.TabIndex = 109
        '
        'TextBox3
        '
        Me.TextBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox3.Location = New System.Drawing.Point(927, 197)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(117, 28)
        Me.TextBox3.TabIndex = 113
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(818, 201)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 18)
        Me.Label3.TabIndex = 114
        Me.Label3.Text = "PrvBitIdx"
        '
        'BtnNoPrvShow
        '
        Me.BtnNoPrvShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnNoPrvShow.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnNoPrvShow.Location = New System.Drawing.Point(821, 514)
        Me.BtnNoPrvShow.Name = "BtnNoPrvShow"
        Me.BtnNoPrvShow.Size = New System.Drawing.Size(117, 33)
        Me.BtnNoPrvShow.TabIndex = 115
        Me.BtnNoPrvShow.Text = "不参与权限管理"
        Me.BtnNoPrvShow.UseVisualStyleBackColor = False
        '
        'cboPruduct
        '
        Me.cboPruduct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPruduct.Font = New System.Drawing.Font("宋体", 12.22642!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cboPruduct.FormattingEnabled = True
        Me.cboPruduct.Location = New System.Drawing.Point(4, 4)
        Me.cboPruduct.Name = "cboPruduct"
        Me.cboPruduct.Size = New System.Drawing.Size(441, 26)
        Me.cboPruduct.TabIndex = 117
        '
        'chkValid
        '
        Me.chkValid.AutoSize = True
        Me.chkValid.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkValid.Location = New System.Drawing.Point(457, 7)
        Me.chkValid.Name = "chkValid"
        Me.chkValid.Size = New System.Drawing.Size(151, 18)
        Me.chkValid.TabIndex = 118
        Me.chkValid.Text = "只显示Valid=True"
        Me.chkValid.UseVisualStyleBackColor = True
        '
        'ChkShowFlag
        '
        Me.ChkShowFlag.AutoSize = True
        Me.ChkShowFlag.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ChkShowFlag.Location = New System.Drawing.Point(614, 7)
        Me.ChkShowFlag.Name = "ChkShowFlag"
        Me.ChkShowFlag.Size = New System.Drawing.Size(161, 18)
        Me.ChkShowFlag.TabIndex = 142
        Me.ChkShowFlag.Text = "只显示参与权限管理"
        Me.ChkShowFlag.UseVisualStyleBackColor = True
        '
        'BtnYesPrvShow
        '
        Me.BtnYesPrvShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnYesPrvShow.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnYesPrvShow.Location = New System.Drawing.Point(822, 454)
        Me.BtnYesPrvShow.Name = "BtnYesPrvShow"
        Me.BtnYesPrvShow.Size = New System.Drawing.Size(117, 33)
        Me.BtnYesPrvShow.TabIndex = 143
        Me.BtnYesPrvShow.Text = "参与权限管理"
        Me.BtnYesPrvShow.UseVisualStyleBackColor = False
        '
        'BtnClearValBitIdx
        '
        Me.BtnClearValBitIdx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClearValBitIdx.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnClearValBitIdx.Location = New System.Drawing.Point(822, 382)
        Me.BtnClearValBitIdx.Name = "BtnClearValBitIdx"
        Me.BtnClearValBitIdx.Size = New System.Drawing.Size(117, 34)
        Me.BtnClearValBitIdx.TabIndex = 144
        Me.BtnClearValBitIdx.Text = "清空Val和Bit"
        Me.BtnClearValBitIdx.UseVisualStyleBackColor = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("宋体", 8.830189!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(873, 23)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(164, 18)
        Me.CheckBox1.TabIndex = 145
        Me.CheckBox1.Text = "自动找未用Val和Bit"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'frmPrvMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1049, 572)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.BtnClearValBitIdx)
        Me.Controls.Add(Me.BtnYesPrvShow)
        Me.Controls.Add(Me.ChkShowFlag)
        Me.Controls.Add(Me.chkValid)
        Me.Controls.Add(Me.cboPruduct)
        Me.Controls.Add(Me.BtnNoPrvShow)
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
        Me.Name = "frmPrvMenu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置菜单ValIdx和BitIdx"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvListview As System.Windows.Forms.ListView
    Friend WithEvents txtPrvBtnBitIdx As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents BtnUpdate As System.Windows.Forms.Button
    Friend WithEvents txtPrvBtnValIdx As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnMakeAuto As System.Windows.Forms.Button
    Friend WithEvents txtValIdxFrom As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnNoPrvShow As System.Windows.Forms.Button
    Friend WithEvents cboPruduct As System.Windows.Forms.ComboBox
    Friend WithEvents chkValid As System.Windows.Forms.CheckBox
    Friend WithEvents ChkShowFlag As System.Windows.Forms.CheckBox
    Friend WithEvents BtnYesPrvShow As System.Windows.Forms.Button
    Friend WithEvents BtnClearValBitIdx As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
End Class
