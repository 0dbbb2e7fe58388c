''' <summary>
''' Lists privilege entries, each with a type, an index, a ValIdx/BitIdx slot and valid and show
''' flags, and edits the entries the user selects. InitAllUsed reads the entries from
''' modDataTable.PrvGetUsedValBit, keeps those allowed by the filter checkboxes, sorts them and
''' refills lvListview; every checkbox change calls it again. The button handlers read the hidden
''' Index and Type columns of the selected rows, build SQL through modDataTable and run it with
''' g_objservice.DB_ExecUpdateSQL. Only the auto-assign button changes the visible rows; the others
''' leave the list as it was until it is rebuilt.
''' </summary>
Public Class frmPrvUsed
    ''' <summary>
    ''' Upper bound passed to PrvGetAvPrv when auto-assigning a slot; set once at load.
    ''' </summary>
    Private MaxValCount As Integer
    Private Sub frmMonthGrp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Column order fixes the sub-item positions the buttons read: 1 is Index, 2 is Type, 5 is
        ' ValIdx and 6 is BitIdx. Index and Type have width 0, so they are hidden but still hold
        ' data.
        lvListview.Columns.Add("", 30, HorizontalAlignment.Left)
        lvListview.Columns.Add("Index", 0, HorizontalAlignment.Left)
        lvListview.Columns.Add("Type", 0, HorizontalAlignment.Left)
        lvListview.Columns.Add("类型", 120, HorizontalAlignment.Left)
        lvListview.Columns.Add("名称", 290, HorizontalAlignment.Left)
        lvListview.Columns.Add("ValIdx", 70, HorizontalAlignment.Right)
        lvListview.Columns.Add("BitIdx", 70, HorizontalAlignment.Right)
        lvListview.Columns.Add("Valid", 60, HorizontalAlignment.Left)
        lvListview.Columns.Add("参与", 50, HorizontalAlignment.Left)

        ' A system value that is missing, zero or negative gives SB_MyVal a result of 0 or less,
        ' so the count falls back to 60.
        If g_objservice.SB_MyVal(g_objservice.DB_GetSystemValue(10115)) > 0 Then
            MaxValCount = CInt(g_objservice.SB_MyVal(g_objservice.DB_GetSystemValue(10115)))
        Else
            MaxValCount = 60
        End If
        Me.Text = Me.Text & "(当前系统 ValIndex数量为" & MaxValCount & ")"

        InitAllUsed()
    End Sub

    Private Sub InitAllUsed()
        ' Each row has seven columns: 0 type, 1 ValIdx, 2 BitIdx, 3 description, 4 index, 5 valid
        ' flag, 6 show flag.
        Dim arrUsedData(,) As String = modDataTable.PrvGetUsedValBit(0, False)
        Dim i As Integer

        Dim dtTemp As New DataTable
        dtTemp.Columns.Add("Index", Type.GetType("System.String"))
        dtTemp.Columns.Add("Type", Type.GetType("System.String"))
        dtTemp.Columns.Add("Desc", Type.GetType("System.String"))
        dtTemp.Columns.Add("ValIdx", Type.GetType("System.Int32"))
        dtTemp.Columns.Add("BitIdx", Type.GetType("System.Int32"))
        dtTemp.Columns.Add("ValidFlag", Type.GetType("System.Int32"))
        dtTemp.Columns.Add("PrvShowFlag", Type.GetType("System.Int32"))

        Dim CurrValRowCount As Integer
        Dim rowTemp As DataRow
        Dim bEnableAdd As Boolean
        Dim staffView As DataView
        Dim lvItem As ListViewItem

        ' The row count is the total element count divided by the seven columns per row. For
        ' example, 70 elements give 10 rows. This holds only while the second dimension is exactly
        ' 7.
        CurrValRowCount = arrUsedData.Length / 7
        For i = 0 To CurrValRowCount - 1
            bEnableAdd = False
            ' A row is kept only if its type matches one of these cases and that type's checkbox
            ' is ticked. Type 14, or any other code, always stays excluded.
            Select Case g_objservice.SB_MyVal(arrUsedData(i, 0))
                Case "10" '//FormList
                    If chkFormList.Checked = True Then bEnableAdd = True
                Case "11" '//MenuFolder
                    If chkMnuFolder.Checked = True Then bEnableAdd = True
                Case "12" '//MenuItem
                    If chkMnuItem.Checked = True Then bEnableAdd = True
                Case "13" '//MonthGrp
                    If chkMonGrp.Checked = True Then bEnableAdd = True
                Case "15" '//OpItemIdx
                    If chkOpItem.Checked = True Then bEnableAdd = True
                Case "16" '//MenuTree
                    If chkMnuTree.Checked = True Then bEnableAdd = True
                Case "17" '//FormListBtn
                    If chkFormBtn.Checked = True Then bEnableAdd = True
                Case "18" '//Tab
                    If chkTab.Checked = True Then bEnableAdd = True
            End Select

            ' The valid and show filters can only remove rows that the type filter let through. A
            ' flag below 1 (for example 0) drops the row.
            If chkValid.Checked = True Then
                If g_objservice.SB_MyVal(arrUsedData(i, 5)) < 1 Then
                    bEnableAdd = False
                End If
            End If

            If ChkShowFlag.Checked = True Then
                If g_objservice.SB_MyVal(arrUsedData(i, 6)) < 1 Then
                    bEnableAdd = False
                End If
            End If

            If bEnableAdd = True Then
                rowTemp = dtTemp.NewRow
                rowTemp("Type") = g_objservice.SB_MyVal(arrUsedData(i, 0))
                rowTemp("ValIdx") = g_objservice.SB_MyVal(arrUsedData(i, 1))
                rowTemp("BitIdx") = g_objservice.SB_MyVal(arrUsedData(i, 2))
                rowTemp("Desc") = arrUsedData(i, 3)
                rowTemp("Index") = arrUsedData(i, 4)
                rowTemp("ValidFlag") = g_objservice.SB_MyVal(arrUsedData(i, 5))
                rowTemp("PrvShowFlag") = g_objservice.SB_MyVal(arrUsedData(i, 6))
                dtTemp.Rows.Add(rowTemp)
            End If
        Next

        ' Sorting by slot puts entries that share a ValIdx/BitIdx pair next to each other. ToTable
        ' copies the rows in sorted order, so the loop below walks them in that order. Type and
        ' Index are string columns, so they sort as text.
        staffView = dtTemp.DefaultView
        staffView.Sort = "ValIdx ASC,BitIdx ASC,Type ASC,Index ASC"

        dtTemp = staffView.ToTable

        ' Rebuilding clears the list, so any selection and any in-place edits made by the
        ' auto-assign button are lost.
        lvListview.Items.Clear()
        For i = 0 To dtTemp.Rows.Count - 1
            rowTemp = dtTemp.Rows(i)
            ' The first column is a 1-based position in the sorted list, not a stored value.
            lvItem = lvListview.Items.Add(i + 1)
            lvItem.SubItems.Add(rowTemp("Index"))
            lvItem.SubItems.Add(rowTemp("Type"))
            ' Every row here passed the type filter, so exactly one case matches. The sub-item
            ' count stays the same, and ValIdx stays at position 5.
            Select Case rowTemp("Type").ToString
                Case "10"
                    lvItem.SubItems.Add("画面权限")
                Case "11"
                    lvItem.SubItems.Add("MenuFolder")
                Case "12"
                    lvItem.SubItems.Add("MenuItem")
                Case "13"
                    lvItem.SubItems.Add("MonthGrp")
                Case "15"
                    lvItem.SubItems.Add("OpItemIdx")
                Case "16"
                    lvItem.SubItems.Add("MenuTree")
                Case "17"
                    lvItem.SubItems.Add("FormListBtn")
                Case "18"
                    lvItem.SubItems.Add("Tab")
            End Select
            lvItem.SubItems.Add(rowTemp("Desc"))
            lvItem.SubItems.Add(rowTemp("ValIdx"))
            lvItem.SubItems.Add(rowTemp("BitIdx"))
            lvItem.SubItems.Add(rowTemp("ValidFlag"))
            lvItem.SubItems.Add(rowTemp("PrvShowFlag"))
        Next

    End Sub

  
    Private Sub chkFormList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFormList.CheckedChanged
        InitAllUsed()
    End Sub

    Private Sub chkFormBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFormBtn.CheckedChanged
        InitAllUsed()
    End Sub

    Private Sub chkMnuFolder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMnuFolder.CheckedChanged
        InitAllUsed()
    End Sub

    Private Sub chkMnuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMnuItem.CheckedChanged
        InitAllUsed()
    End Sub

    Private Sub chkMnuTree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMnuTree.CheckedChanged
        InitAllUsed()
    End Sub

    Private Sub chkMonGrp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMonGrp.CheckedChanged
        InitAllUsed()
    End Sub

    Private Sub chkOpItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOpItem.CheckedChanged
        InitAllUsed()
    End Sub

    Private Sub chkValid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkValid.CheckedChanged
        InitAllUsed()
    End Sub

    Private Sub chkTab_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTab.CheckedChanged
        InitAllUsed()
    End Sub


    Private Sub ChkShowFlag_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkShowFlag.CheckedChanged
        InitAllUsed()
    End Sub

    ''' <summary>
    ''' Gets a free slot for each selected row, starting the search at the ValIdx typed in
    ''' txtValIdxFrom, and shows it in the row. The SQL runs inside the loop, so each row's
    ''' assignment is written before the next row asks PrvGetAvPrv for a slot.
    ''' </summary>
    Private Sub BtnMakeAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMakeAuto.Click
        Dim i As Integer
        Dim Item As ListViewItem

        If lvListview.SelectedItems.Count < 1 Then
            Exit Sub
        End If

        If MsgBox("确实要把选择的自动分配可用的ValIdx和BitIdx?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Dim strSQL As String = ""
        Dim strTemp As String
        For i = 0 To lvListview.SelectedItems.Count - 1
            Item = lvListview.SelectedItems(i)
            ' The result is expected as "val,bit". Parts 1 and 2 are taken with a comma separator,
            ' so "5,3" sets ValIdx 5 and BitIdx 3.
            strTemp = modDataTable.PrvGetAvPrv(MaxValCount, CInt(g_objservice.SB_MyVal(txtValIdxFrom.Text)))
            ' If no slot comes back, the row keeps its current ValIdx/BitIdx, and those values are
            ' written back unchanged.
            If strTemp.Length > 0 Then
                Item.SubItems(5).Text = g_objservice.SB_SeperateGetItem(strTemp, 1, ",")
                Item.SubItems(6).Text = g_objservice.SB_SeperateGetItem(strTemp, 2, ",")
            End If
            ' Val turns empty or non-numeric cell text into 0 instead of raising an error.
            strSQL = strSQL & modDataTable.PrvSetValBitSQL(CInt(Item.SubItems(2).Text), Item.SubItems(1).Text, CInt(Val(Item.SubItems(5).Text)), CInt(Val(Item.SubItems(6).Text)))
            g_objservice.DB_ExecUpdateSQL(strSQL, False)
        Next

        MsgBox("操作成功!")
    End Sub

    Private Sub BtnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Concatenates one statement per selected row, keyed by the hidden Type and Index cells. It
    ''' returns an empty string when nothing is selected, so callers check the selection count
    ''' first.
    ''' </summary>
    Private Function SubSetPrvShow(ByVal bPrvShow As Boolean) As String
        Dim strSQL As String = ""
        Dim i As Integer
        Dim Item As ListViewItem

        For i = 0 To lvListview.SelectedItems.Count - 1
            Item = lvListview.SelectedItems(i)
            strSQL = strSQL & modDataTable.PrvSetPrvShowSQL(CInt(Item.SubItems(2).Text), Item.SubItems(1).Text, bPrvShow)
        Next
        Return strSQL
    End Function

    ''' <summary>
    ''' Gives every selected row the same ValIdx/BitIdx pair. Unlike auto-assign, it does not change
    ''' what the list shows.
    ''' </summary>
    Private Function SubSetPrvValBit(ByVal lVal As Integer, ByVal lBit As Integer) As String
        Dim strSQL As String = ""
        Dim i As Integer
        Dim Item As ListViewItem

        For i = 0 To lvListview.SelectedItems.Count - 1
            Item = lvListview.SelectedItems(i)
            strSQL = strSQL & modDataTable.PrvSetValBitSQL(CInt(Item.SubItems(2).Text), Item.SubItems(1).Text, lVal, lBit)
        Next
        Return strSQL
    End Function

    ''' <summary>
    ''' The Participate column in the list is not refreshed. It shows the new flag only after a
    ''' checkbox change rebuilds the list.
    ''' </summary>
    Private Sub BtnYesPrvShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYesPrvShow.Click
        If lvListview.SelectedItems.Count < 1 Then
            Exit Sub
        End If

        If MsgBox("确实要设置为进行权限控制?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Dim strSQL As String
        strSQL = SubSetPrvShow(True)

        g_objservice.DB_ExecUpdateSQL(strSQL, False)
        MsgBox("操作成功!")
    End Sub

    ''' <summary>
    ''' Same flow as setting the flag on, with the flag passed as False.
    ''' </summary>
    Private Sub BtnNoPrvShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNoPrvShow.Click
        If lvListview.SelectedItems.Count < 1 Then
            Exit Sub
        End If

        If MsgBox("确实要设置为不进行权限控制?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Dim strSQL As String
        strSQL = SubSetPrvShow(False)

        g_objservice.DB_ExecUpdateSQL(strSQL, False)
        MsgBox("操作成功!")
    End Sub

    ''' <summary>
    ''' -1 for both ValIdx and BitIdx marks the selected entries as having no slot. The list keeps
    ''' showing the old numbers until it is rebuilt.
    ''' </summary>
    Private Sub BtnClearValBitIdx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClearValBitIdx.Click
        If lvListview.SelectedItems.Count < 1 Then
            Exit Sub
        End If

        If MsgBox("确实要清空Val和Bit?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Dim strSQL As String
        strSQL = SubSetPrvValBit(-1, -1)

        g_objservice.DB_ExecUpdateSQL(strSQL, False)
        MsgBox("操作成功!")
    End Sub

 
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click

    End Sub
End Class
