''' <summary>
''' 首页: 菜单树, 由 SysMenuFolder(FolderIndex&lt;200) 及其 SysMenuItem(MenuItemType=FolderIndex) 按权限位生成
''' </summary>
Public Class SysMain
    Inherits WelraVio.SysPageBase

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' All valid items are loaded in one query and then filtered in memory for each folder.
        Dim dtItem As DataTable = G_objService.DB_ExecSelectSQLTable("Select * From SysMenuItem Where ValidFlag=1", False)
        For Each rsF As DataRow In G_objService.DB_ExecSelectSQLTable("Select * From SysMenuFolder Where ValidFlag=1 And FolderIndex<200 Order By OrderIndex", False).Rows
            If SubHasPrv(rsF) Then
                CtlTree1.AddTreeNode("F" & rsF("FolderIndex"), "", SubCaption(rsF("FolderCapIndex"), rsF("FolderCaption")), "", "", "")
                ' Items matching this folder's FolderIndex are taken in OrderIndex order. A folder
                ' that passes its own check is added even when none of its items pass.
                For Each rsI As DataRow In dtItem.Select("MenuItemType=" & rsF("FolderIndex"), "OrderIndex")
                    If SubHasPrv(rsI) Then
                        ' The parent key is the folder key built above, "F" plus FolderIndex,
                        ' which places the item under that folder.
                        CtlTree1.AddTreeNode("I" & rsI("MenuItemIdx"), "F" & rsF("FolderIndex"), SubCaption(rsI("ItemCapIndex"), rsI("Description")), G_objService.SB_MyTrim(rsI("ItemIMG")), "", G_objService.SB_MyTrim(rsI("ItemURL")))
                    End If
                Next
            End If
        Next
    End Sub

    '权限位: PvValIndex>0 时须有 PvBitIndex 位 (同 CtlTree)
    Private Function SubHasPrv(ByVal rs As DataRow) As Boolean
        Dim lPvValIndex As Integer = G_objService.SB_MyVal(rs("PvValIndex"))
        ' Rows with PvValIndex 0 or less always pass. Otherwise bit PvBitIndex of that privilege
        ' value must be set: with PvBitIndex 3 the mask is 8, so 12 passes and 4 does not.
        Return lPvValIndex <= 0 Or (G_objService.PV_GetPreviligeValue(lPvValIndex) And CLng(2 ^ G_objService.SB_MyVal(rs("PvBitIndex")))) <> 0
    End Function

    Private Function SubCaption(ByVal lCapIdx As Object, ByVal strDefault As Object) As String
        Dim strCaption As String = G_objService.DB_GetFieldCaption(G_objService.SB_MyVal(lCapIdx))
        ' An empty field caption falls back to the row's own trimmed text.
        If strCaption.Length = 0 Then strCaption = G_objService.SB_MyTrim(strDefault)
        Return strCaption
    End Function

End Class
