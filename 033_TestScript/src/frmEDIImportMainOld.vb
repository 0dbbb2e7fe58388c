' Lists the import templates stored in SysEDIObject and lets the user open one template's field
' rows from SysEDIObjField in a grid, edit or remove them, and write the grid back.
' Double-clicking a template is the only step that sets the form-level template ID, and Save
' writes to that ID. The other buttons read the template ID from the current list selection
' instead. Most of them load one template or field record, pass one script property to the
' frmEDICode dialog, and save it back only when the dialog reports OK. Make SQL puts together a
' delete statement and GetOneTable text for the selected template and shows it in a dialog.
Option Strict Off
Option Explicit On


Imports ADODB
Imports Fennoza.AWSysPrevlige
Imports Fennoza.AWSysScript

Imports CalvoBex
Imports Fennoza.SysDataImport

Public Class frmEDIImportMainOld
    ''' <summary>
    ''' -1 means no template has been opened in the grid yet, and BtnSave does nothing while it
    ''' stays below 0. Only opening a template in the grid sets it; the script, add-field and
    ''' Make SQL buttons use their own copy from the current list selection, so Save writes the
    ''' grid rows under the template shown in the grid.
    ''' </summary>
    Dim lEDIObjectID As Int32 = -1

    ''' <summary>
    ''' Adds the list columns in the same order InitialEDIMain fills the subitems. The ID column has
    ''' width 0, so it is hidden, but every handler still reads the template ID from SubItems(1).
    ''' </summary>
    Private Sub frmEDIImportMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
        Dim itmX As ListViewItem
        Dim iIdx As Int32
        ' Valid templates come first (ValidFlag Desc), then they are ordered by rule index, so the
        ' list order is not ID order.
        rs = g_objService.DBConnection.Execute("Select * from SysEDIObject Order By ValidFlag Desc,EDIRuleIdx ")
        lvListview.Items.Clear()
        While Not rs.EOF
            ' The first column is a 1-based row counter and not a record ID, because iIdx starts
            ' at 0. The third record read shows "3".
            itmX = lvListview.Items.Add(CStr(iIdx + 1))
            itmX.SubItems.Add(g_objService.SB_MyTrim(rs.Fields("EDIObjectID").Value))
            itmX.SubItems.Add(g_objService.SB_MyTrim(rs.Fields("EDIRuleIdx").Value))
            itmX.SubItems.Add(g_objService.SB_MyTrim(rs.Fields("EDIDesc").Value))
            itmX.SubItems.Add(g_objService.SB_MyTrim(rs.Fields("RowStart").Value))
            itmX.SubItems.Add(g_objService.SB_MyTrim(rs.Fields("ValidFlag").Value))
            rs.MoveNext()
            iIdx = iIdx + 1
        End While
        rs.Close()
        ' Selecting the first item lets the selection-based buttons work without a click. The grid
        ' stays empty until a template is double-clicked.
        If (lvListview.Items.Count > 0) Then
            lvListview.Items(0).Selected = True
        End If
    End Sub
    Private Sub lvListview_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvListview.DoubleClick
        Dim strSQL As String
        If lvListview.SelectedItems.Count <= 0 Then
            Exit Sub
        End If
        ' Val on the hidden ID text gives 0 for empty or non-numeric text. A 0 still passes Save's
        ' "< 0" check.
        lEDIObjectID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        ' The ID must stay the first selected column, because Save and BtnScript read Cells(0) as
        ' the field ID. The headers below are set by position, so this column order must not
        ' change.
        strSQL = "Select EDIObjFieldID,MatchColIdx,DataType,FieldDefValue,ObjPropertyName,FieldName,ValidFlag,MustFlag,OverWriteFlag,MTMatchSQL,EDIFieldNote,FieldCvtScript From SysEDIObjField Where EDIObjectID=" & CStr(lEDIObjectID) & " Order By ValidFlag Desc,MatchColIdx"
        MakeSQLDataTable(DataGridView1, strSQL)
        DataGridView1.Columns(0).Width = 60 : DataGridView1.Columns(0).HeaderText = "ID"
        DataGridView1.Columns(1).Width = 60 : DataGridView1.Columns(1).HeaderText = "列"
        DataGridView1.Columns(2).Width = 60 : DataGridView1.Columns(2).HeaderText = "数据类"
        DataGridView1.Columns(3).Width = 60 : DataGridView1.Columns(3).HeaderText = "缺省值"
        DataGridView1.Columns(4).Width = 120 : DataGridView1.Columns(4).HeaderText = "部件属性"
        DataGridView1.Columns(5).Width = 130 : DataGridView1.Columns(5).HeaderText = "DataTable列名"
        DataGridView1.Columns(6).Width = 50 : DataGridView1.Columns(6).HeaderText = "有效"
        DataGridView1.Columns(7).Width = 50 : DataGridView1.Columns(7).HeaderText = "非空"
        DataGridView1.Columns(8).Width = 50 : DataGridView1.Columns(8).HeaderText = "不覆盖"
        DataGridView1.Columns(9).Width = 300 : DataGridView1.Columns(9).HeaderText = "数据维护匹配SQL"
        DataGridView1.Columns(10).Width = 300 : DataGridView1.Columns(10).HeaderText = "备注说明"
        ' Save does not copy column 11 back. An existing field keeps its stored script because
        ' Save loads the record before it overwrites the other properties.
        DataGridView1.Columns(11).Width = 200 : DataGridView1.Columns(11).HeaderText = "动态Script"
    End Sub

    Private Sub lvListview_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvListview.SelectedIndexChanged

    End Sub

    Private Sub BtnDelField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelField.Click
        ' Removing a row only changes the grid. The database row goes away on the next Save, which
        ' deletes the template's field IDs that are no longer in the grid.
        If DataGridView1.SelectedCells.Count <= 0 Then
            Exit Sub
        End If
        ' Uses the row of the first selected cell. The placeholder row for new input is skipped.
        If DataGridView1.Rows(DataGridView1.SelectedCells(0).RowIndex).IsNewRow Then
            Exit Sub
        End If
        If MsgBox("确实要删除此行?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        DataGridView1.Rows.RemoveAt(DataGridView1.SelectedCells(0).RowIndex)
    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' Exits while no template has been opened in the grid.
        If lEDIObjectID < 0 Then
            Exit Sub
        End If
        If MsgBox("保存当前设置?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        Try
            Dim strSQL As String
            Dim Onefield As Fennoza.AWSysPrevlige.SysEDIObjField
            Dim lFieldID As Int32
            Dim i As Int32
            ' Each grid row is saved back, then the template's field rows that are not among the saved
            ' ones are deleted. The grid therefore becomes the complete field list, and rows removed
            ' from it are gone after saving.
            Dim strIDs As String = "0"

            ' One field object is reused for every row, so each pass must reload or clear it
            ' before setting values.
            Onefield = New Fennoza.AWSysPrevlige.SysEDIObjField
            Onefield.SetService(g_objService)
            ' Stops at Count - 2, treating the last grid row as the new-row placeholder so it is
            ' not saved.
            For i = 0 To DataGridView1.Rows.Count() - 2
                lFieldID = g_objService.SB_MyVal(DataGridView1.Rows(i).Cells(0).Value)
                ' An ID of 1 or more updates the stored record. A blank or 0 ID means a row typed
                ' into the grid, and ClearData drops the values left from the previous row.
                If lFieldID >= 1 Then
                    Onefield.LoadFromDB(lFieldID)
                Else
                    Onefield.ClearData(False)
                End If
                Onefield.EDIObjectID = lEDIObjectID
                '设置字段
                Onefield.MatchColIdx = g_objService.SB_MyVal(DataGridView1.Rows(i).Cells("MatchColIdx").Value)
                Onefield.DataType = g_objService.SB_MyVal(DataGridView1.Rows(i).Cells("DataType").Value)
                Onefield.MTMatchSQL = g_objService.SB_MyTrim(DataGridView1.Rows(i).Cells("MTMatchSQL").Value)
                Onefield.FieldDefValue = g_objService.SB_MyTrim(DataGridView1.Rows(i).Cells("FieldDefValue").Value)
                Onefield.ObjPropertyName = g_objService.SB_MyTrim(DataGridView1.Rows(i).Cells("ObjPropertyName").Value)
                Onefield.ValidFlag = g_objService.SB_MyVal(DataGridView1.Rows(i).Cells("ValidFlag").Value)
                Onefield.MustFlag = g_objService.SB_MyVal(DataGridView1.Rows(i).Cells("MustFlag").Value)
                Onefield.EDIFieldNote = g_objService.SB_MyTrim(DataGridView1.Rows(i).Cells("EDIFieldNote").Value)
                Onefield.FieldName = g_objService.SB_MyTrim(DataGridView1.Rows(i).Cells("FieldName").Value)
                Onefield.OverWriteFlag = g_objService.SB_MyVal(DataGridView1.Rows(i).Cells("OverWriteFlag").Value)
                Onefield.SaveToDB()
                ' Appended after SaveToDB, so the list holds the ID the object carries once saved.
                ' Rows with IDs 5 and 9 give "0,5,9". The leading 0 keeps the NOT IN list valid
                ' when the grid has no rows.
                strIDs = strIDs & "," & Onefield.EDIObjFieldID
            Next
            ' Runs only after every row saved without error. If a row fails, the Catch skips this
            ' delete, so earlier rows stay updated and nothing is removed.
            strSQL = "Delete SysEDIObjField where EDIObjectID=" & lEDIObjectID & " And EDIObjFieldID Not In (" & strIDs & ")"
            g_objService.DB_ExecUpdateSQL(strSQL, False)
            MsgBox("保存成功!")
        Catch ex As Exception
            MsgBox("保存失败!" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Works on the grid's current row, not on the list selection. Rows that were never saved (ID
    ''' below 1) are skipped, because the script is stored on an existing field record.
    ''' </summary>
    Private Sub BtnScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnScript.Click
        Dim objfrm As frmEDICode
        Dim Onefield As Fennoza.AWSysPrevlige.SysEDIObjField
        Dim lFieldID As Int32

        objfrm = New frmEDICode()
        If DataGridView1.CurrentRow Is Nothing Then
            Exit Sub
        End If
        lFieldID = g_objService.SB_MyVal(DataGridView1.CurrentRow.Cells(0).Value)
        If lFieldID < 1 Then
            Exit Sub
        End If
        Onefield = New Fennoza.AWSysPrevlige.SysEDIObjField
        Onefield.SetService(g_objService)
        ' The record is reloaded from the database, so only FieldCvtScript changes here. Grid
        ' edits not yet saved for this row are not written, and the grid's script column does not
        ' refresh.
        If Onefield.LoadFromDB(lFieldID) Then
            objfrm.m_strScript = Onefield.FieldCvtScript
            objfrm.ShowDialog()
            If objfrm.m_bOK Then
                Onefield.FieldCvtScript = objfrm.m_strScript
                Onefield.SaveToDB()
                MsgBox("保存成功!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The local lEDIObjectID hides the form field, so the dialog gets the list selection, not the
    ''' template shown in the grid. Field rows the dialog stores for this template do not appear in
    ''' the grid until it is double-clicked again. Save removes field IDs the grid lacks, so reopen
    ''' the template before saving.
    ''' </summary>
    Private Sub BtnAddField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddField.Click
        Dim objfrmAdd As frmEDIAddDBField
        Dim lEDIObjectID As Int32
        If lvListview.SelectedItems.Count <= 0 Then
            Exit Sub
        End If
        objfrmAdd = New frmEDIAddDBField()
        lEDIObjectID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        If lEDIObjectID < 1 Then
            Exit Sub
        End If
        objfrmAdd.lEDIObjectID = lEDIObjectID
        objfrmAdd.ShowDialog()
    End Sub

    Private Sub BtnEditImpObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub BtnNewImpObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Edits the template's SaveBefScript. If LoadFromDB reports failure, no dialog opens.
    ''' Cancelling the dialog leaves the record unchanged.
    ''' </summary>
    Private Sub BtnScriptBef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnScriptBef.Click
        Dim objfrm As frmEDICode
        Dim lEDIObjectID As Int32
        Dim OneEDIObj As Fennoza.AWSysPrevlige.SysEDIObject

        If lvListview.SelectedItems.Count <= 0 Then
            Exit Sub
        End If
        objfrm = New frmEDICode()
        lEDIObjectID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        If lEDIObjectID < 1 Then
            Exit Sub
        End If
        ' Follows the same pattern as the other template script buttons: a fresh object per click,
        ' a service set before loading, and only the one script property replaced before SaveToDB.
        OneEDIObj = New Fennoza.AWSysPrevlige.SysEDIObject
        OneEDIObj.SetService(g_objService)
        If OneEDIObj.LoadFromDB(lEDIObjectID) Then
            objfrm.m_strScript = OneEDIObj.SaveBefScript
            objfrm.ShowDialog()
            If objfrm.m_bOK Then
                OneEDIObj.SaveBefScript = objfrm.m_strScript
                OneEDIObj.SaveToDB()
                MsgBox("保存成功!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as BtnScriptBef, but it reads and writes SaveAftScript.
    ''' </summary>
    Private Sub BtnScriptAft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnScriptAft.Click
        Dim objfrm As frmEDICode
        Dim lEDIObjectID As Int32
        Dim OneEDIObj As Fennoza.AWSysPrevlige.SysEDIObject

        If lvListview.SelectedItems.Count <= 0 Then
            Exit Sub
        End If
        objfrm = New frmEDICode()
        lEDIObjectID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        If lEDIObjectID < 1 Then
            Exit Sub
        End If
        OneEDIObj = New Fennoza.AWSysPrevlige.SysEDIObject
        OneEDIObj.SetService(g_objService)
        If OneEDIObj.LoadFromDB(lEDIObjectID) Then
            objfrm.m_strScript = OneEDIObj.SaveAftScript
            objfrm.ShowDialog()
            If objfrm.m_bOK Then
                OneEDIObj.SaveAftScript = objfrm.m_strScript
                OneEDIObj.SaveToDB()
                MsgBox("保存成功!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow, applied to AllOverScript.
    ''' </summary>
    Private Sub BtnScripOver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnScripOver.Click
        Dim objfrm As frmEDICode
        Dim lEDIObjectID As Int32
        Dim OneEDIObj As Fennoza.AWSysPrevlige.SysEDIObject

        If lvListview.SelectedItems.Count <= 0 Then
            Exit Sub
        End If
        objfrm = New frmEDICode()
        lEDIObjectID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        If lEDIObjectID < 1 Then
            Exit Sub
        End If
        OneEDIObj = New Fennoza.AWSysPrevlige.SysEDIObject
        OneEDIObj.SetService(g_objService)
        If OneEDIObj.LoadFromDB(lEDIObjectID) Then
            objfrm.m_strScript = OneEDIObj.AllOverScript
            objfrm.ShowDialog()
            If objfrm.m_bOK Then
                OneEDIObj.AllOverScript = objfrm.m_strScript
                OneEDIObj.SaveToDB()
                MsgBox("保存成功!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does not execute anything. The assembled text is only shown in frmSysShow for the user to
    ''' copy.
    ''' </summary>
    Private Sub BtnMakeSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMakeSQL.Click
        Dim OneEDIObj As Fennoza.AWSysPrevlige.SysEDIObject
        Dim lEDIObjectID As Int32
        Dim frmShow As frmSysShow
        Dim strText As String
        Dim strSQL As String

        If lvListview.SelectedItems.Count <= 0 Then
            Exit Sub
        End If
        lEDIObjectID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        If lEDIObjectID < 1 Then
            Exit Sub
        End If

        OneEDIObj = New Fennoza.AWSysPrevlige.SysEDIObject
        OneEDIObj.SetService(g_objService)
        ' Unlike the script buttons, the LoadFromDB result is not checked before EDIRuleIdx is
        ' read for the delete text.
        OneEDIObj.LoadFromDB(lEDIObjectID)
        ' The delete matches on EDIRuleIdx rather than EDIObjectID, so it targets every template
        ' sharing this rule index. Template 7 with rule index 3 yields "Delete From SysEDIObject
        ' Where EDIRuleIdx=3".
        strSQL = "Delete From SysEDIObject Where EDIRuleIdx=" & OneEDIObj.EDIRuleIdx & vbCrLf
        ' The filter starts with " And", and the same EDIObjectID condition is used for both the
        ' template table and its field table.
        strText = GetOneTable(False, False, "SysEDIObject", " And EDIObjectID=" & lEDIObjectID, False, Nothing, "")
        strText = strText & GetOneTable(False, False, "SysEDIObjField", " And EDIObjectID=" & lEDIObjectID, False, Nothing, "")

        frmShow = New frmSysShow()
        frmShow.strText = strSQL & strText
        frmShow.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same load, edit and save flow, applied to PreviewScript.
    ''' </summary>
    Private Sub BtnScriptPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnScriptPreview.Click
        Dim objfrm As frmEDICode
        Dim lEDIObjectID As Int32
        Dim OneEDIObj As Fennoza.AWSysPrevlige.SysEDIObject

        If lvListview.SelectedItems.Count <= 0 Then
            Exit Sub
        End If
        objfrm = New frmEDICode()
        lEDIObjectID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        If lEDIObjectID < 1 Then
            Exit Sub
        End If
        OneEDIObj = New Fennoza.AWSysPrevlige.SysEDIObject
        OneEDIObj.SetService(g_objService)
        If OneEDIObj.LoadFromDB(lEDIObjectID) Then
            objfrm.m_strScript = OneEDIObj.PreviewScript
            objfrm.ShowDialog()
            If objfrm.m_bOK Then
                OneEDIObj.PreviewScript = objfrm.m_strScript
                OneEDIObj.SaveToDB()
                MsgBox("保存成功!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow, applied to the template's CreateObjScript.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim objfrm As frmEDICode
        Dim lEDIObjectID As Int32
        Dim OneEDIObj As Fennoza.AWSysPrevlige.SysEDIObject

        If lvListview.SelectedItems.Count <= 0 Then
            Exit Sub
        End If
        objfrm = New frmEDICode()
        lEDIObjectID = Val(lvListview.SelectedItems(0).SubItems(1).Text)
        If lEDIObjectID < 1 Then
            Exit Sub
        End If
        OneEDIObj = New Fennoza.AWSysPrevlige.SysEDIObject
        OneEDIObj.SetService(g_objService)
        If OneEDIObj.LoadFromDB(lEDIObjectID) Then
            objfrm.m_strScript = OneEDIObj.CreateObjScript
            objfrm.ShowDialog()
            If objfrm.m_bOK Then
                OneEDIObj.CreateObjScript = objfrm.m_strScript
                OneEDIObj.SaveToDB()
                MsgBox("保存成功!")
            End If
        End If
    End Sub
End Class
