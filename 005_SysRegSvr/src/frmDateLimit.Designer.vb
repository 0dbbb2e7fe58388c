<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDateLimit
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
        Me.dtDateTo = New System.Windows.Forms.DateTimePicker()
        Me.txtCurrentDate = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDays = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnSet = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtInitDate = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtInitMakeDate = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'dtDateTo
        '
        Me.dtDateTo.CustomFormat = ""
        Me.dtDateTo.Location = New System.Drawing.Point(142, 47)
        Me.dtDateTo.Name = "dtDateTo"
        Me.dtDateTo.Size = New System.Drawing.Size(147, 21)
        Me.dtDateTo.TabIndex = 0
        '
        'txtCurrentDate
        '
        Me.txtCurrentDate.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtCurrentDate.Location = New System.Drawing.Point(142, 12)
        Me.txtCurrentDate.MaxLength = 4
        Me.txtCurrentDate.Name = "txtCurrentDate"
        Me.txtCurrentDate.ReadOnly = True
        Me.txtCurrentDate.Size = New System.Drawing.Size(147, 21)
        Me.txtCurrentDate.TabIndex = 37
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(64, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 14)
        Me.Label7.TabIndex = 36
        Me.Label7.Text = "当前日期"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(64, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 14)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "使用时间"
        '
        'txtDays
        '
        Me.txtDays.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtDays.Location = New System.Drawing.Point(142, 82)
        Me.txtDays.MaxLength = 4
        Me.txtDays.Name = "txtDays"
        Me.txtDays.ReadOnly = True
        Me.txtDays.Size = New System.Drawing.Size(147, 21)
        Me.txtDays.TabIndex = 48
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(64, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 14)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "限制期限"
        '
        'BtnSet
        '
        Me.BtnSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnSet.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnSet.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnSet.Location = New System.Drawing.Point(142, 189)
        Me.BtnSet.Name = "BtnSet"
        Me.BtnSet.Size = New System.Drawing.Size(94, 28)
        Me.BtnSet.TabIndex = 50
        Me.BtnSet.Text = "设置"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(64, 122)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 14)
        Me.Label3.TabIndex = 51
        Me.Label3.Text = "之前限定"
        '
        'txtInitDate
        '
        Me.txtInitDate.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtInitDate.Location = New System.Drawing.Point(142, 117)
        Me.txtInitDate.MaxLength = 4
        Me.txtInitDate.Name = "txtInitDate"
        Me.txtInitDate.ReadOnly = True
        Me.txtInitDate.Size = New System.Drawing.Size(147, 21)
        Me.txtInitDate.TabIndex = 52
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(64, 157)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 14)
        Me.Label4.TabIndex = 53
        Me.Label4.Text = "之前操作"
        '
        'txtInitMakeDate
        '
        Me.txtInitMakeDate.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtInitMakeDate.Location = New System.Drawing.Point(142, 152)
        Me.txtInitMakeDate.MaxLength = 4
        Me.txtInitMakeDate.Name = "txtInitMakeDate"
        Me.txtInitMakeDate.ReadOnly = True
        Me.txtInitMakeDate.Size = New System.Drawing.Size(147, 21)
        Me.txtInitMakeDate.TabIndex = 54
        '
        'frmDateLimit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(356, 240)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtInitMakeDate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtInitDate)
        Me.Controls.Add(Me.BtnSet)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDays)
        Me.Controls.Add(Me.txtCurrentDate)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.dtDateTo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDateLimit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "软件使用日期限定设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtCurrentDate As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDays As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnSet As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtInitDate As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtInitMakeDate As System.Windows.Forms.TextBox
End Class
