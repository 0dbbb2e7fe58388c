''' <summary>
''' Lists the menu folders, menu items and menu tree nodes of one product type as a single indented
''' ListView and lets the user assign or clear their ValIdx/BitIdx privilege slots and their
''' privilege-display flag. Picking a type in cboPruduct, or toggling either filter checkbox, calls
''' InitPrvFolderList, which adds each folder row and then calls InitPrvFolderItemList for that
''' folder; each menu item with a tree then calls InitPrvMenuTree, so rows end up nested in display
''' order. Every row stores its key in sub-item 1 and a type code ("11", "12" or "16") in sub-item
''' 2, and the button handlers read these to build UPDATE statements for the selected rows.
''' MaxValCount, read once on load, caps automatic slot allocation.
''' </summary>
Public Class frmPrvMenu
    Private MaxValCount As Integer
    Private Sub frmMonthGrp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Column order fixes the sub-item indexes used everywhere else: 1 = key, 2 = type code, 4
        ' = caption, 5 = ValIdx, 6 = BitIdx, 7 = ValidFlag, 8 = PrvShowFlag; Index, Type and 类型
        ' have width 0 so they hold data without being visible.
        lvListview.Columns.Add("", 30, 0)
        lvListview.Columns.Add("Index", 0, 0)
        lvListview.Columns.Add("Type", 0, 0)
        lvListview.Columns.Add("类型", 0, 0)
        lvListview.Columns.Add("名称", 300, 0)
        lvListview.Columns.Add("ValIdx", 70, 0)
        lvListview.Columns.Add("BitIdx", 70, 0)
        lvListview.Columns.Add("Valid", 100, 0)
        lvListview.Columns.Add("参与", 50, 0)
        lvListview.Columns.Add("值", 300, 0)
        lvListview.Columns.Add("PrvAllItemID", 60, 0)

        ' A positive system value 10115 sets the slot count; zero, negative or non-numeric values
        ' fall back to 60, which is then shown in the title.
        If g_objservice.SB_MyVal(g_objservice.DB_GetSystemValue(10115)) > 0 Then
            MaxValCount = g_objservice.SB_MyVal(g_objservice.DB_GetSystemValue(10115))
        Else
            MaxValCount = 60
        End If
        Me.Text = Me.Text & "(当前系统 ValIndex数量为" & MaxValCount & ")"

        Dim strsql As String

        cboPruduct.Items.Clear()
        Dim lrc As ADODB.Recordset

        ' Only the distinct type names are loaded here; the list itself stays empty until a type
        ' is selected.
        lrc = g_objservice.DBConnection.Execute("Select Distinct TypeDesc From SysMenuFolder Order By TypeDesc")
        While lrc.EOF = False
            cboPruduct.Items.Add(g_objservice.SB_MyTrim(lrc.Fields("TypeDesc").Value))
            lrc.MoveNext()
        End While
        lrc.Close()

    End Sub

    ''' <summary>
    ''' strAttSQL arrives as a TypeDesc condition and gets the checkbox filters appended; the same
    ''' two checkboxes are re-read by the item and tree loaders, so all three levels are filtered
    ''' consistently.
    ''' </summary>
    Private Sub InitPrvFolderList(ByVal strAttSQL As String)
        lvListview.Items.Clear()

        Dim strsql As String
        Dim lbAdd As Integer
        Dim lrc As ADODB.Recordset
        Dim lvItem As ListViewItem
        Dim lbSub As ListViewItem.ListViewSubItem
        lbAdd = 0

        If chkValid.Checked = True Then
            strAttSQL = strAttSQL & " And SysMenuFolder.ValidFlag=1"
        End If

        If ChkShowFlag.Checked = True Then
            strAttSQL = strAttSQL & " And SysMenuFolder.PrvShowFlag=1"
        End If

        strsql = "Select FolderIndex,FolderCaption,PvValIndex,PvBitIndex,PrvShowFlag,ValidFlag,PrvShowFlag From SysMenuFolder"
        ' The base query and the extra " And ..." conditions are combined by SB_AddSQLString;
        ' ordering by ValidFlag Desc puts valid folders before invalid ones.
        strsql = g_objservice.SB_AddSQLString(strsql, strAttSQL)
        strsql = strsql & " Order By ValidFlag Desc,OrderIndex"
        lrc = g_objservice.DBConnection.Execute(strsql)

        While lrc.EOF = False

            lvItem = lvListview.Items.Add(lbAdd + 1)
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("FolderIndex").Value))
            lvItem.SubItems.Add("11") '菜单
            lvItem.SubItems.Add("11") '菜单
            lbSub = lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("FolderCaption").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PvValIndex").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PvBitIndex").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("ValidFlag").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PrvShowFlag").Value))

            ' Invalid folders are marked by caption text colour, while items and tree nodes below
            ' use background colour, so the level can be told apart.
            If g_objservice.SB_MyVal(lrc.Fields("ValidFlag").Value) < 1 Then
                lbSub.ForeColor = Color.OrangeRed
            End If

            ' Loading the folder's items right after adding its row makes them appear directly
            ' beneath it in the flat list.
            Call InitPrvFolderItemList(lrc.Fields("FolderIndex").Value)
            lrc.MoveNext()

        End While
        lrc.Close()
    End Sub

    ''' <summary>
    ''' strFolderIndex is placed into the SQL unquoted, so it is expected to be the numeric
    ''' FolderIndex, matched against MenuItemType.
    ''' </summary>
    Private Sub InitPrvFolderItemList(ByVal strFolderIndex As String)
        Dim strsql As String
        Dim lbAdd As Integer
        Dim lrc As ADODB.Recordset
        Dim lvItem As ListViewItem
        Dim lbSub As ListViewItem.ListViewSubItem
        Dim strAttSQL As String = ""

        If chkValid.Checked = True Then
            strAttSQL = " And SysMenuItem.ValidFlag=1"
        End If

        If ChkShowFlag.Checked = True Then
            strAttSQL = strAttSQL & " And SysMenuItem.PrvShowFlag=1"
        End If

        lbAdd = 0
        strsql = "Select MenuItemIdx,Description,SysMenuItem.PvValIndex,SysMenuItem.PvBitIndex,SysMenuItem.PrvShowFlag" & _
                    ",ValidFlag,MenuTreeType,PrvShowFlag From SysMenuItem Where MenuItemType=" & strFolderIndex
        strsql = g_objservice.SB_AddSQLString(strsql, strAttSQL)
        strsql = strsql & " Order By ValidFlag Desc,OrderIndex"
        lrc = g_objservice.DBConnection.Execute(strsql)


        While lrc.EOF = False
            lvItem = lvListview.Items.Add(lbAdd + 1)
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("MenuItemIdx").Value))
            lvItem.SubItems.Add("12") '子菜单
            lvItem.SubItems.Add("12") '子菜单
            ' Four leading spaces indent items under their folder caption.
            lbSub = lvItem.SubItems.Add("    " & g_objservice.SB_MyTrim(lrc.Fields("Description").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PvValIndex").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PvBitIndex").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("ValidFlag").Value))
            lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PrvShowFlag").Value))

            If g_objservice.SB_MyVal(lrc.Fields("ValidFlag").Value) < 1 Then
                lbSub.BackColor = Color.OrangeRed
            End If

            ' Only items with a positive MenuTreeType have tree nodes; the tree rows are added
            ' right after the item row, before the next item is read.
            If g_objservice.SB_MyVal(lrc.Fields("MenuTreeType").Value) > 0 Then
                Call InitPrvMenuTree(g_objservice.SB_MyTrim(lrc.Fields("MenuTreeType").Value))
            End If
            lrc.MoveNext()

        End While
        lrc.Close()
    End Sub

    ''' <summary>
    ''' Tree nodes are all rows whose TreeItemNo starts with strTreeNo; the quote doubling keeps the
    ''' value inside the LIKE literal. Level 1 rows are skipped, level 2 rows are appended in query
    ''' order, and deeper rows are inserted beneath their parent row found by FatherNo.
    ''' </summary>
    Private Sub InitPrvMenuTree(ByVal strTreeNo As String)
        Dim strsql As String
        Dim lbAdd As Integer
        Dim lrc As ADODB.Recordset
        Dim lvItem As ListViewItem
        Dim lvADD As ListViewItem
        Dim lbSub As ListViewItem.ListViewSubItem
        Dim lbTree As Integer
        Dim strHead As String
        Dim strAttSQL As String = ""
        Dim strHead1 As String

        If chkValid.Checked = True Then
            strAttSQL = " And SysMenuTree.ValidFlag=1"
        End If

        If ChkShowFlag.Checked = True Then
            strAttSQL = strAttSQL & " And SysMenuTree.PrvShowFlag=1"
        End If

        lbAdd = 0
        strsql = "Select TreeItemNo,ItemName,PvValIndex,PvBitIndex,SubLevel,PrvShowFlag,ValidFlag,FatherNo,PrvShowFlag From SysMenuTree Where TreeItemNo Like '" _
                    & Replace(strTreeNo, "'", "''") & "%'"
        strsql = g_objservice.SB_AddSQLString(strsql, strAttSQL)
        ' Sorting by TreeItemNo first is what lets a deeper node's parent already be in the list
        ' when SubGetTreeIdx looks for it.
        strsql = strsql & "  Order By TreeItemNo,SubLevel,OrderIndex"
        lrc = g_objservice.DBConnection.Execute(strsql)
        While lrc.EOF = False

            If g_objservice.SB_MyVal(lrc.Fields("SubLevel").Value) > 1 Then
                ' SubLevel comes back as trimmed text and is compared to the number 2 through VB's
                ' implicit conversion.
                If g_objservice.SB_MyTrim(lrc.Fields("SubLevel").Value) = 2 Then
                    lvItem = lvListview.Items.Add(lbAdd + 1)
                    lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("TreeItemNo").Value))
                    lvItem.SubItems.Add("16")
                    lvItem.SubItems.Add("16")
                    lbSub = lvItem.SubItems.Add("        |--" & g_objservice.SB_MyTrim(lrc.Fields("ItemName").Value))
                    lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PvValIndex").Value))
                    lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PvBitIndex").Value))
                    lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("ValidFlag").Value))
                    lvItem.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PrvShowFlag").Value))
                    If g_objservice.SB_MyVal(lrc.Fields("ValidFlag").Value) < 1 Then
                        lbSub.BackColor = Color.OrangeRed
                    End If
                Else
                    ' Indent grows with depth: a level-3 node gets 8 + 6 spaces before "|--", a
                    ' level-5 node 8 + 14; levels above 5 keep the two-space default.
                    strHead = "  "
                    strHead1 = g_objservice.SB_MyTrim(lrc.Fields("SubLevel").Value)
                    Select Case strHead1

                        Case 2
                            strHead = "  "

                        Case 3
                            strHead = "      "

                        Case 4
                            strHead = "          "

                        Case 5
                            strHead = "              "

                    End Select
                    ' lbTree is the row just below the parent; -1 means the parent is not in the
                    ' list, e.g. filtered out by a checkbox.
                    lbTree = SubGetTreeIdx(g_objservice.SB_MyTrim(lrc.Fields("FatherNo").Value))

                    If lbTree > 0 Then
                        ' Inserting at the fixed position under the parent means a later child of
                        ' the same parent lands above children inserted earlier.
                        lvADD = lvListview.Items.Insert(lbTree, lbAdd + 1)
                        lvADD.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("TreeItemNo").Value))
                        lvADD.SubItems.Add("16")
                        lvADD.SubItems.Add("16")
                        lbSub = lvADD.SubItems.Add("        " & strHead & "|--" & g_objservice.SB_MyTrim(lrc.Fields("ItemName").Value))
                        lvADD.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PvValIndex").Value))
                        lvADD.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PvBitIndex").Value))
                        lvADD.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("ValidFlag").Value))
                        lvADD.SubItems.Add(g_objservice.SB_MyTrim(lrc.Fields("PrvShowFlag").Value))
                        If g_objservice.SB_MyVal(lrc.Fields("ValidFlag").Value) < 1 Then
                            lbSub.BackColor = Color.OrangeRed
                        End If
                    Else
                        MsgBox("AAAA")
                    End If
                End If
            End If
            lrc.MoveNext()
        End While
        lrc.Close()
    End Sub

    ''' <summary>
    ''' Scans from the last row upward, comparing FatherNo with each row's key in sub-item 1, and
    ''' returns the matching index plus one so the caller inserts directly under it. Example: parent
    ''' at row 4 returns 5; no match returns -1. Folder, item and tree keys share the column, so the
    ''' bottom-most match wins.
    ''' </summary>
    Private Function SubGetTreeIdx(ByVal strFatherNo As String) As Integer
        Dim lbTree As Integer
        For lbTree = lvListview.Items.Count - 1 To 0 Step -1
            If lvListview.Items.Item(lbTree).SubItems.Item(1).Text = strFatherNo Then
                SubGetTreeIdx = lbTree + 1
                Exit Function
            End If
        Next

        SubGetTreeIdx = -1
    End Function

    Private Sub cboPruduct_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPruduct.SelectedIndexChanged
        ' The selected type name is quoted with single quotes doubled and becomes the folder
        ' filter.
        InitPrvFolderList(" And TypeDesc='" & Replace(CStr(cboPruduct.Items.Item(cboPruduct.SelectedIndex)), "'", "''") & "'")
    End Sub

    Private Sub chkValid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkValid.CheckedChanged
        ' Without a selected type there is nothing to reload, and SelectedIndex -1 would make
        ' Items.Item fail.
        If cboPruduct.SelectedIndex < 0 Then
            Exit Sub
        End If
        InitPrvFolderList(" And TypeDesc='" & Replace(CStr(cboPruduct.Items.Item(cboPruduct.SelectedIndex)), "'", "''") & "'")
    End Sub

    ''' <summary>
    ''' Writes the given ValIdx and BitIdx into each selected row's cells, then emits one UPDATE per
    ''' row, choosing the table from the type code; folder and item keys are numeric, tree keys are
    ''' quoted text. Statements are joined by CRLF, and rows with any other code add nothing.
    ''' </summary>
    Private Function SubGetUpdateSQL(ByVal lOPType As Integer, ByVal lValIdx As Integer, ByVal lBitIdx As Integer) As String
        Dim lbLoop As Integer
        Dim lvItem As ListViewItem
        Dim strSQL As String
        strSQL = ""
        For lbLoop = 0 To lvListview.SelectedItems.Count - 1
            lvItem = lvListview.SelectedItems(lbLoop)
            lvItem.SubItems.Item(5).Text = lValIdx
            lvItem.SubItems.Item(6).Text = lBitIdx
            Select Case lvItem.SubItems.Item(2).Text
                Case "11"
                    strSQL = strSQL & "Update SysMenuFolder Set PvValIndex=" & lvItem.SubItems.Item(5).Text & ",PvBitIndex=" _
                          & lvItem.SubItems.Item(6).Text & " Where FolderIndex=" & lvItem.SubItems.Item(1).Text & vbCrLf
                Case "12"
                    strSQL = strSQL & "Update SysMenuItem Set PvValIndex=" & lvItem.SubItems.Item(5).Text & ",PvBitIndex=" _
                          & lvItem.SubItems.Item(6).Text & " Where MenuItemIdx=" & lvItem.SubItems.Item(1).Text & vbCrLf
                Case "16"
                    strSQL = strSQL & "Update SysMenuTree Set PvValIndex=" & lvItem.SubItems.Item(5).Text & ",PvBitIndex=" _
                         & lvItem.SubItems.Item(6).Text & " Where TreeItemNo='" & Replace(lvItem.SubItems.Item(1).Text, "'", "''") & "'" & vbCrLf

            End Select

        Next
        SubGetUpdateSQL = strSQL
    End Function

    Private Sub BtnMakeAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMakeAuto.Click
        If lvListview.SelectedItems.Count < 1 Then
            Exit Sub
        End If
        ' Every selected row gets its own slot from PrvGetAvPrv, searched from the ValIdx typed in
        ' txtValIdxFrom up to MaxValCount.
        If MsgBox("确实要把选择的自动分配可用的ValIdx和BitIdx?", vbYesNo) = MsgBoxResult.No Then Exit Sub

        Dim strSQL As String
        Dim lbLoop As Integer
        Dim lvItem As ListViewItem
        Dim strOK As String
        strSQL = ""
        For lbLoop = 0 To lvListview.SelectedItems.Count - 1
            lvItem = lvListview.SelectedItems(lbLoop)
            strOK = PrvGetAvPrv(MaxValCount, g_objservice.SB_MyVal(txtValIdxFrom.Text))
            ' An empty result leaves the row's current cells unchanged; otherwise "a,b" is split
            ' into ValIdx a and BitIdx b.
            If strOK.Length > 0 Then
                lvItem.SubItems.Item(5).Text = g_objservice.SB_SeperateGetItem(strOK, 1, ",")
                lvItem.SubItems.Item(6).Text = g_objservice.SB_SeperateGetItem(strOK, 2, ",")
            End If
            ' The SQL is built from the cell text through Val, so an empty cell is written as 0.
            strSQL = strSQL & PrvSetValBitSQL(lvItem.SubItems.Item(2).Text, lvItem.SubItems.Item(1).Text, Val(lvItem.SubItems.Item(5).Text), Val(lvItem.SubItems.Item(6).Text))
            ' Executing inside the loop stores each row's slot before the next PrvGetAvPrv call
            ' runs.
            g_objservice.DB_ExecUpdateSQL(strSQL, False)
        Next

        MsgBox("操作成功!")
    End Sub
    ''' <summary>
    ''' Builds one PrvSetPrvShowSQL statement per selected row from its type code and key,
    ''' concatenated in selection order.
    ''' </summary>
    Private Function SubSetPrvShow(ByVal bPrvShow As Boolean) As String
        Dim lbLoop As Integer
        Dim lvItem As ListViewItem
        Dim strSQL As String
        strSQL = ""
        For lbLoop = 0 To lvListview.SelectedItems.Count - 1
            lvItem = lvListview.SelectedItems(lbLoop)
            strSQL = strSQL & PrvSetPrvShowSQL(lvItem.SubItems.Item(2).Text, lvItem.SubItems.Item(1).Text, bPrvShow)
        Next
        SubSetPrvShow = strSQL
    End Function

    ''' <summary>
    ''' Same as SubSetPrvShow but applies one fixed Val/Bit pair to every selected row; the list
    ''' cells are not updated here.
    ''' </summary>
    Private Function SubSetPrvValBit(ByVal lVal As Integer, ByVal lBit As Integer) As String
        Dim lbLoop As Integer
        Dim lvItem As ListViewItem
        Dim strSQL As String
        strSQL = ""
        For lbLoop = 0 To lvListview.SelectedItems.Count - 1
            lvItem = lvListview.SelectedItems(lbLoop)
            strSQL = strSQL & PrvSetValBitSQL(lvItem.SubItems.Item(2).Text, lvItem.SubItems.Item(1).Text, lVal, lBit)
        Next
        SubSetPrvValBit = strSQL
    End Function

    Private Sub BtnNoPrvShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNoPrvShow.Click
        If lvListview.SelectedItems.Count < 1 Then
            Exit Sub
        End If
        ' The flag is written only to the database; toggling a filter checkbox reloads the list to
        ' show it.
        If MsgBox("确实要设置为不进行权限控制?", vbYesNo) = MsgBoxResult.No Then Exit Sub
        Dim strSQL As String
        strSQL = SubSetPrvShow(False)
        g_objservice.DB_ExecUpdateSQL(strSQL, False)
        MsgBox("操作成功!")
    End Sub

    Private Sub BtnYesPrvShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYesPrvShow.Click
        If lvListview.SelectedItems.Count < 1 Then
            Exit Sub
        End If
        If MsgBox("确实要设置为进行权限控制?", vbYesNo) = MsgBoxResult.No Then Exit Sub
        Dim strSQL As String
        strSQL = SubSetPrvShow(True)
        g_objservice.DB_ExecUpdateSQL(strSQL, False)
        MsgBox("操作成功!")
    End Sub


    Private Sub ChkShowFlag_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkShowFlag.CheckedChanged
        If cboPruduct.SelectedIndex < 0 Then
            Exit Sub
        End If
        InitPrvFolderList(" And TypeDesc='" & Replace(CStr(cboPruduct.Items.Item(cboPruduct.SelectedIndex)), "'", "''") & "'")
    End Sub

    Private Sub BtnClearValBitIdx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClearValBitIdx.Click
        If lvListview.SelectedItems.Count < 1 Then
            Exit Sub
        End If
        If MsgBox("确实要清空Val和Bit?", vbYesNo) = MsgBoxResult.No Then Exit Sub
        Dim strSQL As String
        ' -1 for both Val and Bit is the value written when clearing a row's slot.
        strSQL = SubSetPrvValBit(-1, -1)
        g_objservice.DB_ExecUpdateSQL(strSQL, False)
        MsgBox("操作成功!")
    End Sub

    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click

    End Sub
End Class
