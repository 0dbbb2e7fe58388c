<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExecCode
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExecCode))
        Me.BtnCompile = New System.Windows.Forms.Button
        Me.txtPara1 = New System.Windows.Forms.TextBox
        Me.txtPara2 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.BtnRunning = New System.Windows.Forms.Button
        Me.txtError = New System.Windows.Forms.RichTextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPara3 = New System.Windows.Forms.TextBox
        Me.ssTab = New System.Windows.Forms.TabControl
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.BtnPrv = New System.Windows.Forms.Button
        Me.Label23 = New System.Windows.Forms.Label
        Me.txtBtnMenuType = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.txtBtnImg = New System.Windows.Forms.TextBox
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox
        Me.txtNewShowFlag = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtInnerIdx = New System.Windows.Forms.TextBox
        Me.lblAjaxIdx = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtOrderIdx = New System.Windows.Forms.TextBox
        Me.txtBtnNote = New System.Windows.Forms.TextBox
        Me.txtBtnCaption = New System.Windows.Forms.TextBox
        Me.txtMatchIdx = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtPrvLockType = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.txtBtnCaptionIdx = New System.Windows.Forms.TextBox
        Me.txtPrvShowFlag = New System.Windows.Forms.TextBox
        Me.txtPrvBtnBitIdx = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtDisableType = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtBtnWidth = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtFunctionName = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtBtnName = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtPrvBtnValIdx = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtValidFlag = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtBtnTitle = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtBtnTitleIdx = New System.Windows.Forms.TextBox
        Me.txtListBtnType = New System.Windows.Forms.TextBox
        Me.ID = New System.Windows.Forms.Label
        Me.txtFormListBtnID = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.BtnJSDeleteMulti = New System.Windows.Forms.Button
        Me.BtnJSFrame = New System.Windows.Forms.Button
        Me.BtnJSDelete = New System.Windows.Forms.Button
        Me.BtnJSNewParaID = New System.Windows.Forms.Button
        Me.BtnJSSingleParaID = New System.Windows.Forms.Button
        Me.BtnEdit = New System.Windows.Forms.Button
        Me.BtnJSNew = New System.Windows.Forms.Button
        Me.BtnJSMulti = New System.Windows.Forms.Button
        Me.BtnJSSingle = New System.Windows.Forms.Button
        Me.txtFunctionBody = New System.Windows.Forms.RichTextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.BtnVBMulti = New System.Windows.Forms.Button
        Me.BtnVBSingle = New System.Windows.Forms.Button
        Me.txtServerBody = New System.Windows.Forms.RichTextBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.BtnVisCode = New System.Windows.Forms.Button
        Me.txtVisibleBody = New System.Windows.Forms.RichTextBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.BtnSave = New System.Windows.Forms.Button
        Me.ssTab.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnCompile
        '
        Me.BtnCompile.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnCompile.Location = New System.Drawing.Point(366, 48)
        Me.BtnCompile.Name = "BtnCompile"
        Me.BtnCompile.Size = New System.Drawing.Size(152, 30)
        Me.BtnCompile.TabIndex = 27
        Me.BtnCompile.Text = "编译代码"
        Me.BtnCompile.UseVisualStyleBackColor = False
        '
        'txtPara1
        '
        Me.txtPara1.Location = New System.Drawing.Point(68, 12)
        Me.txtPara1.Name = "txtPara1"
        Me.txtPara1.Size = New System.Drawing.Size(100, 21)
        Me.txtPara1.TabIndex = 35
        '
        'txtPara2
        '
        Me.txtPara2.Location = New System.Drawing.Point(239, 12)
        Me.txtPara2.Name = "txtPara2"
        Me.txtPara2.Size = New System.Drawing.Size(100, 21)
        Me.txtPara2.TabIndex = 36
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(12, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 16)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "参数1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(174, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 16)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "参数2"
        '
        'BtnRunning
        '
        Me.BtnRunning.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnRunning.Location = New System.Drawing.Point(556, 48)
        Me.BtnRunning.Name = "BtnRunning"
        Me.BtnRunning.Size = New System.Drawing.Size(152, 30)
        Me.BtnRunning.TabIndex = 40
        Me.BtnRunning.Text = "执行代码"
        Me.BtnRunning.UseVisualStyleBackColor = False
        '
        'txtError
        '
        Me.txtError.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtError.Location = New System.Drawing.Point(1, 527)
        Me.txtError.Name = "txtError"
        Me.txtError.Size = New System.Drawing.Size(1149, 64)
        Me.txtError.TabIndex = 44
        Me.txtError.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(345, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "参数3"
        '
        'txtPara3
        '
        Me.txtPara3.Location = New System.Drawing.Point(418, 12)
        Me.txtPara3.Name = "txtPara3"
        Me.txtPara3.Size = New System.Drawing.Size(100, 21)
        Me.txtPara3.TabIndex = 45
        '
        'ssTab
        '
        Me.ssTab.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ssTab.Controls.Add(Me.TabPage5)
        Me.ssTab.Controls.Add(Me.TabPage1)
        Me.ssTab.Controls.Add(Me.TabPage2)
        Me.ssTab.Controls.Add(Me.TabPage3)
        Me.ssTab.Controls.Add(Me.TabPage4)
        Me.ssTab.Location = New System.Drawing.Point(1, 60)
        Me.ssTab.Name = "ssTab"
        Me.ssTab.SelectedIndex = 0
        Me.ssTab.Size = New System.Drawing.Size(1149, 462)
        Me.ssTab.TabIndex = 51
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.BtnPrv)
        Me.TabPage5.Controls.Add(Me.Label23)
        Me.TabPage5.Controls.Add(Me.txtBtnMenuType)
        Me.TabPage5.Controls.Add(Me.Label22)
        Me.TabPage5.Controls.Add(Me.txtBtnImg)
        Me.TabPage5.Controls.Add(Me.RichTextBox2)
        Me.TabPage5.Controls.Add(Me.txtNewShowFlag)
        Me.TabPage5.Controls.Add(Me.Label5)
        Me.TabPage5.Controls.Add(Me.txtInnerIdx)
        Me.TabPage5.Controls.Add(Me.lblAjaxIdx)
        Me.TabPage5.Controls.Add(Me.Label4)
        Me.TabPage5.Controls.Add(Me.Label19)
        Me.TabPage5.Controls.Add(Me.txtOrderIdx)
        Me.TabPage5.Controls.Add(Me.txtBtnNote)
        Me.TabPage5.Controls.Add(Me.txtBtnCaption)
        Me.TabPage5.Controls.Add(Me.txtMatchIdx)
        Me.TabPage5.Controls.Add(Me.Label17)
        Me.TabPage5.Controls.Add(Me.txtPrvLockType)
        Me.TabPage5.Controls.Add(Me.Label18)
        Me.TabPage5.Controls.Add(Me.txtBtnCaptionIdx)
        Me.TabPage5.Controls.Add(Me.txtPrvShowFlag)
        Me.TabPage5.Controls.Add(Me.txtPrvBtnBitIdx)
        Me.TabPage5.Controls.Add(Me.Label12)
        Me.TabPage5.Controls.Add(Me.txtDisableType)
        Me.TabPage5.Controls.Add(Me.Label13)
        Me.TabPage5.Controls.Add(Me.txtBtnWidth)
        Me.TabPage5.Controls.Add(Me.Label10)
        Me.TabPage5.Controls.Add(Me.txtFunctionName)
        Me.TabPage5.Controls.Add(Me.Label11)
        Me.TabPage5.Controls.Add(Me.txtBtnName)
        Me.TabPage5.Controls.Add(Me.Label8)
        Me.TabPage5.Controls.Add(Me.txtPrvBtnValIdx)
        Me.TabPage5.Controls.Add(Me.Label9)
        Me.TabPage5.Controls.Add(Me.txtValidFlag)
        Me.TabPage5.Controls.Add(Me.Label6)
        Me.TabPage5.Controls.Add(Me.txtBtnTitle)
        Me.TabPage5.Controls.Add(Me.Label7)
        Me.TabPage5.Controls.Add(Me.txtBtnTitleIdx)
        Me.TabPage5.Controls.Add(Me.txtListBtnType)
        Me.TabPage5.Controls.Add(Me.ID)
        Me.TabPage5.Controls.Add(Me.txtFormListBtnID)
        Me.TabPage5.Controls.Add(Me.Label20)
        Me.TabPage5.Controls.Add(Me.Label21)
        Me.TabPage5.Controls.Add(Me.Label16)
        Me.TabPage5.Controls.Add(Me.Label14)
        Me.TabPage5.Controls.Add(Me.Label15)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(1141, 436)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "基础信息"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'BtnPrv
        '
        Me.BtnPrv.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnPrv.Location = New System.Drawing.Point(913, 86)
        Me.BtnPrv.Name = "BtnPrv"
        Me.BtnPrv.Size = New System.Drawing.Size(76, 30)
        Me.BtnPrv.TabIndex = 53
        Me.BtnPrv.Text = "权限"
        Me.BtnPrv.UseVisualStyleBackColor = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label23.Location = New System.Drawing.Point(701, 213)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(76, 16)
        Me.Label23.TabIndex = 126
        Me.Label23.Text = "按钮菜单"
        '
        'txtBtnMenuType
        '
        Me.txtBtnMenuType.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBtnMenuType.Location = New System.Drawing.Point(783, 208)
        Me.txtBtnMenuType.Name = "txtBtnMenuType"
        Me.txtBtnMenuType.Size = New System.Drawing.Size(100, 26)
        Me.txtBtnMenuType.TabIndex = 125
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label22.Location = New System.Drawing.Point(701, 181)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(76, 16)
        Me.Label22.TabIndex = 124
        Me.Label22.Text = "按钮图片"
        '
        'txtBtnImg
        '
        Me.txtBtnImg.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBtnImg.Location = New System.Drawing.Point(783, 176)
        Me.txtBtnImg.Name = "txtBtnImg"
        Me.txtBtnImg.Size = New System.Drawing.Size(100, 26)
        Me.txtBtnImg.TabIndex = 123
        '
        'RichTextBox2
        '
        Me.RichTextBox2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.RichTextBox2.Location = New System.Drawing.Point(16, 287)
        Me.RichTextBox2.Name = "RichTextBox2"
        Me.RichTextBox2.Size = New System.Drawing.Size(1032, 143)
        Me.RichTextBox2.TabIndex = 122
        Me.RichTextBox2.Text = "说明" & vbLf & vbLf & "新增状态时： " & vbLf & "当ListView控件为新增时（Running=False），0--有效  1--无效  2--不可见"
        '
        'txtNewShowFlag
        '
        Me.txtNewShowFlag.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtNewShowFlag.Location = New System.Drawing.Point(351, 113)
        Me.txtNewShowFlag.Name = "txtNewShowFlag"
        Me.txtNewShowFlag.Size = New System.Drawing.Size(100, 26)
        Me.txtNewShowFlag.TabIndex = 121
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(261, 117)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(93, 16)
        Me.Label5.TabIndex = 120
        Me.Label5.Text = "新增状态时"
        '
        'txtInnerIdx
        '
        Me.txtInnerIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtInnerIdx.Location = New System.Drawing.Point(567, 146)
        Me.txtInnerIdx.Name = "txtInnerIdx"
        Me.txtInnerIdx.Size = New System.Drawing.Size(100, 26)
        Me.txtInnerIdx.TabIndex = 118
        '
        'lblAjaxIdx
        '
        Me.lblAjaxIdx.AutoSize = True
        Me.lblAjaxIdx.BackColor = System.Drawing.SystemColors.Control
        Me.lblAjaxIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblAjaxIdx.Location = New System.Drawing.Point(473, 150)
        Me.lblAjaxIdx.Name = "lblAjaxIdx"
        Me.lblAjaxIdx.Size = New System.Drawing.Size(71, 16)
        Me.lblAjaxIdx.TabIndex = 119
        Me.lblAjaxIdx.Text = "AjaxIdx"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(484, 117)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 16)
        Me.Label4.TabIndex = 117
        Me.Label4.Text = "按钮类型"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label19.Location = New System.Drawing.Point(699, 86)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(80, 16)
        Me.Label19.TabIndex = 116
        Me.Label19.Text = "OrderIdx"
        '
        'txtOrderIdx
        '
        Me.txtOrderIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtOrderIdx.Location = New System.Drawing.Point(783, 82)
        Me.txtOrderIdx.Name = "txtOrderIdx"
        Me.txtOrderIdx.Size = New System.Drawing.Size(100, 26)
        Me.txtOrderIdx.TabIndex = 115
        '
        'txtBtnNote
        '
        Me.txtBtnNote.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBtnNote.Location = New System.Drawing.Point(91, 177)
        Me.txtBtnNote.Multiline = True
        Me.txtBtnNote.Name = "txtBtnNote"
        Me.txtBtnNote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBtnNote.Size = New System.Drawing.Size(576, 95)
        Me.txtBtnNote.TabIndex = 113
        '
        'txtBtnCaption
        '
        Me.txtBtnCaption.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBtnCaption.Location = New System.Drawing.Point(91, 50)
        Me.txtBtnCaption.Name = "txtBtnCaption"
        Me.txtBtnCaption.Size = New System.Drawing.Size(163, 26)
        Me.txtBtnCaption.TabIndex = 111
        '
        'txtMatchIdx
        '
        Me.txtMatchIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtMatchIdx.Location = New System.Drawing.Point(783, 18)
        Me.txtMatchIdx.Name = "txtMatchIdx"
        Me.txtMatchIdx.Size = New System.Drawing.Size(100, 26)
        Me.txtMatchIdx.TabIndex = 109
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label17.Location = New System.Drawing.Point(669, 149)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(110, 16)
        Me.Label17.TabIndex = 108
        Me.Label17.Text = "按钮永远有效"
        '
        'txtPrvLockType
        '
        Me.txtPrvLockType.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPrvLockType.Location = New System.Drawing.Point(783, 145)
        Me.txtPrvLockType.Name = "txtPrvLockType"
        Me.txtPrvLockType.Size = New System.Drawing.Size(100, 26)
        Me.txtPrvLockType.TabIndex = 107
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label18.Location = New System.Drawing.Point(280, 54)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(62, 16)
        Me.Label18.TabIndex = 106
        Me.Label18.Text = "CapIdx"
        '
        'txtBtnCaptionIdx
        '
        Me.txtBtnCaptionIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBtnCaptionIdx.Location = New System.Drawing.Point(351, 50)
        Me.txtBtnCaptionIdx.Name = "txtBtnCaptionIdx"
        Me.txtBtnCaptionIdx.Size = New System.Drawing.Size(100, 26)
        Me.txtBtnCaptionIdx.TabIndex = 105
        '
        'txtPrvShowFlag
        '
        Me.txtPrvShowFlag.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPrvShowFlag.Location = New System.Drawing.Point(567, 82)
        Me.txtPrvShowFlag.Name = "txtPrvShowFlag"
        Me.txtPrvShowFlag.Size = New System.Drawing.Size(100, 26)
        Me.txtPrvShowFlag.TabIndex = 103
        '
        'txtPrvBtnBitIdx
        '
        Me.txtPrvBtnBitIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPrvBtnBitIdx.Location = New System.Drawing.Point(567, 50)
        Me.txtPrvBtnBitIdx.Name = "txtPrvBtnBitIdx"
        Me.txtPrvBtnBitIdx.Size = New System.Drawing.Size(100, 26)
        Me.txtPrvBtnBitIdx.TabIndex = 101
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label12.Location = New System.Drawing.Point(654, 117)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(127, 16)
        Me.Label12.TabIndex = 100
        Me.Label12.Text = "无数据按钮有效"
        '
        'txtDisableType
        '
        Me.txtDisableType.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtDisableType.Location = New System.Drawing.Point(783, 114)
        Me.txtDisableType.Name = "txtDisableType"
        Me.txtDisableType.Size = New System.Drawing.Size(100, 26)
        Me.txtDisableType.TabIndex = 99
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label13.Location = New System.Drawing.Point(484, 22)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(76, 16)
        Me.Label13.TabIndex = 98
        Me.Label13.Text = "按钮宽度"
        '
        'txtBtnWidth
        '
        Me.txtBtnWidth.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBtnWidth.Location = New System.Drawing.Point(567, 18)
        Me.txtBtnWidth.Name = "txtBtnWidth"
        Me.txtBtnWidth.Size = New System.Drawing.Size(100, 26)
        Me.txtBtnWidth.TabIndex = 97
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label10.Location = New System.Drawing.Point(14, 149)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(71, 16)
        Me.Label10.TabIndex = 96
        Me.Label10.Text = "FunName"
        '
        'txtFunctionName
        '
        Me.txtFunctionName.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtFunctionName.Location = New System.Drawing.Point(91, 145)
        Me.txtFunctionName.Name = "txtFunctionName"
        Me.txtFunctionName.Size = New System.Drawing.Size(360, 26)
        Me.txtFunctionName.TabIndex = 95
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.Location = New System.Drawing.Point(14, 117)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(71, 16)
        Me.Label11.TabIndex = 94
        Me.Label11.Text = "BtnName"
        '
        'txtBtnName
        '
        Me.txtBtnName.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBtnName.Location = New System.Drawing.Point(91, 114)
        Me.txtBtnName.Name = "txtBtnName"
        Me.txtBtnName.Size = New System.Drawing.Size(163, 26)
        Me.txtBtnName.TabIndex = 93
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.Location = New System.Drawing.Point(690, 54)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 16)
        Me.Label8.TabIndex = 92
        Me.Label8.Text = "PrvValIdx"
        '
        'txtPrvBtnValIdx
        '
        Me.txtPrvBtnValIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtPrvBtnValIdx.Location = New System.Drawing.Point(783, 50)
        Me.txtPrvBtnValIdx.Name = "txtPrvBtnValIdx"
        Me.txtPrvBtnValIdx.Size = New System.Drawing.Size(100, 26)
        Me.txtPrvBtnValIdx.TabIndex = 91
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.Location = New System.Drawing.Point(266, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 16)
        Me.Label9.TabIndex = 90
        Me.Label9.Text = "按钮有效"
        '
        'txtValidFlag
        '
        Me.txtValidFlag.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtValidFlag.Location = New System.Drawing.Point(351, 18)
        Me.txtValidFlag.Name = "txtValidFlag"
        Me.txtValidFlag.Size = New System.Drawing.Size(100, 26)
        Me.txtValidFlag.TabIndex = 89
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.Location = New System.Drawing.Point(31, 86)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 16)
        Me.Label6.TabIndex = 88
        Me.Label6.Text = "Title"
        '
        'txtBtnTitle
        '
        Me.txtBtnTitle.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBtnTitle.Location = New System.Drawing.Point(91, 82)
        Me.txtBtnTitle.Name = "txtBtnTitle"
        Me.txtBtnTitle.Size = New System.Drawing.Size(163, 26)
        Me.txtBtnTitle.TabIndex = 87
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.Location = New System.Drawing.Point(263, 86)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 16)
        Me.Label7.TabIndex = 86
        Me.Label7.Text = "TitleIdx"
        '
        'txtBtnTitleIdx
        '
        Me.txtBtnTitleIdx.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBtnTitleIdx.Location = New System.Drawing.Point(351, 82)
        Me.txtBtnTitleIdx.Name = "txtBtnTitleIdx"
        Me.txtBtnTitleIdx.Size = New System.Drawing.Size(100, 26)
        Me.txtBtnTitleIdx.TabIndex = 85
        '
        'txtListBtnType
        '
        Me.txtListBtnType.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtListBtnType.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtListBtnType.Location = New System.Drawing.Point(567, 114)
        Me.txtListBtnType.Name = "txtListBtnType"
        Me.txtListBtnType.Size = New System.Drawing.Size(53, 26)
        Me.txtListBtnType.TabIndex = 83
        '
        'ID
        '
        Me.ID.AutoSize = True
        Me.ID.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ID.Location = New System.Drawing.Point(31, 22)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(53, 16)
        Me.ID.TabIndex = 82
        Me.ID.Text = "BtnID"
        '
        'txtFormListBtnID
        '
        Me.txtFormListBtnID.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtFormListBtnID.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtFormListBtnID.Location = New System.Drawing.Point(91, 18)
        Me.txtFormListBtnID.Name = "txtFormListBtnID"
        Me.txtFormListBtnID.Size = New System.Drawing.Size(163, 26)
        Me.txtFormListBtnID.TabIndex = 81
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label20.Location = New System.Drawing.Point(14, 181)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(71, 16)
        Me.Label20.TabIndex = 114
        Me.Label20.Text = "BtnNote"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label21.Location = New System.Drawing.Point(14, 54)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(71, 16)
        Me.Label21.TabIndex = 112
        Me.Label21.Text = "Caption"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label16.Location = New System.Drawing.Point(699, 22)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(80, 16)
        Me.Label16.TabIndex = 110
        Me.Label16.Text = "MatchIdx"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label14.Location = New System.Drawing.Point(456, 86)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(107, 16)
        Me.Label14.TabIndex = 104
        Me.Label14.Text = "PrvShowFlag"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.Location = New System.Drawing.Point(473, 54)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(89, 16)
        Me.Label15.TabIndex = 102
        Me.Label15.Text = "PrvBitIdx"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.BtnJSDeleteMulti)
        Me.TabPage1.Controls.Add(Me.BtnJSFrame)
        Me.TabPage1.Controls.Add(Me.BtnJSDelete)
        Me.TabPage1.Controls.Add(Me.BtnJSNewParaID)
        Me.TabPage1.Controls.Add(Me.BtnJSSingleParaID)
        Me.TabPage1.Controls.Add(Me.BtnEdit)
        Me.TabPage1.Controls.Add(Me.BtnJSNew)
        Me.TabPage1.Controls.Add(Me.BtnJSMulti)
        Me.TabPage1.Controls.Add(Me.BtnJSSingle)
        Me.TabPage1.Controls.Add(Me.txtFunctionBody)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1141, 436)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "客户端代码"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'BtnJSDeleteMulti
        '
        Me.BtnJSDeleteMulti.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnJSDeleteMulti.BackColor = System.Drawing.Color.Cyan
        Me.BtnJSDeleteMulti.Location = New System.Drawing.Point(312, 404)
        Me.BtnJSDeleteMulti.Name = "BtnJSDeleteMulti"
        Me.BtnJSDeleteMulti.Size = New System.Drawing.Size(124, 27)
        Me.BtnJSDeleteMulti.TabIndex = 61
        Me.BtnJSDeleteMulti.Text = "例: 删除按钮(多选)"
        Me.BtnJSDeleteMulti.UseVisualStyleBackColor = False
        '
        'BtnJSFrame
        '
        Me.BtnJSFrame.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnJSFrame.BackColor = System.Drawing.Color.Cyan
        Me.BtnJSFrame.Location = New System.Drawing.Point(597, 404)
        Me.BtnJSFrame.Name = "BtnJSFrame"
        Me.BtnJSFrame.Size = New System.Drawing.Size(124, 27)
        Me.BtnJSFrame.TabIndex = 60
        Me.BtnJSFrame.Text = "例: JS(Frame)"
        Me.BtnJSFrame.UseVisualStyleBackColor = False
        '
        'BtnJSDelete
        '
        Me.BtnJSDelete.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnJSDelete.BackColor = System.Drawing.Color.Cyan
        Me.BtnJSDelete.Location = New System.Drawing.Point(312, 371)
        Me.BtnJSDelete.Name = "BtnJSDelete"
        Me.BtnJSDelete.Size = New System.Drawing.Size(124, 27)
        Me.BtnJSDelete.TabIndex = 59
        Me.BtnJSDelete.Text = "例: 删除按钮(单选)"
        Me.BtnJSDelete.UseVisualStyleBackColor = False
        '
        'BtnJSNewParaID
        '
        Me.BtnJSNewParaID.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnJSNewParaID.BackColor = System.Drawing.Color.Cyan
        Me.BtnJSNewParaID.Location = New System.Drawing.Point(597, 371)
        Me.BtnJSNewParaID.Name = "BtnJSNewParaID"
        Me.BtnJSNewParaID.Size = New System.Drawing.Size(124, 27)
        Me.BtnJSNewParaID.TabIndex = 58
        Me.BtnJSNewParaID.Text = "例: JS(输入,新增)"
        Me.BtnJSNewParaID.UseVisualStyleBackColor = False
        '
        'BtnJSSingleParaID
        '
        Me.BtnJSSingleParaID.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnJSSingleParaID.BackColor = System.Drawing.Color.Cyan
        Me.BtnJSSingleParaID.Location = New System.Drawing.Point(10, 404)
        Me.BtnJSSingleParaID.Name = "BtnJSSingleParaID"
        Me.BtnJSSingleParaID.Size = New System.Drawing.Size(141, 27)
        Me.BtnJSSingleParaID.TabIndex = 57
        Me.BtnJSSingleParaID.Text = "例: JS(单选,参数ID)"
        Me.BtnJSSingleParaID.UseVisualStyleBackColor = False
        '
        'BtnEdit
        '
        Me.BtnEdit.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnEdit.BackColor = System.Drawing.Color.Cyan
        Me.BtnEdit.Location = New System.Drawing.Point(454, 404)
        Me.BtnEdit.Name = "BtnEdit"
        Me.BtnEdit.Size = New System.Drawing.Size(125, 27)
        Me.BtnEdit.TabIndex = 56
        Me.BtnEdit.Text = "例: JS(一览,修改)"
        Me.BtnEdit.UseVisualStyleBackColor = False
        '
        'BtnJSNew
        '
        Me.BtnJSNew.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnJSNew.BackColor = System.Drawing.Color.Cyan
        Me.BtnJSNew.Location = New System.Drawing.Point(454, 371)
        Me.BtnJSNew.Name = "BtnJSNew"
        Me.BtnJSNew.Size = New System.Drawing.Size(125, 27)
        Me.BtnJSNew.TabIndex = 55
        Me.BtnJSNew.Text = "例: JS(一览,新增)"
        Me.BtnJSNew.UseVisualStyleBackColor = False
        '
        'BtnJSMulti
        '
        Me.BtnJSMulti.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnJSMulti.BackColor = System.Drawing.Color.Cyan
        Me.BtnJSMulti.Location = New System.Drawing.Point(170, 371)
        Me.BtnJSMulti.Name = "BtnJSMulti"
        Me.BtnJSMulti.Size = New System.Drawing.Size(124, 27)
        Me.BtnJSMulti.TabIndex = 54
        Me.BtnJSMulti.Text = "例: JS(多选)"
        Me.BtnJSMulti.UseVisualStyleBackColor = False
        '
        'BtnJSSingle
        '
        Me.BtnJSSingle.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnJSSingle.BackColor = System.Drawing.Color.Cyan
        Me.BtnJSSingle.Location = New System.Drawing.Point(10, 371)
        Me.BtnJSSingle.Name = "BtnJSSingle"
        Me.BtnJSSingle.Size = New System.Drawing.Size(142, 27)
        Me.BtnJSSingle.TabIndex = 53
        Me.BtnJSSingle.Text = "例: JS(单选,表格ID)"
        Me.BtnJSSingle.UseVisualStyleBackColor = False
        '
        'txtFunctionBody
        '
        Me.txtFunctionBody.AcceptsTab = True
        Me.txtFunctionBody.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtFunctionBody.AutoWordSelection = True
        Me.txtFunctionBody.Location = New System.Drawing.Point(7, 6)
        Me.txtFunctionBody.Name = "txtFunctionBody"
        Me.txtFunctionBody.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.txtFunctionBody.Size = New System.Drawing.Size(1133, 360)
        Me.txtFunctionBody.TabIndex = 44
        Me.txtFunctionBody.TabStop = False
        Me.txtFunctionBody.Text = resources.GetString("txtFunctionBody.Text")
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.BtnVBMulti)
        Me.TabPage2.Controls.Add(Me.BtnVBSingle)
        Me.TabPage2.Controls.Add(Me.txtServerBody)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1141, 436)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "服务端代码"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'BtnVBMulti
        '
        Me.BtnVBMulti.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnVBMulti.BackColor = System.Drawing.Color.Cyan
        Me.BtnVBMulti.Location = New System.Drawing.Point(117, 407)
        Me.BtnVBMulti.Name = "BtnVBMulti"
        Me.BtnVBMulti.Size = New System.Drawing.Size(91, 30)
        Me.BtnVBMulti.TabIndex = 56
        Me.BtnVBMulti.Text = "例: VB(多选)"
        Me.BtnVBMulti.UseVisualStyleBackColor = False
        '
        'BtnVBSingle
        '
        Me.BtnVBSingle.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnVBSingle.BackColor = System.Drawing.Color.Cyan
        Me.BtnVBSingle.Location = New System.Drawing.Point(6, 407)
        Me.BtnVBSingle.Name = "BtnVBSingle"
        Me.BtnVBSingle.Size = New System.Drawing.Size(91, 30)
        Me.BtnVBSingle.TabIndex = 55
        Me.BtnVBSingle.Text = "例: VB(单选)"
        Me.BtnVBSingle.UseVisualStyleBackColor = False
        '
        'txtServerBody
        '
        Me.txtServerBody.AcceptsTab = True
        Me.txtServerBody.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtServerBody.AutoWordSelection = True
        Me.txtServerBody.Location = New System.Drawing.Point(6, 6)
        Me.txtServerBody.Name = "txtServerBody"
        Me.txtServerBody.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.txtServerBody.Size = New System.Drawing.Size(1137, 395)
        Me.txtServerBody.TabIndex = 45
        Me.txtServerBody.TabStop = False
        Me.txtServerBody.Text = resources.GetString("txtServerBody.Text")
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.BtnVisCode)
        Me.TabPage3.Controls.Add(Me.txtVisibleBody)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1141, 436)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "是否显示代码"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'BtnVisCode
        '
        Me.BtnVisCode.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnVisCode.BackColor = System.Drawing.Color.Cyan
        Me.BtnVisCode.Location = New System.Drawing.Point(6, 409)
        Me.BtnVisCode.Name = "BtnVisCode"
        Me.BtnVisCode.Size = New System.Drawing.Size(91, 30)
        Me.BtnVisCode.TabIndex = 56
        Me.BtnVisCode.Text = "例: Code"
        Me.BtnVisCode.UseVisualStyleBackColor = False
        '
        'txtVisibleBody
        '
        Me.txtVisibleBody.AcceptsTab = True
        Me.txtVisibleBody.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtVisibleBody.AutoWordSelection = True
        Me.txtVisibleBody.Location = New System.Drawing.Point(6, 6)
        Me.txtVisibleBody.Name = "txtVisibleBody"
        Me.txtVisibleBody.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.txtVisibleBody.Size = New System.Drawing.Size(1134, 399)
        Me.txtVisibleBody.TabIndex = 46
        Me.txtVisibleBody.TabStop = False
        Me.txtVisibleBody.Text = resources.GetString("txtVisibleBody.Text")
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.RichTextBox1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1141, 436)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "使用帮助"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.RichTextBox1.Location = New System.Drawing.Point(6, 6)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(1134, 423)
        Me.RichTextBox1.TabIndex = 52
        Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.BtnSave.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnSave.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnSave.Location = New System.Drawing.Point(990, 48)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(150, 30)
        Me.BtnSave.TabIndex = 52
        Me.BtnSave.Text = "保存代码"
        Me.BtnSave.UseVisualStyleBackColor = False
        '
        'frmExecCode
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(1152, 594)
        Me.Controls.Add(Me.BtnRunning)
        Me.Controls.Add(Me.BtnCompile)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.ssTab)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPara3)
        Me.Controls.Add(Me.txtError)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPara2)
        Me.Controls.Add(Me.txtPara1)
        Me.Name = "frmExecCode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "动态代码调试器"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ssTab.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BtnCompile As System.Windows.Forms.Button
    Friend WithEvents txtPara1 As System.Windows.Forms.TextBox
    Friend WithEvents txtPara2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnRunning As System.Windows.Forms.Button
    Friend WithEvents txtError As System.Windows.Forms.RichTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPara3 As System.Windows.Forms.TextBox
    Friend WithEvents ssTab As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtServerBody As System.Windows.Forms.RichTextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents txtVisibleBody As System.Windows.Forms.RichTextBox
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents txtFunctionBody As System.Windows.Forms.RichTextBox

    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtOrderIdx As System.Windows.Forms.TextBox
    Friend WithEvents txtBtnNote As System.Windows.Forms.TextBox
    Friend WithEvents txtBtnCaption As System.Windows.Forms.TextBox
    Friend WithEvents txtMatchIdx As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtPrvLockType As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtBtnCaptionIdx As System.Windows.Forms.TextBox
    Friend WithEvents txtPrvShowFlag As System.Windows.Forms.TextBox
    Friend WithEvents txtPrvBtnBitIdx As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtDisableType As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtBtnWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtFunctionName As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtBtnName As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtPrvBtnValIdx As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtValidFlag As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtBtnTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtBtnTitleIdx As System.Windows.Forms.TextBox
    Friend WithEvents txtListBtnType As System.Windows.Forms.TextBox
    Friend WithEvents ID As System.Windows.Forms.Label
    Friend WithEvents txtFormListBtnID As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents BtnJSSingle As System.Windows.Forms.Button
    Friend WithEvents BtnJSMulti As System.Windows.Forms.Button
    Friend WithEvents BtnVBMulti As System.Windows.Forms.Button
    Friend WithEvents BtnVBSingle As System.Windows.Forms.Button
    Friend WithEvents BtnEdit As System.Windows.Forms.Button
    Friend WithEvents BtnJSNew As System.Windows.Forms.Button
    Friend WithEvents BtnJSSingleParaID As System.Windows.Forms.Button
    Friend WithEvents BtnJSNewParaID As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtInnerIdx As System.Windows.Forms.TextBox
    Friend WithEvents lblAjaxIdx As System.Windows.Forms.Label
    Friend WithEvents BtnJSDelete As System.Windows.Forms.Button
    Friend WithEvents BtnJSFrame As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtNewShowFlag As System.Windows.Forms.TextBox
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents BtnJSDeleteMulti As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtBtnImg As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtBtnMenuType As System.Windows.Forms.TextBox
    Friend WithEvents BtnPrv As System.Windows.Forms.Button
    Friend WithEvents BtnVisCode As System.Windows.Forms.Button
End Class
