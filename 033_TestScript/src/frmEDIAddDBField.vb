' Lets the user pick a database table, browse the SysDBField rows that describe its fields, and
' add a chosen field to an EDI object. Load fills the table list from sp_tables, with a leading
' "all" entry, and builds the list view columns. Double-clicking a list entry loads the matching
' field rows into the list view. BtnAdd passes the selected row's DBFieldIndex, together with
' lEDIObjectID, to SysEDIObject.MakeAddField.
Imports System.Windows.Forms
Imports CalvoBex
Imports System.Web.HttpServerUtility

Imports AWSvcMain
Imports Fennoza.AWSysPrevlige.SysEDIObject
Imports ADODB


Public Class frmEDIAddDBField

    ''' <summary>
    ''' Public so the code opening this form can set the target EDI object id; it stays -1 until
    ''' then.
    ''' </summary>
    Public lEDIObjectID As Integer = -1

    Private Sub frmEDIAddDBField_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        G_InitTables(True)

        ' The first column is an unnamed row number; the column order here must match the SubItems
        ' order in InitialDBField, including Idx, which is filled with an empty string.
        lvListview.Columns.Add("", 30, HorizontalAlignment.Left)
        lvListview.Columns.Add("DBFieldIdx", 100, HorizontalAlignment.Left)
        lvListview.Columns.Add("FieldName", 130, HorizontalAlignment.Left)
        lvListview.Columns.Add("Language0", 130, HorizontalAlignment.Left)
        lvListview.Columns.Add("DType", 70, HorizontalAlignment.Left)
        lvListview.Columns.Add("MType", 70, HorizontalAlignment.Left)
        lvListview.Columns.Add("SType", 70, HorizontalAlignment.Left)
        lvListview.Columns.Add("Table", 130, HorizontalAlignment.Left)
        lvListview.Columns.Add("Idx", 70, HorizontalAlignment.Left)
        lvListview.Columns.Add("Size", 70, HorizontalAlignment.Left)

        lvListview.Columns.Add("Language1", 130, HorizontalAlignment.Left)
        lvListview.Columns.Add("Language2", 130, HorizontalAlignment.Left)
        lvListview.Columns.Add("Language3", 130, HorizontalAlignment.Left)
    End Sub

    '初始化所有表
    Sub G_InitTables(ByVal bAddItemAll As Boolean)
        Dim oRec As ADODB.Recordset
        Dim strTabName As String

        oRec = g_objservice.DB_ExecSelectSQL("sp_tables", False)

        cboForm.Items.Clear()

        If bAddItemAll = True Then
            cboForm.Items.Add("all")
        End If

        Do While oRec.EOF = False
            strTabName = g_objservice.SB_MyTrim(oRec.Fields("TABLE_NAME").Value)

            ' sp_tables also returns views and system tables; only rows whose TABLE_TYPE trims to
            ' "TABLE" are added.
            If g_objservice.SB_MyTrim(oRec.Fields("TABLE_TYPE").Value) = "TABLE" Then
                cboForm.Items.Add(strTabName)
            End If

            oRec.MoveNext()
        Loop
        oRec.Close()
    End Sub

    Private Sub cboForm_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboForm.DoubleClick
        Call InitialDBField()
    End Sub

    '初始化列表
    Private Sub InitialDBField()
        Dim i As Integer
        Dim oRec As ADODB.Recordset
        Dim lvItem As ListViewItem

        ' With nothing selected it returns without clearing the list already shown.
        If cboForm.SelectedIndex < 0 Then
            Exit Sub
        End If

        ' Index 0 means every field only when its text really is "all", so a list filled with
        ' bAddItemAll False treats index 0 as a table name.
        If cboForm.SelectedIndex = 0 AndAlso CStr(Me.cboForm.Items(0)) = "all" Then
            oRec = g_objservice.DBConnection.Execute("Select * from SysDBField Order By DBFieldIndex ")
        Else
            ' Single quotes in the table name are doubled before it is placed inside the SQL
            ' literal.
            oRec = g_objservice.DBConnection.Execute("Select * from SysDBField Where TableName='" & Replace(CStr(Me.cboForm.Items(cboForm.SelectedIndex)), "'", "''") & "' Order By DBFieldIndex ")
        End If

        lvListview.Items.Clear()

        Do While oRec.EOF = False
            ' i starts at 0, so the row-number column shows 1, 2, 3 in record order.
            lvItem = lvListview.Items.Add(i + 1)

            lvItem.SubItems.Add(g_objservice.SB_MyTrim(oRec.Fields("DBFieldIndex").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(oRec.Fields("FieldName").Value))

            lvItem.SubItems.Add(g_objservice.SB_MyTrim(oRec.Fields("Language0").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(oRec.Fields("DataType").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(oRec.Fields("MstTypeIndex").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(oRec.Fields("SubTypeIndex").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(oRec.Fields("TableName").Value))
            ' This empty placeholder keeps the Idx column aligned, so FieldSize lands under Size.
            lvItem.SubItems.Add("")

            lvItem.SubItems.Add(g_objservice.SB_MyTrim(oRec.Fields("FieldSize").Value))

            lvItem.SubItems.Add(g_objservice.SB_MyTrim(oRec.Fields("Language1").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(oRec.Fields("Language2").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(oRec.Fields("Language3").Value))

            oRec.MoveNext()
            i = i + 1
        Loop
        oRec.Close()
    End Sub

    Private Sub cboForm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboForm.SelectedIndexChanged

    End Sub

    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        Dim oSysEDIObject As Fennoza.AWSysPrevlige.SysEDIObject

        ' Confirmation comes before the selection check, so answering Yes with no row selected
        ' does nothing.
        If MsgBox("确实添加此字段？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        If lvListview.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        oSysEDIObject = New Fennoza.AWSysPrevlige.SysEDIObject
        oSysEDIObject.SetService(g_objservice)

        ' SubItems(0) is the row number, so SubItems(1) is the DBFieldIndex column; Val turns "12"
        ' into 12 and non-numeric text into 0.
        oSysEDIObject.MakeAddField(lEDIObjectID, Val(lvListview.SelectedItems(0).SubItems(1).Text))
    End Sub
End Class
