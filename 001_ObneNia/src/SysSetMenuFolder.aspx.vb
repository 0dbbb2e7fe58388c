Imports System.Data
Imports WelraVio.CustomControls

Public Class SysSetMenuFolder
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Gathers one CSS rule per folder passed to InitFolder. Each rule sets a background to that
    ''' folder's ExtFolderIMG icon under the CtlXPBar image folder, and the rules are joined by line
    ''' breaks and only ever appended to.
    ''' </summary>
    Public strAllFolderImgs As String = "" '记录所有的菜单Folder By ExtFolderIMG
    ''' <summary>
    ''' Holds the trimmed ParaArr request value; nothing in this class reads it after Page_Load sets
    ''' it.
    ''' </summary>
    Public strParaArr As String = ""
    ''' <summary>
    ''' The table shown by CtlListViewMy1 has six string columns named "0" to "5": number, row type,
    ''' caption, valid flag, PvValIndex and PvBitIndex, matching the caption string. InitFolder,
    ''' GetMenuItemSubTree and SubGetTreeFather all write or search it, so a row's position is its
    ''' display order.
    ''' </summary>
    Public oData As DataTable = New DataTable()
#Region "Web 窗体设计器生成的代码"
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents CtlListViewMy1 As CtlListViewMy
#End Region
    ''' <summary>
    ''' Builds the table's columns, picks the folder set from AppType, lets InitFolder fill one
    ''' block of rows per folder, then hands the finished table to the list control.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strParaArr = G_objService.SB_MyTrim(Request("ParaArr"))
        '编号,	类型,	主菜单,	权限值,	权限位 
        CtlListViewMy1.CaptionString = "编号[0/0],Type[0/0],主菜单[2800/0],有效[600/2],Val[600/2],Bit[600/2]"
        ' The columns must exist before any InitFolder call, since every row is made with
        ' oData.NewRow and filled by position 0 to 5.
        oData.Columns.Add("0", Type.GetType("System.String"))
        oData.Columns.Add("1", Type.GetType("System.String"))
        oData.Columns.Add("2", Type.GetType("System.String"))
        oData.Columns.Add("3", Type.GetType("System.String"))
        oData.Columns.Add("4", Type.GetType("System.String"))
        oData.Columns.Add("5", Type.GetType("System.String"))
        ' AppType decides which folders are listed. A value that matches no Case below, such as 10
        ' or 18, adds no rows, and the list is bound with its columns only.
        Dim lAppType As Integer = G_objService.SB_MyVal(Request("AppType"))
        Try
            Dim lFolderIdx As Integer

            ' Each branch first lists the valid folders of one FolderIndex range in OrderIndex
            ' order, then appends fixed folders by index. Every InitFolder call adds its rows
            ' after all earlier ones, so the call order here is the row order on screen.
            Select Case lAppType
                ' Any value below 10, including 0 and negative values, lists the folders under 200
                ' except 50, 59 and 100.
                Case Is < 10
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex< 200  And ( FolderIndex!=100 and FolderIndex!=50 and FolderIndex!=59 ) Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        lFolderIdx = G_objService.SB_MyVal(cmdTmp("FolderIndex").Value)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                Case 11
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=800 And FolderIndex<1000 Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                    If True Then
                        ' Fixed folders are added without a ValidFlag check, because InitFolder
                        ' reads a folder by its index alone. They always come after the range
                        ' folders, whatever their OrderIndex.
                        InitFolder(11)
                        InitFolder(14)
                    End If
                Case 12
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=1000 And FolderIndex<1200 Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                    InitFolder(11)
                    InitFolder(12)
                    InitFolder(13)
                    InitFolder(14)
                Case 13
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And ((FolderIndex>=1200 And FolderIndex<1400) or FolderIndex=71 or FolderIndex=100) Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                    ' PB使用，供财务业务员使用
                    InitFolder(9)
                    InitFolder(11)
                    InitFolder(12)
                    InitFolder(14)
                    InitFolder(60)
                Case 14
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And( FolderIndex=59 or FolderIndex=100 ) Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                    ' PB使用，供财务业务员使用
                    InitFolder(9)
                    InitFolder(11)
                    InitFolder(12)
                    InitFolder(14)
                    InitFolder(60)
                Case 15
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 and ( FolderIndex=3000 or  FolderIndex=3002 or  FolderIndex=3003 or FolderIndex=3005  or  FolderIndex=50  or  FolderIndex= 10001 )  Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                    ' PB使用，供财务业务员使用
                    InitFolder(9)
                    InitFolder(14)
                Case 16
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=1600 And FolderIndex<1800 Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                    InitFolder(11)
                    InitFolder(12)
                    InitFolder(14)
                    '2014-10-08 财务风险数据权限
                Case 17
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=4000 And FolderIndex<4200 Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                    InitFolder(11)
                    InitFolder(14)
                    '2014-10-08结束
                Case 20
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=4800 And FolderIndex<5000 Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                    ' PB使用，供财务业务员使用
                    InitFolder(9)
                    InitFolder(11)
                    InitFolder(14)
                Case 100 '智能仓库系统
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=9000 And FolderIndex<9500 Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                    InitFolder(14)
                Case 200 'van
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 and ( ( FolderIndex>=6000 And FolderIndex<=6005  ) or FolderIndex=10002 ) Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                Case 9999 '智能冷链系统
                    Dim cmdTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=9900 And FolderIndex<10000 Order By OrderIndex", False)
                    While Not (cmdTmp.EOF)
                        InitFolder(cmdTmp("FolderIndex").Value)
                        cmdTmp.MoveNext()
                    End While
                    InitFolder(14)
            End Select

            ' Binding happens only after every folder has been added. If any step throws, the
            ' catch skips both binding and the refresh button, so the control gets no data and no
            ' button.
            CtlListViewMy1.SetData(oData, False)
            ' The value 896 set here is replaced by 256 after the Try block, which runs whether or
            ' not an error occurred.
            CtlListViewMy1.DoNewUpdate = 896
            CtlListViewMy1.AddBtn("BtnRefresh", "刷新", "DoRefresh()", True, 0, False)
        Catch ex As Exception
            ' Only the message is logged, under the tag "InitMenuFolder"; rows added before the
            ' failure stay in oData.
            G_objService.Sys_WriteDebug("InitMenuFolder", ex.Message)
        End Try
        CtlListViewMy1.DoNewUpdate = 256
    End Sub

    '初始化一个folder及其下的itm
    Private Function InitFolder(ByVal lFolderIdx As Integer) As String
        'input para lFolderIdx :folder的idx
        Dim cmdTmp As ADODB.Recordset
        Dim lCapIdx As Integer
        Dim strCaption As String
        Dim lIntTmp As Integer
        Dim rowNew As DataRow
        Dim strImgFile As String
        ' Builds one folder block: the folder row itself, then each valid item of the folder in
        ' OrderIndex order. Each item is followed at once by its sub-tree rows from
        ' GetMenuItemSubTree, and the folder row is read without a ValidFlag filter.
        cmdTmp = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where FolderIndex=" + lFolderIdx.ToString(), False)
        ' The caption comes from DB_GetFieldCaption by FolderCapIndex; an empty result falls back
        ' to the stored FolderCaption text.
        lCapIdx = G_objService.SB_MyVal(cmdTmp("FolderCapIndex").Value)
        strCaption = G_objService.DB_GetFieldCaption(lCapIdx)
        If strCaption.Length = 0 Then
            strCaption = G_objService.SB_MyTrim(cmdTmp("FolderCaption").Value)
        End If
        ' Appends a CSS class rule whose background is the folder's ExtFolderIMG file, centred and
        ' not repeated.
        strImgFile = System.IO.Path.GetFileNameWithoutExtension(G_objService.SB_MyTrim(cmdTmp("ExtFolderIMG").Value))
        strAllFolderImgs += "." + strImgFile + " {background: url(../SysBase/JScript/CtlXPBar/images/ico/" + G_objService.SB_MyTrim(cmdTmp("ExtFolderIMG").Value) + ") no-repeat center center;}" + vbCrLf

        'Folder记录, 编号,	类型,	主菜单,	权限值,	权限位 
        rowNew = oData.NewRow()
        ' Column 0 holds the folder index and column 1 the marker "folder". Because
        ' SubGetTreeFather only looks at "tree" rows, it never takes this row for a parent.
        rowNew(0) = lFolderIdx
        rowNew(1) = "folder"
        rowNew(2) = strCaption
        rowNew(3) = G_objService.SB_MyTrim(cmdTmp("ValidFlag").Value)
        rowNew(4) = G_objService.SB_MyTrim(cmdTmp("PvValIndex").Value)
        rowNew(5) = G_objService.SB_MyTrim(cmdTmp("PvBitIndex").Value)
        oData.Rows.Add(rowNew)

        ' Items belong to a folder through a MenuItemType equal to the folder index, and only
        ' valid items are listed.
        cmdTmp = G_objService.DB_ExecSelectSQL("Select * from SysMenuItem Where ValidFlag=1 And MenuItemType=" + lFolderIdx.ToString() + " Order By OrderIndex", False)
        While Not (cmdTmp.EOF)
            'Stream菜单记录, 编号,	类型,	主菜单,	权限值,	权限位 
            lCapIdx = G_objService.SB_MyVal(cmdTmp("ItemCapIndex").Value)
            strCaption = G_objService.DB_GetFieldCaption(lCapIdx)
            If strCaption.Length = 0 Then
                strCaption = G_objService.SB_MyTrim(cmdTmp("Description").Value)
            End If
            rowNew = oData.NewRow()
            rowNew(0) = G_objService.SB_MyTrim(cmdTmp("MenuItemIdx").Value)
            rowNew(1) = "item"
            ' The prefix draws the item one step under its folder in the caption column.
            rowNew(2) = "|　　|--" + strCaption
            rowNew(3) = G_objService.SB_MyTrim(cmdTmp("ValidFlag").Value)
            rowNew(4) = G_objService.SB_MyTrim(cmdTmp("PvValIndex").Value)
            rowNew(5) = G_objService.SB_MyTrim(cmdTmp("PvBitIndex").Value)
            oData.Rows.Add(rowNew)
            ' Sub-tree rows are added before MoveNext, so they sit directly below their item and
            ' before the next item.
            If G_objService.SB_MyTrim(cmdTmp("MenuTreeType").Value).Length > 0 Then
                GetMenuItemSubTree(G_objService.SB_MyTrim(cmdTmp("MenuTreeType").Value))
            End If
            cmdTmp.MoveNext()
        End While
        ' Always returns an empty string, and callers ignore the result.
        Return ""
    End Function

    ''' <summary>
    ''' Adds the tree rows of one item. Level-2 nodes are appended at the end of oData, deeper nodes
    ''' are inserted below their parent through SubGetTreeFather, and level-1 nodes are not shown.
    ''' </summary>
    Private Function GetMenuItemSubTree(ByVal lMenuTreeType As String) As String
        Dim lCapIdx As Integer
        Dim cmdTmp As ADODB.Recordset
        Dim rowNew As DataRow
        Dim strCaption As String
        Dim strHint As String
        Dim lIntTmp, lIntTmp2 As Integer
        ' Val keeps the leading number of MenuTreeType, so "12" gives 12 and "abc" gives 0.
        ' Ordering by SubLevel first puts every level-2 row in the table before any level-3 row
        ' looks for its parent.
        cmdTmp = G_objService.DB_ExecSelectSQL("Select * From SysMenuTree Where ValidFlag=1 And ItemMstType=" + Val(lMenuTreeType).ToString(System.Globalization.CultureInfo.InvariantCulture) + " Order By SubLevel,OrderIndex", False)
        While Not (cmdTmp.EOF)
            If G_objService.SB_MyTrim(cmdTmp("SubLevel").Value) > 1 Then
                'Stream菜单记录, 编号,	类型,	主菜单,	权限值,	权限位 
                lCapIdx = G_objService.SB_MyVal(cmdTmp("CaptionIdx").Value)
                strCaption = G_objService.DB_GetFieldCaption(lCapIdx)
                If strCaption.Length = 0 Then
                    strCaption = G_objService.SB_MyTrim(cmdTmp("ItemName").Value)
                End If
                strHint = ""
                ' The indent grows with depth at two full-width spaces per level, so level 2 gets
                ' four spaces and level 3 gets six.
                For lIntTmp = 1 To G_objService.SB_MyVal(cmdTmp("SubLevel").Value)
                    strHint += "　　"
                Next
                rowNew = oData.NewRow()
                rowNew(0) = G_objService.SB_MyTrim(cmdTmp("TreeItemNo").Value)
                rowNew(1) = "tree"
                rowNew(2) = "▏" + strHint + "|--" + strCaption
                rowNew(3) = G_objService.SB_MyTrim(cmdTmp("ValidFlag").Value)
                rowNew(4) = G_objService.SB_MyTrim(cmdTmp("PvValIndex").Value)
                rowNew(5) = G_objService.SB_MyTrim(cmdTmp("PvBitIndex").Value)
                ' Level-2 rows go to the end, directly after the item and its earlier level-2
                ' rows. Deeper rows go where SubGetTreeFather points, and a row whose parent is
                ' not found (-1) is dropped.
                If G_objService.SB_MyTrim(cmdTmp("SubLevel").Value) < 3 Then
                    oData.Rows.Add(rowNew)
                Else
                    lIntTmp = SubGetTreeFather(G_objService.SB_MyTrim(cmdTmp("FatherNo").Value), G_objService.SB_MyTrim(cmdTmp("TreeItemNo").Value))
                    If lIntTmp >= 0 Then
                        oData.Rows.InsertAt(rowNew, lIntTmp)
                    End If
                End If
            End If
            cmdTmp.MoveNext()
        End While
        Return ""
    End Function

    ''' <summary>
    ''' Finds where a deeper tree row goes. The parent is the first "tree" row anywhere in oData
    ''' whose number equals strFatherNo, and the result is the first of the next 20 rows whose
    ''' number length differs from strCurrNo's, or the table end.
    ''' </summary>
    Private Function SubGetTreeFather(ByVal strFatherNo As String, ByVal strCurrNo As String) As Integer
        Dim lIntI, lIntJ As Integer
        For lIntI = 0 To oData.Rows.Count - 1
            If oData.Rows(lIntI)(1) = "tree" Then
                If oData.Rows(lIntI)(0) = strFatherNo Then
                    ' Example: the parent is at row 5, rows 6 and 7 have numbers as long as
                    ' strCurrNo, and row 8 is shorter, so 8 is returned and the new row lands
                    ' after rows 6 and 7. If all 20 rows match in length, the outer scan moves on
                    ' to the next matching parent, and -1 comes back when none remains.
                    For lIntJ = 1 To 20
                        If (lIntI + lIntJ) >= oData.Rows.Count Then
                            Return (lIntI + lIntJ)
                        End If
                        If oData.Rows(lIntI + lIntJ)(0).ToString.Length <> strCurrNo.Length Then
                            Return (lIntI + lIntJ)
                        End If
                    Next
                End If
            End If
        Next
        Return -1
    End Function

End Class
