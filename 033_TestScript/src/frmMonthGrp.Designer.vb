<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMonthGrp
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
        Me.BtnScriptBef = New System.Windows.Forms.Button()
        Me.lvListview = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'BtnScriptBef
        '
        Me.BtnScriptBef.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnScriptBef.BackColor = System.Drawing.Color.MediumSpringGreen
        Me.BtnScriptBef.Location = New System.Drawing.Point(3, 519)
        Me.BtnScriptBef.Name = "BtnScriptBef"
        Me.BtnScriptBef.Size = New System.Drawing.Size(157, 30)
        Me.BtnScriptBef.TabIndex = 57
        Me.BtnScriptBef.Text = "动态代码"
        Me.BtnScriptBef.UseVisualStyleBackColor = False
        '
        'lvListview
        '
        Me.lvListview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvListview.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lvListview.FullRowSelect = True
        Me.lvListview.GridLines = True
        Me.lvListview.Location = New System.Drawing.Point(3, 12)
        Me.lvListview.Name = "lvListview"
        Me.lvListview.Size = New System.Drawing.Size(854, 501)
        Me.lvListview.TabIndex = 56
        Me.lvListview.UseCompatibleStateImageBehavior = False
        Me.lvListview.View = System.Windows.Forms.View.Details
        '
        'frmMonthGrp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(860, 554)
        Me.Controls.Add(Me.BtnScriptBef)
        Me.Controls.Add(Me.lvListview)
        Me.Name = "frmMonthGrp"
        Me.Text = "frmMonthGrp"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnScriptBef As System.Windows.Forms.Button
    Friend WithEvents lvListview As System.Windows.Forms.ListView
End Class
