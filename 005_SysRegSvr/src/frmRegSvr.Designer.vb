<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegSvr
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnReg As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtUseBranch As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboRegType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtUseUser As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ChkLocalNet As System.Windows.Forms.CheckBox
    Friend WithEvents txtLocalNet As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtDBSvrURL As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtHWReg As System.Windows.Forms.TextBox
    Friend WithEvents cboSvrType As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents BtnTest As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUseDay As System.Windows.Forms.TextBox
    Friend WithEvents chkLocal As System.Windows.Forms.CheckBox
    Friend WithEvents txtCompanyID As System.Windows.Forms.TextBox

    '注意: 以下过程为 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegSvr))
        Me.BtnReg = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtnTest = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cboSvrType = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtDBSvrURL = New System.Windows.Forms.TextBox()
        Me.txtUseBranch = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboRegType = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.txtCompanyID = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtUseUser = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ChkLocalNet = New System.Windows.Forms.CheckBox()
        Me.txtLocalNet = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtHWReg = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtUseDay = New System.Windows.Forms.TextBox()
        Me.chkLocal = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnReg
        '
        Me.BtnReg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnReg.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnReg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnReg.Location = New System.Drawing.Point(136, 194)
        Me.BtnReg.Name = "BtnReg"
        Me.BtnReg.Size = New System.Drawing.Size(94, 28)
        Me.BtnReg.TabIndex = 0
        Me.BtnReg.Text = "注册"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtnTest)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.cboSvrType)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.txtDBSvrURL)
        Me.GroupBox1.Controls.Add(Me.txtUseBranch)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.BtnReg)
        Me.GroupBox1.Controls.Add(Me.cboRegType)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.txtCompanyID)
        Me.GroupBox1.Controls.Add(Me.chkLocal)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Red
        Me.GroupBox1.Location = New System.Drawing.Point(12, 39)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(354, 246)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "条件: 1.数据库服务器安装系统 2.当前在线"
        '
        'BtnTest
        '
        Me.BtnTest.BackColor = System.Drawing.SystemColors.Window
        Me.BtnTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnTest.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnTest.ForeColor = System.Drawing.Color.Red
        Me.BtnTest.Location = New System.Drawing.Point(317, 160)
        Me.BtnTest.Name = "BtnTest"
        Me.BtnTest.Size = New System.Drawing.Size(22, 22)
        Me.BtnTest.TabIndex = 58
        Me.BtnTest.Text = "测"
        Me.BtnTest.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(76, 56)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(68, 14)
        Me.Label13.TabIndex = 56
        Me.Label13.Text = "服 务 器"
        '
        'cboSvrType
        '
        Me.cboSvrType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSvrType.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cboSvrType.Location = New System.Drawing.Point(154, 52)
        Me.cboSvrType.Name = "cboSvrType"
        Me.cboSvrType.Size = New System.Drawing.Size(183, 22)
        Me.cboSvrType.TabIndex = 55
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(76, 139)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(252, 12)
        Me.Label11.TabIndex = 47
        Me.Label11.Text = "数据库服务器验证地址（注意是否带端口）"
        '
        'txtDBSvrURL
        '
        Me.txtDBSvrURL.Location = New System.Drawing.Point(79, 162)
        Me.txtDBSvrURL.MaxLength = 0
        Me.txtDBSvrURL.Name = "txtDBSvrURL"
        Me.txtDBSvrURL.Size = New System.Drawing.Size(232, 21)
        Me.txtDBSvrURL.TabIndex = 48
        Me.txtDBSvrURL.Text = "http://localhost/ObneNiaWeb"
        '
        'txtUseBranch
        '
        Me.txtUseBranch.Location = New System.Drawing.Point(154, 107)
        Me.txtUseBranch.MaxLength = 4
        Me.txtUseBranch.Name = "txtUseBranch"
        Me.txtUseBranch.Size = New System.Drawing.Size(72, 21)
        Me.txtUseBranch.TabIndex = 35
        Me.txtUseBranch.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(232, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 14)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "(个)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(76, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 14)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "分公司数"
        '
        'cboRegType
        '
        Me.cboRegType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRegType.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cboRegType.Location = New System.Drawing.Point(154, 24)
        Me.cboRegType.Name = "cboRegType"
        Me.cboRegType.Size = New System.Drawing.Size(183, 22)
        Me.cboRegType.TabIndex = 26
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(76, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 14)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "注册类型"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(76, 84)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 14)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "公司编号"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(20, 26)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(42, 136)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'txtCompanyID
        '
        Me.txtCompanyID.Location = New System.Drawing.Point(154, 80)
        Me.txtCompanyID.MaxLength = 4
        Me.txtCompanyID.Name = "txtCompanyID"
        Me.txtCompanyID.Size = New System.Drawing.Size(73, 21)
        Me.txtCompanyID.TabIndex = 46
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("宋体", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(142, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(110, 24)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "软件注册"
        Me.Label5.UseMnemonic = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(621, 90)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 14)
        Me.Label8.TabIndex = 43
        Me.Label8.Text = "(人)"
        Me.Label8.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(459, 90)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(67, 14)
        Me.Label9.TabIndex = 42
        Me.Label9.Text = "使用人数"
        Me.Label9.Visible = False
        '
        'txtUseUser
        '
        Me.txtUseUser.Location = New System.Drawing.Point(527, 88)
        Me.txtUseUser.MaxLength = 4
        Me.txtUseUser.Name = "txtUseUser"
        Me.txtUseUser.Size = New System.Drawing.Size(92, 21)
        Me.txtUseUser.TabIndex = 41
        Me.txtUseUser.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtUseUser.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(527, 116)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(38, 14)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "IP头"
        Me.Label10.Visible = False
        '
        'ChkLocalNet
        '
        Me.ChkLocalNet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkLocalNet.Location = New System.Drawing.Point(463, 116)
        Me.ChkLocalNet.Name = "ChkLocalNet"
        Me.ChkLocalNet.Size = New System.Drawing.Size(74, 18)
        Me.ChkLocalNet.TabIndex = 35
        Me.ChkLocalNet.Text = "局域网"
        Me.ChkLocalNet.Visible = False
        '
        'txtLocalNet
        '
        Me.txtLocalNet.BackColor = System.Drawing.SystemColors.Window
        Me.txtLocalNet.Location = New System.Drawing.Point(567, 114)
        Me.txtLocalNet.MaxLength = 0
        Me.txtLocalNet.Name = "txtLocalNet"
        Me.txtLocalNet.Size = New System.Drawing.Size(52, 21)
        Me.txtLocalNet.TabIndex = 36
        Me.txtLocalNet.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label12.Location = New System.Drawing.Point(14, 309)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 14)
        Me.Label12.TabIndex = 45
        Me.Label12.Text = "注册码"
        '
        'txtHWReg
        '
        Me.txtHWReg.Location = New System.Drawing.Point(12, 331)
        Me.txtHWReg.MaxLength = 0
        Me.txtHWReg.Multiline = True
        Me.txtHWReg.Name = "txtHWReg"
        Me.txtHWReg.Size = New System.Drawing.Size(386, 66)
        Me.txtHWReg.TabIndex = 44
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(605, 147)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 14)
        Me.Label4.TabIndex = 57
        Me.Label4.Text = "(天)"
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(449, 147)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 14)
        Me.Label3.TabIndex = 56
        Me.Label3.Text = "使用期限"
        Me.Label3.Visible = False
        '
        'txtUseDay
        '
        Me.txtUseDay.Location = New System.Drawing.Point(527, 144)
        Me.txtUseDay.MaxLength = 4
        Me.txtUseDay.Name = "txtUseDay"
        Me.txtUseDay.Size = New System.Drawing.Size(72, 21)
        Me.txtUseDay.TabIndex = 55
        Me.txtUseDay.Text = "365"
        Me.txtUseDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtUseDay.Visible = False
        '
        'chkLocal
        '
        Me.chkLocal.AutoSize = True
        Me.chkLocal.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.chkLocal.ForeColor = System.Drawing.Color.Blue
        Me.chkLocal.Location = New System.Drawing.Point(26, 164)
        Me.chkLocal.Name = "chkLocal"
        Me.chkLocal.Size = New System.Drawing.Size(50, 16)
        Me.chkLocal.TabIndex = 59
        Me.chkLocal.Text = "本机"
        Me.chkLocal.UseVisualStyleBackColor = True
        '
        'frmRegSvr
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(379, 299)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtUseDay)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtHWReg)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtUseUser)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ChkLocalNet)
        Me.Controls.Add(Me.txtLocalNet)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRegSvr"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CargoWeb 软件注册"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
