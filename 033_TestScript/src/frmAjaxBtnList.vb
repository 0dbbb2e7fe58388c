' Ajax按钮设置 (独立Ajax服务器端功能): InnerType=1 的 SysFormListBtn, 按 AjaxIdx(InnerIdx) 排列; 双击用 frmExecCode 编辑/执行
Public Class frmAjaxBtnList
    Inherits System.Windows.Forms.Form
    Friend WithEvents lvBtn As New ListView
    Friend WithEvents BtnNew As New Button

    Public Sub New()
        Me.Text = "Ajax按钮设置"
        Me.ClientSize = New Size(560, 480)
        lvBtn.SetBounds(8, 8, 544, 430)
        lvBtn.View = View.Details
        lvBtn.FullRowSelect = True
        lvBtn.Columns.Add("FormListBtnID", 90)
        lvBtn.Columns.Add("AjaxIdx", 80)
        lvBtn.Columns.Add("BtnName", 140)
        lvBtn.Columns.Add("BtnNote", 220)
        BtnNew.Text = "新增"
        BtnNew.SetBounds(8, 446, 100, 26)
        Me.Controls.AddRange(New Control() {lvBtn, BtnNew})
    End Sub

    Private Sub frmAjaxBtnList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitBtnList()
    End Sub

    Private Sub InitBtnList()
        ' The list is cleared and refilled from SysFormListBtn on every call, so calling it again
        ' after a dialog closes shows the current rows without duplicates.
        lvBtn.Items.Clear()
        ' Only rows with InnerType=1 are listed, in InnerIdx order, and InnerIdx fills the AjaxIdx
        ' column. The first column holds FormListBtnID because the double-click handler reads the
        ' button id back from the item text.
        Dim rs As ADODB.Recordset = g_objservice.DB_ExecSelectSQL("Select FormListBtnID,InnerIdx,BtnName,BtnNote From SysFormListBtn Where InnerType=1 Order By InnerIdx", False)
        Do While Not rs.EOF
            Dim item As ListViewItem = lvBtn.Items.Add(g_objservice.SB_MyTrim(rs.Fields("FormListBtnID").Value))
            item.SubItems.Add(g_objservice.SB_MyTrim(rs.Fields("InnerIdx").Value))
            item.SubItems.Add(g_objservice.SB_MyTrim(rs.Fields("BtnName").Value))
            item.SubItems.Add(g_objservice.SB_MyTrim(rs.Fields("BtnNote").Value))
            rs.MoveNext()
        Loop
    End Sub

    Private Sub lvBtn_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvBtn.DoubleClick
        If lvBtn.SelectedItems.Count = 0 Then Exit Sub
        Dim frm As New frmExecCode
        ' The item text is the FormListBtnID written by InitBtnList, and CInt turns it into the id
        ' passed to the dialog. A double click with nothing selected has already exited above.
        frm.lBtnID = CInt(lvBtn.SelectedItems(0).Text)
        frm.ShowDialog()
        InitBtnList()
    End Sub

    Private Sub BtnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnNew.Click
        Dim frm As New frmExecCode
        ' Only lInnerType is set here and lBtnID is left unset. The value 1 is the same InnerType
        ' that InitBtnList filters on, and the reload below shows whatever the dialog saved.
        frm.lInnerType = 1
        frm.ShowDialog()
        InitBtnList()
    End Sub
End Class
