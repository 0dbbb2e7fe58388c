' FormListBtn 设置: 左列 SysFormList, 右列所选画面的 SysFormListBtn; 双击按钮用 frmExecCode 编辑/编译/执行
Public Class frmFormListBtn
    Inherits System.Windows.Forms.Form
    Friend WithEvents lstForm As New ListBox
    Friend WithEvents lvBtn As New ListView
    Friend WithEvents BtnNew As New Button
    Friend WithEvents BtnStdBtn As New Button
    Friend WithEvents BtnGridScript As New Button

    Public Sub New()
        Me.Text = "FormListBtn 设置"
        Me.ClientSize = New Size(760, 480)
        lstForm.SetBounds(8, 8, 260, 430)
        lvBtn.SetBounds(276, 8, 476, 430)
        lvBtn.View = View.Details
        lvBtn.FullRowSelect = True
        lvBtn.Columns.Add("FormListBtnID", 90)
        lvBtn.Columns.Add("BtnName", 120)
        lvBtn.Columns.Add("BtnCaption", 160)
        lvBtn.Columns.Add("ListBtnType", 80)
        BtnNew.Text = "新增按钮"
        BtnNew.SetBounds(276, 446, 100, 26)
        BtnStdBtn.Text = "标准按钮"
        BtnStdBtn.SetBounds(384, 446, 100, 26)
        BtnGridScript.Text = "表格脚本"
        BtnGridScript.SetBounds(492, 446, 100, 26)
        Me.Controls.AddRange(New Control() {lstForm, lvBtn, BtnNew, BtnStdBtn, BtnGridScript})
    End Sub

    Private Sub frmFormListBtn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each entry is the FormListIndex padded to two digits, then a slash, then the form name,
        ' so index 3 of form A gives "03/A". GetFormListIndex parses the number back out of this
        ' text, so the two must change together.
        Dim rs As ADODB.Recordset = g_objservice.DB_ExecSelectSQL("Select FormListIndex,FormName From SysFormList Order By FormListIndex", False)
        Do While Not rs.EOF
            lstForm.Items.Add(Format(g_objservice.SB_MyVal(rs.Fields("FormListIndex").Value), "00") & "/" & g_objservice.SB_MyTrim(rs.Fields("FormName").Value))
            rs.MoveNext()
        Loop
    End Sub

    '所选画面的 FormListIndex (未选为 -1)
    Private Function GetFormListIndex() As Integer
        If lstForm.SelectedIndex < 0 Then Return -1
        ' SB_MyVal turns the leading "03" back into 3. With nothing selected the guard above
        ' returns -1 before any parsing.
        Return CInt(g_objservice.SB_MyVal(g_objservice.SB_SeperateGetItem(lstForm.Text, 1, "/")))
    End Function

    Private Sub InitBtnList()
        lvBtn.Items.Clear()
        ' The index from GetFormListIndex is concatenated into the SQL as an integer, so with
        ' nothing selected the query asks for FormListIndex=-1. Rows come in OrderIdx order, and
        ' the first column holds FormListBtnID for the double-click handler.
        Dim rs As ADODB.Recordset = g_objservice.DB_ExecSelectSQL("Select FormListBtnID,BtnName,BtnCaption,ListBtnType From SysFormListBtn Where FormListIndex=" & GetFormListIndex() & " Order By OrderIdx", False)
        Do While Not rs.EOF
            Dim item As ListViewItem = lvBtn.Items.Add(g_objservice.SB_MyTrim(rs.Fields("FormListBtnID").Value))
            item.SubItems.Add(g_objservice.SB_MyTrim(rs.Fields("BtnName").Value))
            item.SubItems.Add(g_objservice.SB_MyTrim(rs.Fields("BtnCaption").Value))
            item.SubItems.Add(g_objservice.SB_MyTrim(rs.Fields("ListBtnType").Value))
            rs.MoveNext()
        Loop
    End Sub

    Private Sub lstForm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstForm.SelectedIndexChanged
        ' Every change of selection rebuilds the button list for the newly chosen form.
        InitBtnList()
    End Sub

    Private Sub lvBtn_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvBtn.DoubleClick
        If lvBtn.SelectedItems.Count = 0 Then Exit Sub
        Dim frm As New frmExecCode
        frm.lBtnID = CInt(lvBtn.SelectedItems(0).Text)
        ' Both the button id and the form index go to the dialog. Unlike the three button handlers
        ' below, this one does not check the form index first.
        frm.lFormListIndex = GetFormListIndex()
        frm.ShowDialog()
        InitBtnList()
    End Sub

    Private Sub BtnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnNew.Click
        ' A result of 0 or less stops here. -1 means no form is selected, and a form whose
        ' FormListIndex is 0 is refused as well. The same guard opens the two handlers below.
        If GetFormListIndex() <= 0 Then Exit Sub
        Dim frm As New frmExecCode
        frm.lFormListIndex = GetFormListIndex()
        frm.ShowDialog()
        InitBtnList()
    End Sub

    Private Sub BtnStdBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnStdBtn.Click
        If GetFormListIndex() <= 0 Then Exit Sub
        Dim frm As New frmFormListStdBtn
        ' This dialog takes the index through lFormList, not lFormListIndex. No InitBtnList
        ' follows, so changes made there show only after the list is next reloaded.
        frm.lFormList = GetFormListIndex()
        frm.ShowDialog()
    End Sub

    Private Sub BtnGridScript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnGridScript.Click
        If GetFormListIndex() <= 0 Then Exit Sub
        Dim frm As New frmEditGridScript
        frm.lFormListIndex = GetFormListIndex()
        frm.ShowDialog()
    End Sub
End Class
