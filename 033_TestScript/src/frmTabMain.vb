' Windows form that shows the SysFrame table in the upper list view when it loads. Double-clicking
' a frame row reads that row's FormPageIndex and fills the lower list view with the matching
' SysFormTab rows. Both queries sort by ValidFlag descending and then by OrderIdx. The columns
' added in the Load handler must stay in the same order as the SubItems added by each fill
' routine, because the double-click handler reads the page index by its subitem position.
Imports ADODB
Imports System.Web
Imports CalvoBex
Imports AWSysScript

Imports Fennoza
Imports Fennoza.SysData

Partial Public Class frmTabMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run before the Load handler, which assumes lvListview and
    ''' ListViewField already exist.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private lEDIObjectID As Integer = -1

    ''' <summary>
    ''' Defines every column first and only then fills the rows. Columns with width 0 stay hidden
    ''' but can still be read through SubItems.
    ''' </summary>
    Private Sub frmEDIImportMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lvListview.Columns.Add("", 30, HorizontalAlignment.Left)
        lvListview.Columns.Add("ID", 0, HorizontalAlignment.Left)
        lvListview.Columns.Add("类型", 0, HorizontalAlignment.Left)
        lvListview.Columns.Add("描述说明", 130, HorizontalAlignment.Left)
        lvListview.Columns.Add("QryIdx", 0, HorizontalAlignment.Left)
        lvListview.Columns.Add("ListIdx", 0, HorizontalAlignment.Left)
        lvListview.Columns.Add("RecIdx", 0, HorizontalAlignment.Left)
        ' This is subitem index 7, since the item text is index 0. It holds FormPageIndex, and
        ' lvListview_DoubleClick reads it by that index, so inserting a column before it shifts
        ' the lookup.
        lvListview.Columns.Add("TabIdx", 90, HorizontalAlignment.Left)
        lvListview.Columns.Add("页面名称", 150, HorizontalAlignment.Left)
        lvListview.Columns.Add("有效", 50, HorizontalAlignment.Left)
        lvListview.Columns.Add("备注说明", 160, HorizontalAlignment.Left)

        ListViewField.Columns.Add("", 30, HorizontalAlignment.Left)
        ListViewField.Columns.Add("ID", 0, HorizontalAlignment.Left)
        ListViewField.Columns.Add("Tab标题", 110, HorizontalAlignment.Left)
        ListViewField.Columns.Add("FormListIdx", 90, HorizontalAlignment.Left)
        ListViewField.Columns.Add("Tab页面", 150, HorizontalAlignment.Left)
        ListViewField.Columns.Add("AttSQL", 150, HorizontalAlignment.Left)
        ListViewField.Columns.Add("高度", 70, HorizontalAlignment.Left)
        ListViewField.Columns.Add("Match", 60, HorizontalAlignment.Left)
        ListViewField.Columns.Add("类型", 50, HorizontalAlignment.Left)
        ListViewField.Columns.Add("排序", 50, HorizontalAlignment.Left)
        ListViewField.Columns.Add("有效", 50, HorizontalAlignment.Left)
        ListViewField.Columns.Add("备注说明", 150, HorizontalAlignment.Left)

        '展示内容
        Call InitialEDIMain()

    End Sub

    ''' <summary>
    ''' Reads every SysFrame row with no filter and adds one list item per record. Each value goes
    ''' through SB_MyTrim before display.
    ''' </summary>
    Private Sub InitialEDIMain()
        Dim adcmd As ADODB.Recordset
        Dim lp As Integer
        Dim lvItem As ListViewItem

        adcmd = FennozaServerScript.g_objservice.DBConnection.Execute("Select * from SysFrame Order By ValidFlag Desc,OrderIdx ")

        lvListview.Items.Clear()

        ' An empty recordset skips the loop and leaves the list empty after the Clear.
        Do While Not adcmd.EOF

            ' The item text is a 1-based row counter; lp starts at 0, so the first record shows 1.
            lvItem = lvListview.Items.Add(lp + 1)
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("FrameIndex").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("FrameType").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("FrameName").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("FormQryIdx").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("FormListIdx").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("FormRecIdx").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("FormPageIndex").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("ASPXName").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("ValidFlag").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("Description").Value))

            ' Without MoveNext the EOF test never changes and the loop does not end.
            adcmd.MoveNext()
            lp = lp + 1
        Loop

        adcmd.Close()

    End Sub

    ''' <summary>
    ''' Shows the SysFormTab rows for the page index of the first selected frame row.
    ''' </summary>
    Private Sub lvListview_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvListview.DoubleClick
        Dim cnstr As String
        Dim adcmd As ADODB.Recordset
        Dim lp As Integer
        Dim lvItem As ListViewItem
        Dim intPageIndex As Integer

        ' A double-click on empty space selects nothing; leaving here avoids indexing
        ' SelectedItems(0).
        If lvListview.SelectedItems.Count <= 0 Then
            Exit Sub
        End If

        ' Val reads the leading number of the cell text, so "12" and "12abc" both give 12 and an
        ' empty cell gives 0, which queries page index 0.
        intPageIndex = CInt(Val(lvListview.SelectedItems(0).SubItems(7).Text))

        cnstr = "Select * From SysFormTab Where FormPageIndex=" & intPageIndex & " Order By ValidFlag Desc,OrderIdx"
        adcmd = FennozaServerScript.g_objservice.DB_ExecSelectSQL(cnstr, False)

        ' Cleared before filling, so each double-click replaces the previous frame's tabs instead
        ' of appending to them.
        ListViewField.Items.Clear()
        Do While Not adcmd.EOF

            ' lp is local, so numbering restarts at 1 on every double-click.
            lvItem = ListViewField.Items.Add(lp + 1)
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("FormTabID").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("TabCaption").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("FormListIndex").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("TabURL").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("AttSQL").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("TabHeight").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("MatchIndex").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("TabType").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("OrderIdx").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("ValidFlag").Value))
            lvItem.SubItems.Add(FennozaServerScript.g_objservice.SB_MyTrim(adcmd.Fields("TabDesc").Value))

            adcmd.MoveNext()
            lp = lp + 1
        Loop
        adcmd.Close()

    End Sub

    Private Sub lvListview_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvListview.SelectedIndexChanged

    End Sub

    Private Sub BtnEditTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEditTab.Click

    End Sub
End Class
