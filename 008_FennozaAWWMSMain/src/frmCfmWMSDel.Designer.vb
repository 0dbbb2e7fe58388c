<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCfmWMSDel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCfmWMSDel))
        Me.btnCanAll = New System.Windows.Forms.Button()
        Me.btnDelProduce = New System.Windows.Forms.Button()
        Me.btnDelInventory = New System.Windows.Forms.Button()
        Me.btnDelOutSale = New System.Windows.Forms.Button()
        Me.btnDelProcess = New System.Windows.Forms.Button()
        Me.btnDelAccMakeRPT = New System.Windows.Forms.Button()
        Me.btnDelAccMove = New System.Windows.Forms.Button()
        Me.btnDelInPreMain = New System.Windows.Forms.Button()
        Me.btnDelPackage = New System.Windows.Forms.Button()
        Me.btnDelAccStkDtl = New System.Windows.Forms.Button()
        Me.btnDelWhIn = New System.Windows.Forms.Button()
        Me.btnDelWhOut = New System.Windows.Forms.Button()
        Me.btnDelInStk = New System.Windows.Forms.Button()
        Me.btnDelOutPreMain = New System.Windows.Forms.Button()
        Me.btnDelAllIn = New System.Windows.Forms.Button()
        Me.btnDelAllOut = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCanAll
        '
        Me.btnCanAll.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.dataadd64
        Me.btnCanAll.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCanAll.Location = New System.Drawing.Point(7, 17)
        Me.btnCanAll.Name = "btnCanAll"
        Me.btnCanAll.Size = New System.Drawing.Size(109, 106)
        Me.btnCanAll.TabIndex = 1
        Me.btnCanAll.Tag = "12"
        Me.btnCanAll.Text = "清理所有"
        Me.btnCanAll.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCanAll.UseVisualStyleBackColor = True
        '
        'btnDelProduce
        '
        Me.btnDelProduce.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelProduce.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelProduce.Location = New System.Drawing.Point(122, 17)
        Me.btnDelProduce.Name = "btnDelProduce"
        Me.btnDelProduce.Size = New System.Drawing.Size(109, 106)
        Me.btnDelProduce.TabIndex = 2
        Me.btnDelProduce.Tag = "1"
        Me.btnDelProduce.Text = "清理加工单"
        Me.btnDelProduce.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelProduce.UseVisualStyleBackColor = True
        '
        'btnDelInventory
        '
        Me.btnDelInventory.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelInventory.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelInventory.Location = New System.Drawing.Point(237, 17)
        Me.btnDelInventory.Name = "btnDelInventory"
        Me.btnDelInventory.Size = New System.Drawing.Size(109, 106)
        Me.btnDelInventory.TabIndex = 3
        Me.btnDelInventory.Tag = "3"
        Me.btnDelInventory.Text = "清理盘点单"
        Me.btnDelInventory.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelInventory.UseVisualStyleBackColor = True
        '
        'btnDelOutSale
        '
        Me.btnDelOutSale.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelOutSale.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelOutSale.Location = New System.Drawing.Point(352, 17)
        Me.btnDelOutSale.Name = "btnDelOutSale"
        Me.btnDelOutSale.Size = New System.Drawing.Size(109, 106)
        Me.btnDelOutSale.TabIndex = 4
        Me.btnDelOutSale.Tag = "4"
        Me.btnDelOutSale.Text = "清理销售出库单"
        Me.btnDelOutSale.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelOutSale.UseVisualStyleBackColor = True
        '
        'btnDelProcess
        '
        Me.btnDelProcess.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelProcess.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelProcess.Location = New System.Drawing.Point(467, 17)
        Me.btnDelProcess.Name = "btnDelProcess"
        Me.btnDelProcess.Size = New System.Drawing.Size(109, 106)
        Me.btnDelProcess.TabIndex = 5
        Me.btnDelProcess.Tag = "5"
        Me.btnDelProcess.Text = "清理货品转换单"
        Me.btnDelProcess.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelProcess.UseVisualStyleBackColor = True
        '
        'btnDelAccMakeRPT
        '
        Me.btnDelAccMakeRPT.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelAccMakeRPT.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelAccMakeRPT.Location = New System.Drawing.Point(7, 129)
        Me.btnDelAccMakeRPT.Name = "btnDelAccMakeRPT"
        Me.btnDelAccMakeRPT.Size = New System.Drawing.Size(109, 106)
        Me.btnDelAccMakeRPT.TabIndex = 6
        Me.btnDelAccMakeRPT.Tag = "7"
        Me.btnDelAccMakeRPT.Text = "清理库租单"
        Me.btnDelAccMakeRPT.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelAccMakeRPT.UseVisualStyleBackColor = True
        '
        'btnDelAccMove
        '
        Me.btnDelAccMove.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelAccMove.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelAccMove.Location = New System.Drawing.Point(122, 129)
        Me.btnDelAccMove.Name = "btnDelAccMove"
        Me.btnDelAccMove.Size = New System.Drawing.Size(109, 106)
        Me.btnDelAccMove.TabIndex = 7
        Me.btnDelAccMove.Tag = "8"
        Me.btnDelAccMove.Text = "清理移仓单"
        Me.btnDelAccMove.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelAccMove.UseVisualStyleBackColor = True
        '
        'btnDelInPreMain
        '
        Me.btnDelInPreMain.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelInPreMain.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelInPreMain.Location = New System.Drawing.Point(237, 129)
        Me.btnDelInPreMain.Name = "btnDelInPreMain"
        Me.btnDelInPreMain.Size = New System.Drawing.Size(109, 106)
        Me.btnDelInPreMain.TabIndex = 8
        Me.btnDelInPreMain.Tag = "9"
        Me.btnDelInPreMain.Text = "清理入库单"
        Me.btnDelInPreMain.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelInPreMain.UseVisualStyleBackColor = True
        '
        'btnDelPackage
        '
        Me.btnDelPackage.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelPackage.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelPackage.Location = New System.Drawing.Point(352, 129)
        Me.btnDelPackage.Name = "btnDelPackage"
        Me.btnDelPackage.Size = New System.Drawing.Size(109, 106)
        Me.btnDelPackage.TabIndex = 9
        Me.btnDelPackage.Tag = "10"
        Me.btnDelPackage.Text = "清理包装"
        Me.btnDelPackage.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelPackage.UseVisualStyleBackColor = True
        '
        'btnDelAccStkDtl
        '
        Me.btnDelAccStkDtl.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelAccStkDtl.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelAccStkDtl.Location = New System.Drawing.Point(467, 129)
        Me.btnDelAccStkDtl.Name = "btnDelAccStkDtl"
        Me.btnDelAccStkDtl.Size = New System.Drawing.Size(109, 106)
        Me.btnDelAccStkDtl.TabIndex = 10
        Me.btnDelAccStkDtl.Tag = "11"
        Me.btnDelAccStkDtl.Text = "清理库存数据"
        Me.btnDelAccStkDtl.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelAccStkDtl.UseVisualStyleBackColor = True
        '
        'btnDelWhIn
        '
        Me.btnDelWhIn.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelWhIn.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelWhIn.Location = New System.Drawing.Point(7, 241)
        Me.btnDelWhIn.Name = "btnDelWhIn"
        Me.btnDelWhIn.Size = New System.Drawing.Size(109, 106)
        Me.btnDelWhIn.TabIndex = 11
        Me.btnDelWhIn.Tag = "13"
        Me.btnDelWhIn.Text = "清理实收数据"
        Me.btnDelWhIn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelWhIn.UseVisualStyleBackColor = True
        '
        'btnDelWhOut
        '
        Me.btnDelWhOut.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelWhOut.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelWhOut.Location = New System.Drawing.Point(122, 241)
        Me.btnDelWhOut.Name = "btnDelWhOut"
        Me.btnDelWhOut.Size = New System.Drawing.Size(109, 106)
        Me.btnDelWhOut.TabIndex = 12
        Me.btnDelWhOut.Tag = "14"
        Me.btnDelWhOut.Text = "清理实发数据"
        Me.btnDelWhOut.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelWhOut.UseVisualStyleBackColor = True
        '
        'btnDelInStk
        '
        Me.btnDelInStk.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelInStk.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelInStk.Location = New System.Drawing.Point(237, 241)
        Me.btnDelInStk.Name = "btnDelInStk"
        Me.btnDelInStk.Size = New System.Drawing.Size(109, 106)
        Me.btnDelInStk.TabIndex = 13
        Me.btnDelInStk.Tag = "15"
        Me.btnDelInStk.Text = "清理待入数据"
        Me.btnDelInStk.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelInStk.UseVisualStyleBackColor = True
        '
        'btnDelOutPreMain
        '
        Me.btnDelOutPreMain.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelOutPreMain.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelOutPreMain.Location = New System.Drawing.Point(352, 241)
        Me.btnDelOutPreMain.Name = "btnDelOutPreMain"
        Me.btnDelOutPreMain.Size = New System.Drawing.Size(109, 106)
        Me.btnDelOutPreMain.TabIndex = 14
        Me.btnDelOutPreMain.Tag = "16"
        Me.btnDelOutPreMain.Text = "清理出库单"
        Me.btnDelOutPreMain.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelOutPreMain.UseVisualStyleBackColor = True
        '
        'btnDelAllIn
        '
        Me.btnDelAllIn.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelAllIn.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelAllIn.Location = New System.Drawing.Point(467, 241)
        Me.btnDelAllIn.Name = "btnDelAllIn"
        Me.btnDelAllIn.Size = New System.Drawing.Size(109, 106)
        Me.btnDelAllIn.TabIndex = 15
        Me.btnDelAllIn.Tag = "17"
        Me.btnDelAllIn.Text = "清理入库所有"
        Me.btnDelAllIn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelAllIn.UseVisualStyleBackColor = True
        '
        'btnDelAllOut
        '
        Me.btnDelAllOut.Image = Global.Fennoza.AWWMSMain.My.Resources.Resources.datasearch
        Me.btnDelAllOut.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDelAllOut.Location = New System.Drawing.Point(582, 241)
        Me.btnDelAllOut.Name = "btnDelAllOut"
        Me.btnDelAllOut.Size = New System.Drawing.Size(109, 106)
        Me.btnDelAllOut.TabIndex = 16
        Me.btnDelAllOut.Tag = "18"
        Me.btnDelAllOut.Text = "清理出库所有"
        Me.btnDelAllOut.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDelAllOut.UseVisualStyleBackColor = True
        '
        'frmCfmWMSDel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(702, 354)
        Me.Controls.Add(Me.btnDelAllOut)
        Me.Controls.Add(Me.btnDelAllIn)
        Me.Controls.Add(Me.btnDelOutPreMain)
        Me.Controls.Add(Me.btnDelInStk)
        Me.Controls.Add(Me.btnDelWhOut)
        Me.Controls.Add(Me.btnDelWhIn)
        Me.Controls.Add(Me.btnDelAccStkDtl)
        Me.Controls.Add(Me.btnDelPackage)
        Me.Controls.Add(Me.btnDelInPreMain)
        Me.Controls.Add(Me.btnDelAccMove)
        Me.Controls.Add(Me.btnDelAccMakeRPT)
        Me.Controls.Add(Me.btnDelProcess)
        Me.Controls.Add(Me.btnDelOutSale)
        Me.Controls.Add(Me.btnDelInventory)
        Me.Controls.Add(Me.btnDelProduce)
        Me.Controls.Add(Me.btnCanAll)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCfmWMSDel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选择想要清理的数据"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCanAll As System.Windows.Forms.Button
    Friend WithEvents btnDelProduce As System.Windows.Forms.Button
    Friend WithEvents btnDelInventory As System.Windows.Forms.Button
    Friend WithEvents btnDelOutSale As System.Windows.Forms.Button
    Friend WithEvents btnDelProcess As System.Windows.Forms.Button
    Friend WithEvents btnDelAccMakeRPT As System.Windows.Forms.Button
    Friend WithEvents btnDelAccMove As System.Windows.Forms.Button
    Friend WithEvents btnDelInPreMain As System.Windows.Forms.Button
    Friend WithEvents btnDelPackage As System.Windows.Forms.Button
    Friend WithEvents btnDelAccStkDtl As System.Windows.Forms.Button
    Friend WithEvents btnDelWhIn As System.Windows.Forms.Button
    Friend WithEvents btnDelWhOut As System.Windows.Forms.Button
    Friend WithEvents btnDelInStk As System.Windows.Forms.Button
    Friend WithEvents btnDelOutPreMain As System.Windows.Forms.Button
    Friend WithEvents btnDelAllIn As System.Windows.Forms.Button
    Friend WithEvents btnDelAllOut As System.Windows.Forms.Button
End Class
