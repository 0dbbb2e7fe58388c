''' <summary>
''' Lets a user pick which of ten standard buttons a form-list entry shows, and stores the choice as
''' a bit mask in the DoNewUpdate column of SysFormList, along with a template index. The caller
''' sets lFormList before the form loads. Load reads that row and InitObjTypeToGrid ticks the
''' checklist from the mask. On save, GetObjTypeFromGrid rebuilds the mask from the ticks and both
''' values go back to the same row.
''' </summary>
Public Class frmFormListStdBtn
    ''' <summary>
    ''' Key of the SysFormList row to read and update; it must be set before the form is shown,
    ''' because Load uses it straight away.
    ''' </summary>
    Public lFormList As Integer
    ''' <summary>
    ''' Button mask shared by Load, the two mapping methods and the save; it stays 0 when no row is
    ''' found.
    ''' </summary>
    Private lDoNewUpdate As Integer = 0

    Private Sub frmFormListStdBtn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Rst As ADODB.Recordset
        Dim sSQL As String
        ' Items are added in a fixed order, 0 to 9 (add, edit, delete, search, print, direct
        ' print, refresh, Excel, Excel search, reset), and both mapping methods address them by
        ' this position.
        lstBtn.Items.Clear()
        '按钮加入listColumn
        lstBtn.Items.Add("新增按钮", False)
        lstBtn.Items.Add("修改按钮", False)
        lstBtn.Items.Add("删除按钮", False)
        lstBtn.Items.Add("检索按钮", False)
        lstBtn.Items.Add("打印按钮", False)
        lstBtn.Items.Add("直打按钮", False)
        lstBtn.Items.Add("刷新按钮", False)
        lstBtn.Items.Add("EXCEL按钮", False)
        lstBtn.Items.Add("EX检索按钮", False)
        lstBtn.Items.Add("重置按钮", False)

        sSQL = "Select DoNewUpdate,TempletIndex From SysFormList Where FormListIndex=" & lFormList
        Rst = g_objservice.DB_ExecSelectSQL(sSQL, False)
        ' With no matching row the checklist is never filled from the database, so every item
        ' stays unticked and the template box is left unchanged.
        If Rst.EOF Then Exit Sub
        lDoNewUpdate = CInt(g_objservice.SB_MyVal(Rst("DoNewUpdate").Value))
        txtTempletIndex.Text = CStr(g_objservice.SB_MyVal(Rst("TempletIndex").Value))
        InitObjTypeToGrid()
    End Sub

    ''' <summary>
    ''' Bits 1, 8 and 1024 to 16384 have no item and are ignored; for example, a mask of 18 (2 + 16)
    ''' ticks only the add and delete items.
    ''' </summary>
    Public Sub InitObjTypeToGrid()

        If (lDoNewUpdate And 2) <> 0 Then
            lstBtn.SetItemChecked(0, True)
        Else
            lstBtn.SetItemChecked(0, False)
        End If

        If (lDoNewUpdate And 4) <> 0 Then
            lstBtn.SetItemChecked(1, True)
        Else
            lstBtn.SetItemChecked(1, False)
        End If

        If (lDoNewUpdate And 16) <> 0 Then
            lstBtn.SetItemChecked(2, True)
        Else
            lstBtn.SetItemChecked(2, False)
        End If

        If (lDoNewUpdate And 32) <> 0 Then
            lstBtn.SetItemChecked(3, True)
        Else
            lstBtn.SetItemChecked(3, False)
        End If

        If (lDoNewUpdate And 64) <> 0 Then
            lstBtn.SetItemChecked(4, True)
        Else
            lstBtn.SetItemChecked(4, False)
        End If

        If (lDoNewUpdate And 128) <> 0 Then
            lstBtn.SetItemChecked(5, True)
        Else
            lstBtn.SetItemChecked(5, False)
        End If

        If (lDoNewUpdate And 256) <> 0 Then
            lstBtn.SetItemChecked(6, True)
        Else
            lstBtn.SetItemChecked(6, False)
        End If

        If (lDoNewUpdate And 512) <> 0 Then
            lstBtn.SetItemChecked(7, True)
        Else
            lstBtn.SetItemChecked(7, False)
        End If

        If (lDoNewUpdate And 32768) <> 0 Then
            lstBtn.SetItemChecked(8, True)
        Else
            lstBtn.SetItemChecked(8, False)
        End If
        If (lDoNewUpdate And 65536) <> 0 Then
            lstBtn.SetItemChecked(9, True)
        Else
            lstBtn.SetItemChecked(9, False)
        End If
    End Sub
    Public Sub GetObjTypeFromGrid()
        ' The mask is rebuilt from zero, so any stored bit without an item is cleared on save;
        ' ticking edit and Excel gives 4 Or 512 = 516.
        lDoNewUpdate = 0
        If lstBtn.GetItemChecked(0) Then
            lDoNewUpdate = lDoNewUpdate Or 2
        End If
        If lstBtn.GetItemChecked(1) Then
            lDoNewUpdate = lDoNewUpdate Or 4
        End If
        If lstBtn.GetItemChecked(2) Then
            lDoNewUpdate = lDoNewUpdate Or 16
        End If
        If lstBtn.GetItemChecked(3) Then
            lDoNewUpdate = lDoNewUpdate Or 32
        End If

        If lstBtn.GetItemChecked(4) Then
            lDoNewUpdate = lDoNewUpdate Or 64
        End If
        If lstBtn.GetItemChecked(5) Then
            lDoNewUpdate = lDoNewUpdate Or 128
        End If
        If lstBtn.GetItemChecked(6) Then
            lDoNewUpdate = lDoNewUpdate Or 256
        End If

        If lstBtn.GetItemChecked(7) Then
            lDoNewUpdate = lDoNewUpdate Or 512
        End If

        If lstBtn.GetItemChecked(8) Then
            lDoNewUpdate = lDoNewUpdate Or 32768
        End If
        If lstBtn.GetItemChecked(9) Then
            lDoNewUpdate = lDoNewUpdate Or 65536
        End If
    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        Dim sSQL As String
        If MsgBox("保存设置？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Call GetObjTypeFromGrid()
        ' Val takes the leading number of the text, so an empty box stores 0 and "12a" stores 12.
        sSQL = "Update SysFormList Set TempletIndex=" & Val(txtTempletIndex.Text) & ",DoNewUpdate=" & lDoNewUpdate & " Where FormListIndex=" & lFormList
        g_objservice.DB_ExecUpdateSQL(sSQL, False)
        MsgBox("保存成功!")
    End Sub
End Class
