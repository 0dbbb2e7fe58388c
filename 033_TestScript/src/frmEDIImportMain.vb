' Maintains EDI import templates: a list of SysEDIObject rows and, for the template that was
' double-clicked, a grid of its SysEDIObjField rules. Double-clicking fills the grid and stores
' the template ID in lEDIObjectID, and Save writes every grid row under that ID. The add,
' overall-script and SQL-export buttons instead read the list's current selection, so the two need
' not refer to the same template. Records are read and written through SysEDIObject and
' SysEDIObjField objects bound to g_objservice, and script text is edited in frmEDICode dialogs.
Imports Fennoza.AWSysPrevlige
Public Class frmEDIImportMain

    Dim lEDIObjectID As Integer = -1
    Private Sub frmEDIImportMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Column 0 holds a running row number. Column 1 has width 0, so the template ID stays
        ' hidden, but every handler reads it back as SubItems(1).
        lvListview.Columns.Add("", 30, HorizontalAlignment.Left)
        lvListview.Columns.Add("ID", 0, HorizontalAlignment.Left)
        lvListview.Columns.Add("RuleIdx", 60, HorizontalAlignment.Left)
        lvListview.Columns.Add("导入模板说明", 130, HorizontalAlignment.Left)
        lvListview.Columns.Add("开始行", 60, HorizontalAlignment.Left)
        lvListview.Columns.Add("有效", 50, HorizontalAlignment.Left)
         
        InitialEDIMain()
    End Sub
    Private Sub InitialEDIMain()
        Dim rs As ADODB.Recordset
        Dim li As Integer
        Dim lstListitem As ListViewItem
        Dim strsql As String

        ' Valid templates come first (ValidFlag descending), then ordered by rule index.
        strsql = "Select * from SysEDIObject Order By ValidFlag Desc,EDIRuleIdx "
        rs = g_objservice.DBConnection.Execute(strsql)

        lvListview.Items.Clear()
        Do While rs.EOF = False
            ' li starts at the Integer default 0, so the first column is 1-based: the third record
            ' shows "3".
            lstListitem = lvListview.Items.Add(CStr(li + 1))
            ' The SubItems must be added in the same order as the columns created on load, or
            ' SubItems(1) would no longer be the ID.
            lstListitem.SubItems.Add(g_objservice.SB_MyTrim(rs.Fields("EDIObjectID").Value))
            lstListitem.SubItems.Add(g_objservice.SB_MyTrim(rs.Fields("EDIRuleIdx").Value))
            lstListitem.SubItems.Add(g_objservice.SB_MyTrim(rs.Fields("EDIDesc").Value))
            lstListitem.SubItems.Add(g_objservice.SB_MyTrim(rs.Fields("RowStart").Value))
            lstListitem.SubItems.Add(g_objservice.SB_MyTrim(rs.Fields("ValidFlag").Value))
            rs.MoveNext()
            li += 1
        Loop
        rs.Close()
        ' Selecting the first item gives the list-based buttons a target right after loading.
        ' Selection alone does not fill the grid, because SelectedIndexChanged is empty and only a
        ' double-click loads fields.
        If lvListview.Items.Count() > 0 Then
            lvListview.Items.Item(0).Selected = True
        End If
    End Sub
    Private Sub lvListview_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvListview.DoubleClick
        Dim strsql As String
        If lvListview.SelectedItems.Count() <= 0 Then Return
        ' Val reads the leading number of the hidden ID text, and non-numeric text gives 0.
        lEDIObjectID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        ' The column order of this SELECT fixes the indexes below. Index 0 is EDIObjFieldID, which
        ' delete, save and the script editor read from Cells(0), and index 14 is FieldCvtScript.
        strsql = "Select EDIObjFieldID,MatchColIdx,DataType,FieldName,ObjPropertyName,MTMatchSQL" + _
        ",DuplicateType,DuplicateChkSQL" + _
        ",MustFlag,OverWriteFlag,FieldDefValue" + _
        ",EDIFieldType,ValidFlag,EDIFieldNote" + _
        ",FieldCvtScript From SysEDIObjField Where EDIObjectID=" + _
                            CStr(lEDIObjectID) + _
                            " Order By ValidFlag Desc,MatchColIdx"
        ' The header setup that follows indexes columns 0 to 14, so it depends on the grid getting
        ' all fifteen selected columns in this order.
        MakeSQLDataTable(Me.DataGridView1, strsql)
        DataGridView1.Columns(0).Width = 60
        DataGridView1.Columns(0).HeaderText = "ID"
        DataGridView1.Columns(1).Width = 30
        DataGridView1.Columns(1).HeaderText = "列"
        DataGridView1.Columns(2).Width = 20
        DataGridView1.Columns(2).HeaderText = "数据类型"
        DataGridView1.Columns(3).Width = 130
        DataGridView1.Columns(3).HeaderText = "列字段名"
        DataGridView1.Columns(4).Width = 120
        DataGridView1.Columns(4).HeaderText = "部件属性"
        DataGridView1.Columns(5).Width = 300
        DataGridView1.Columns(5).HeaderText = "数据维护匹配SQL"
        DataGridView1.Columns(6).Width = 20
        DataGridView1.Columns(6).HeaderText = "检查类型"
        DataGridView1.Columns(7).Width = 300
        DataGridView1.Columns(7).HeaderText = "数据库检查SQL"
        DataGridView1.Columns(8).Width = 20
        DataGridView1.Columns(8).HeaderText = "非空"
        DataGridView1.Columns(9).Width = 20
        DataGridView1.Columns(9).HeaderText = "空值忽略"
        DataGridView1.Columns(10).Width = 40
        DataGridView1.Columns(10).HeaderText = "缺省值"
        DataGridView1.Columns(11).Width = 20
        DataGridView1.Columns(11).HeaderText = "字段所在"
        DataGridView1.Columns(12).Width = 20
        DataGridView1.Columns(12).HeaderText = "有效"
        DataGridView1.Columns(13).Width = 300
        DataGridView1.Columns(13).HeaderText = "备注说明"
        DataGridView1.Columns(14).Width = 100
        DataGridView1.Columns(14).HeaderText = "动态代码"
    End Sub

    Private Sub lvListview_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvListview.SelectedIndexChanged
    End Sub

    Private Sub BtnDelField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelField.Click
        Dim lID As Integer

        If DataGridView1.SelectedCells.Count <= 0 Then Return
        ' The last grid row is never deleted, and Save's loop also stops one row short, so that
        ' row is treated as the empty entry row.
        If DataGridView1.SelectedCells(0).RowIndex >= DataGridView1.Rows.Count - 1 Then
            Return
        End If
        If MsgBox("确实要删除此行?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Return
        End If

        ' Only an ID above zero is deleted from the database. Otherwise the row was never saved
        ' and is only removed from the grid.
        lID = g_objservice.SB_MyVal(DataGridView1.Rows(DataGridView1.SelectedCells(0).RowIndex).Cells(0).Value)
        MsgBox(lID)
        If lID > 0 Then
            Dim objField As New SysEDIObjField

            objField.SetService(g_objservice)
            objField.Delete(lID)
        End If
        ' The grid row is removed whether or not a database delete happened.
        DataGridView1.Rows.RemoveAt(DataGridView1.SelectedCells(0).RowIndex)
    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' lEDIObjectID is the last template ID read from the list by a double-click. Save writes
        ' every grid row under that ID, and -1 means none has been read yet.
        If lEDIObjectID < 0 Then Return

        If MsgBox("保存当前设置?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Return
        Try
            Dim objField As New SysEDIObjField
            Dim i As Integer
            Dim li As Integer

            objField.SetService(g_objservice)
            ' Stops at Rows.Count - 2 to skip the last row: with 5 rows, rows 0 to 3 are saved.
            For i = 0 To Me.DataGridView1.Rows.Count - 2
                li = g_objservice.SB_MyVal(DataGridView1.Rows(i).Cells(0).Value)
                ' One object is reused for every row. Each pass therefore first loads the stored
                ' record for an existing ID, or calls ClearData for a new row, before the cells
                ' are copied in.
                If li > 0 Then
                    objField.LoadFromDB(li)
                Else
                    objField.ClearData(False)
                End If
                ' The template comes from lEDIObjectID, not from the list selection.
                objField.EDIObjectID = lEDIObjectID
                ' Cells are looked up by the SELECT column names here. EDIObjFieldID and
                ' FieldCvtScript are not copied; for existing rows they keep their loaded values,
                ' and the script is edited through BtnScript.
                objField.MatchColIdx = g_objservice.SB_MyVal(DataGridView1.Rows(i).Cells("MatchColIdx").Value)
                objField.DataType = g_objservice.SB_MyVal(DataGridView1.Rows(i).Cells("DataType").Value)
                objField.MTMatchSQL = g_objservice.SB_MyTrim(DataGridView1.Rows(i).Cells("MTMatchSQL").Value)
                objField.FieldDefValue = g_objservice.SB_MyTrim(DataGridView1.Rows(i).Cells("FieldDefValue").Value)
                objField.ObjPropertyName = g_objservice.SB_MyTrim(DataGridView1.Rows(i).Cells("ObjPropertyName").Value)
                objField.ValidFlag = g_objservice.SB_MyVal(DataGridView1.Rows(i).Cells("ValidFlag").Value)
                objField.MustFlag = g_objservice.SB_MyVal(DataGridView1.Rows(i).Cells("MustFlag").Value)
                objField.EDIFieldNote = g_objservice.SB_MyTrim(DataGridView1.Rows(i).Cells("EDIFieldNote").Value)
                objField.FieldName = g_objservice.SB_MyTrim(DataGridView1.Rows(i).Cells("FieldName").Value)
                objField.OverWriteFlag = g_objservice.SB_MyVal(DataGridView1.Rows(i).Cells("OverWriteFlag").Value)

                objField.DuplicateType = g_objservice.SB_MyVal(DataGridView1.Rows(i).Cells("DuplicateType").Value)
                objField.DuplicateChkSQL = g_objservice.SB_MyTrim(DataGridView1.Rows(i).Cells("DuplicateChkSQL").Value)
                objField.EDIFieldType = g_objservice.SB_MyVal(DataGridView1.Rows(i).Cells("EDIFieldType").Value)

                ' Each row is saved on its own. An exception ends the loop, but rows already saved
                ' stay written.
                objField.SaveToDB()
            Next i
            MsgBox("保存成功!")
        Catch ex As Exception
            MsgBox("保存失败!" + ex.Message)
        End Try
    End Sub

    Private Sub BtnScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnScript.Click
        Dim objField As New SysEDIObjField
        Dim objform As New frmEDICode
        Dim li As Integer

        If DataGridView1.CurrentRow Is Nothing Then Return
        li = g_objservice.SB_MyVal(DataGridView1.CurrentRow.Cells(0).Value)
        ' A row without a stored ID has no record to hold a script yet.
        If li < 1 Then
            MsgBox("新增列必须保存后才能设置代码!")
            Return
        End If
        objField.SetService(g_objservice)
        ' The record is reloaded from the database, so unsaved edits in that grid row are not
        ' included when the script is saved.
        If objField.LoadFromDB(li) = True Then
            objform.m_strScript = objField.FieldCvtScript
            objform.ShowDialog()
            ' m_bOK is read from the dialog after it closes and decides whether the edited script
            ' is written back.
            If objform.m_bOK = True Then
                objField.FieldCvtScript = objform.m_strScript
                objField.SaveToDB()
                MsgBox("保存成功!")
            End If
        End If
    End Sub

    Private Sub BtnAddField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddField.Click
        Dim objdlg As New frmEDIAddDBField
        Dim lSelID As Integer

        ' Unlike Save, this uses the list selection, not lEDIObjectID. The grid is not refreshed
        ' after the dialog closes.
        If lvListview.SelectedItems.Count <= 0 Then Return
        lSelID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        If lSelID < 1 Then Return
        objdlg.lEDIObjectID = lSelID
        objdlg.ShowDialog()
    End Sub

    Private Sub BtnScripOver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnScripOver.Click
        Dim objCode As New frmEDICode
        Dim objObject As SysEDIObject
        Dim lSelID As Integer

        ' Edits the template-level AllOverScript of the selected list entry, not a field script.
        If lvListview.SelectedItems.Count <= 0 Then Return
        lSelID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        If lSelID < 1 Then Return
        objObject = New SysEDIObject
        objObject.SetService(g_objservice)
        If objObject.LoadFromDB(lSelID) = False Then Return
        objCode.m_strScript = objObject.AllOverScript
        objCode.ShowDialog()
        If objCode.m_bOK = False Then Return
        objObject.AllOverScript = objCode.m_strScript
        objObject.SaveToDB()
        MsgBox("保存成功!")
    End Sub

    ''' <summary>
    ''' Builds SQL text for the selected template and shows it in frmSysShow without running it.
    ''' </summary>
    Private Sub BtnMakeSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMakeSQL.Click
        Dim lSelID As Integer
        If lvListview.SelectedItems.Count <= 0 Then Return
        lSelID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        If lSelID < 1 Then Return
        Dim objObject As New SysEDIObject
        objObject.SetService(g_objservice)
        objObject.LoadFromDB(lSelID)
        ' The leading delete is keyed by EDIRuleIdx, not by ID, followed by the GetOneTable output
        ' for the template row and its field rows.
        Dim strsql1 As String = "Delete From SysEDIObject Where EDIRuleIdx=" & objObject.EDIRuleIdx & vbNewLine
        Dim strsql2 As String = GetOneTable(False, False, "SysEDIObject", " And EDIObjectID=" & lSelID, False, Nothing, "")
        strsql2 += GetOneTable(False, False, "SysEDIObjField", " And EDIObjectID=" & lSelID, False, Nothing, "")
        Dim frmOne As New frmSysShow
        frmOne.strText = strsql1 + strsql2

        frmOne.ShowDialog()
    End Sub

    ''' <summary>
    ''' The template list is filled only on load, so a template created here does not appear in the
    ''' list until the form is opened again.
    ''' </summary>
    Private Sub BtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNew.Click
        Dim frmNew As New frmEDIObject

        frmNew.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the test dialog modally, and nothing on this form changes afterward.
    ''' </summary>
    Private Sub BtnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTest.Click
        Dim form1 As New frmEDITest
        form1.ShowDialog()
    End Sub
End Class
