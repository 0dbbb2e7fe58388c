<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompareFormList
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.左列表数据库 = New System.Windows.Forms.Label
        Me.BtnConn = New System.Windows.Forms.Button
        Me.txtConnCompare = New System.Windows.Forms.TextBox
        Me.txtConn = New System.Windows.Forms.TextBox
        Me.cboForm = New System.Windows.Forms.ListBox
        Me.cboFormCompare = New System.Windows.Forms.ListBox
        Me.chkBtn = New System.Windows.Forms.CheckBox
        Me.lblRows = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(6, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 16)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "右列表数据库"
        '
        '左列表数据库
        '
        Me.左列表数据库.AutoSize = True
        Me.左列表数据库.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.左列表数据库.ForeColor = System.Drawing.Color.Blue
        Me.左列表数据库.Location = New System.Drawing.Point(6, 10)
        Me.左列表数据库.Name = "左列表数据库"
        Me.左列表数据库.Size = New System.Drawing.Size(110, 16)
        Me.左列表数据库.TabIndex = 46
        Me.左列表数据库.Text = "左列表数据库"
        '
        'BtnConn
        '
        Me.BtnConn.Location = New System.Drawing.Point(764, 32)
        Me.BtnConn.Name = "BtnConn"
        Me.BtnConn.Size = New System.Drawing.Size(76, 23)
        Me.BtnConn.TabIndex = 45
        Me.BtnConn.Text = "Connect"
        Me.BtnConn.UseVisualStyleBackColor = True
        '
        'txtConnCompare
        '
        Me.txtConnCompare.Location = New System.Drawing.Point(119, 32)
        Me.txtConnCompare.Name = "txtConnCompare"
        Me.txtConnCompare.Size = New System.Drawing.Size(627, 21)
        Me.txtConnCompare.TabIndex = 44
        '
        'txtConn
        '
        Me.txtConn.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtConn.Location = New System.Drawing.Point(119, 5)
        Me.txtConn.Name = "txtConn"
        Me.txtConn.Size = New System.Drawing.Size(627, 21)
        Me.txtConn.TabIndex = 43
        '
        'cboForm
        '
        Me.cboForm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboForm.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cboForm.FormattingEnabled = True
        Me.cboForm.ItemHeight = 16
        Me.cboForm.Location = New System.Drawing.Point(9, 59)
        Me.cboForm.Name = "cboForm"
        Me.cboForm.Size = New System.Drawing.Size(372, 500)
        Me.cboForm.TabIndex = 68
        '
        'cboFormCompare
        '
        Me.cboFormCompare.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboFormCompare.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cboFormCompare.FormattingEnabled = True
        Me.cboFormCompare.ItemHeight = 16
        Me.cboFormCompare.Location = New System.Drawing.Point(477, 61)
        Me.cboFormCompare.Name = "cboFormCompare"
        Me.cboFormCompare.Size = New System.Drawing.Size(372, 500)
        Me.cboFormCompare.TabIndex = 69
        '
        'chkBtn
        '
        Me.chkBtn.AutoSize = True
        Me.chkBtn.Font = New System.Drawing.Font("宋体", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkBtn.ForeColor = System.Drawing.Color.Blue
        Me.chkBtn.Location = New System.Drawing.Point(382, 566)
        Me.chkBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.chkBtn.Name = "chkBtn"
        Me.chkBtn.Size = New System.Drawing.Size(242, 19)
        Me.chkBtn.TabIndex = 73
        Me.chkBtn.Text = "仅显示有设置按钮的FormList"
        Me.chkBtn.UseVisualStyleBackColor = True
        '
        'lblRows
        '
        Me.lblRows.AutoSize = True
        Me.lblRows.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblRows.ForeColor = System.Drawing.Color.Blue
        Me.lblRows.Location = New System.Drawing.Point(66, 569)
        Me.lblRows.Name = "lblRows"
        Me.lblRows.Size = New System.Drawing.Size(110, 16)
        Me.lblRows.TabIndex = 74
        Me.lblRows.Text = "右列表数据库"
        '
        'frmCompareFormList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(855, 587)
        Me.Controls.Add(Me.lblRows)
        Me.Controls.Add(Me.chkBtn)
        Me.Controls.Add(Me.cboFormCompare)
        Me.Controls.Add(Me.cboForm)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.左列表数据库)
        Me.Controls.Add(Me.BtnConn)
        Me.Controls.Add(Me.txtConnCompare)
        Me.Controls.Add(Me.txtConn)
        Me.Name = "frmCompareFormList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCompareFormList"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents 左列表数据库 As System.Windows.Forms.Label
    Friend WithEvents BtnConn As System.Windows.Forms.Button
    Friend WithEvents txtConnCompare As System.Windows.Forms.TextBox
    Friend WithEvents txtConn As System.Windows.Forms.TextBox
    Friend WithEvents cboForm As System.Windows.Forms.ListBox
    Friend WithEvents cboFormCompare As System.Windows.Forms.ListBox
    Friend WithEvents chkBtn As System.Windows.Forms.CheckBox
    Friend WithEvents lblRows As System.Windows.Forms.Label
End Class
