Imports System.Web.UI
Imports System.Web


Partial Public Class SysPrvMenuFolder
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Collects one CSS background rule per folder rendered by InitFolder. It grows across all
    ''' InitFolder calls of the request and starts empty, because a new page instance serves each
    ''' request.
    ''' </summary>
    Public strAllFolderImgs As String = ""
    ''' <summary>
    ''' Holds the trimmed ParaArr request value, set at the start of Page_Load.
    ''' </summary>
    Public strParaArr As String = ""

    ''' <summary>
    ''' Row source for the list view. Each row has seven string columns named "0" to "6", holding
    ''' the number, the row kind ("folder", "item" or "tree"), the indented caption, the permission
    ''' value, the page count, PvValIndex and PvBitIndex. InitFolder, GetMenuItemSubTree and
    ''' SubGetTreeFather all read or write it, and row order is display order.
    ''' </summary>
    Public oData As New DataTable

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Request's default indexer searches query string, form, cookies and server variables in
        ' turn, so ParaArr may come from any of them.
        strParaArr = G_objService.SB_MyTrim(Trim(Request("ParaArr")))

        ' The seven captions match the seven columns added below, in the same order, so keep both
        ' in step when adding a column.
        Me.CtlListViewMy1.CaptionString = "编号[0/0],Type[0/0],主菜单[2800/0],权限[600/2],页面数[600/2],Val[600/2],Bit[600/2]"
        oData.Columns.Add("0", System.Type.GetType("System.String"))
        oData.Columns.Add("1", System.Type.GetType("System.String"))
        oData.Columns.Add("2", System.Type.GetType("System.String"))
        oData.Columns.Add("3", System.Type.GetType("System.String"))
        oData.Columns.Add("4", System.Type.GetType("System.String"))
        oData.Columns.Add("5", System.Type.GetType("System.String"))
        oData.Columns.Add("6", System.Type.GetType("System.String"))

        Dim lAppType As Integer
        lAppType = G_objService.SB_MyVal(Request("AppType"))

        ' A positive system value 10014 overrides the request. For example, system value 12 with
        ' AppType=11 in the request lists the case 12 folders, while zero or less leaves the
        ' request value in force.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10014)) > 0 Then
            lAppType = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10014))
        End If

        Try
            ' Each branch selects folders by FolderIndex range or list and adds them in OrderIndex
            ' order. It then appends fixed folders by direct InitFolder calls, so those always
            ' come last, in call order. A value matching no case, such as 18, adds no rows, and
            ' SetData still runs with an empty table.
            Select Case lAppType
                ' Also covers zero and negative values. Folders 50, 59 and 100, and anything from
                ' 200 up, are left out.
                Case Is < 10
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex< 200  And ( FolderIndex!=100 and FolderIndex!=50 and FolderIndex!=59 ) Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Dim lngFolderID As Integer = G_objService.SB_MyVal(xoRS.Fields("FolderIndex").Value)

                        Call InitFolder(xoRS.Fields("FolderIndex").Value)

                        xoRS.MoveNext()
                    Loop
                Case 11
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=800 And FolderIndex<1000 Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop
                    ' InitFolder reads a folder without checking ValidFlag, so these fixed folders
                    ' are listed whether or not they are flagged valid.
                    Call InitFolder(11)
                    Call InitFolder(14)
                Case 12
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=1000 And FolderIndex<1200 Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop
                    Call InitFolder(11)
                    Call InitFolder(12)
                    Call InitFolder(13)
                    Call InitFolder(14)
                Case 50
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex=30 Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop
                    Call InitFolder(9)
                    Call InitFolder(14)
                Case 13
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And ((FolderIndex>=1200 And FolderIndex<1400) or FolderIndex=71 or FolderIndex=100) Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop
                    Call InitFolder(9)
                    Call InitFolder(11)
                    Call InitFolder(12)
                    Call InitFolder(14)
                    Call InitFolder(60)
                Case 14
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And( FolderIndex=59 or FolderIndex=100 ) Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop

                    Call InitFolder(9)
                    Call InitFolder(11)
                    Call InitFolder(12)
                    Call InitFolder(14)
                    Call InitFolder(60)
                Case 15
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 and ( FolderIndex=3005 or  FolderIndex=3000 or  FolderIndex=3002 or  FolderIndex=3001 or  FolderIndex=3003 or  FolderIndex=10001 or   FolderIndex=50 )  Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop

                    ' Folder 1019 is added on its own before the shared fixed folders, so it
                    ' follows the queried ones.
                    Call InitFolder(1019)

                    Call InitFolder(9)
                    Call InitFolder(11)
                    Call InitFolder(12)
                    Call InitFolder(14)
                    Call InitFolder(60)
                Case 16
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=1600 And FolderIndex<1800 Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop
                    Call InitFolder(11)
                    Call InitFolder(12)
                    Call InitFolder(14)
                Case 17
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=4000 And FolderIndex<4200 Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop
                    Call InitFolder(11)
                    Call InitFolder(14)
                Case 20
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=4800 And FolderIndex<5000 Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop
                    Call InitFolder(9)
                    Call InitFolder(11)
                    Call InitFolder(14)
                Case 100
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=9000 And FolderIndex<9500 Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop
                    Call InitFolder(14)
                Case 200
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 and ( ( FolderIndex>=6000 And FolderIndex<=6005  ) or FolderIndex=10002 ) Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop
                Case 300
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 and  FolderIndex=9  Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop
                    Call InitFolder(14)
                Case 9999
                    Dim xoRS As ADODB.Recordset
                    xoRS = G_objService.DB_ExecSelectSQL("Select * from SysMenuFolder Where ValidFlag=1 And FolderIndex>=9900 And FolderIndex<10000 Order By OrderIndex", False)
                    Do Until xoRS.EOF
                        Call InitFolder(xoRS.Fields("FolderIndex").Value)
                        xoRS.MoveNext()
                    Loop
                    Call InitFolder(14)
            End Select

            ' SetData runs only if every folder was built without error. An exception from any
            ' query skips it and is logged under InitMenuFolder, leaving the list without data.
            Me.CtlListViewMy1.SetData(oData, False)
            Me.CtlListViewMy1.DoNewUpdate = 896
        Catch ex As Exception
            Call G_objService.Sys_WriteDebug("InitMenuFolder", ex.Message)
        End Try
        ' Runs on both the success and the failure path, so the value left after Page_Load is 256
        ' whatever happened above.
        Me.CtlListViewMy1.DoNewUpdate = 256
        ' Both buttons call the client-side script functions DoPrvY and DoPrvN; the server code
        ' here only renders them.
        Me.CtlListViewMy1.AddBtn("BtnPrvY", "设为显示", "DoPrvY()", True, 70, False)
        Me.CtlListViewMy1.AddBtn("BtnPrvN", "设为隐藏", "DoPrvN()", True, 70, False)
    End Sub

    ''' <summary>
    ''' Appends one folder row, then each valid menu item of that folder in OrderIndex order, with
    ''' each item followed by its sub-menu rows, so the table reads folder, item, that item's tree
    ''' rows, next item. The string result is always empty and callers ignore it.
    ''' </summary>
    Private Function InitFolder(ByVal lFolderIdx As Integer) As String
        Dim strCodeCtlName As String
        Dim xoRS As ADODB.Recordset
        ' PrvVal comes from dbo.Fun_SysPrvGetBit with parameter 1501 and the row's own PvValIndex
        ' and PvBitIndex, the same formula used for items and tree rows. Fields are read without
        ' checking EOF, so a FolderIndex with no row makes ADODB raise an error that Page_Load
        ' catches.
        xoRS = G_objService.DB_ExecSelectSQL("Select *,dbo.Fun_SysPrvGetBit(" & G_objService.LG_GetParaInt(1501) & ",PvValIndex,PvBitIndex) AS PrvVal from SysMenuFolder Where FolderIndex=" & lFolderIdx.ToString, False)
        Dim lngCaptionIdx As Integer = G_objService.SB_MyVal(xoRS.Fields("FolderCapIndex").Value)
        ' The caption looked up by FolderCapIndex wins; the stored FolderCaption is used only when
        ' that lookup returns an empty string.
        Dim strCaption As String = G_objService.DB_GetFieldCaption(lngCaptionIdx) : If strCaption.Length = 0 Then strCaption = G_objService.SB_MyTrim(xoRS.Fields("FolderCaption").Value)

        ' Adds one rule per folder, each ending in CRLF, pointing at the folder's ExtFolderIMG
        ' file under the CtlXPBar icon folder.
        strCodeCtlName = System.IO.Path.GetFileNameWithoutExtension(G_objService.SB_MyTrim(xoRS.Fields("ExtFolderIMG").Value))
        strAllFolderImgs &= "." & strCodeCtlName & " {background: url(../SysBase/JScript/CtlXPBar/images/ico/" & G_objService.SB_MyTrim(xoRS.Fields("ExtFolderIMG").Value) & ") no-repeat center center;}" & vbCrLf

        Dim RW As System.Data.DataRow
        RW = oData.NewRow
        RW(0) = lFolderIdx
        RW(1) = "folder"

        RW(2) = strCaption
        RW(3) = G_objService.SB_MyTrim(xoRS.Fields("PrvVal").Value)
        ' Folder rows never get a page count.
        RW(4) = ""

        RW(5) = G_objService.SB_MyTrim(xoRS.Fields("PvValIndex").Value)
        RW(6) = G_objService.SB_MyTrim(xoRS.Fields("PvBitIndex").Value)

        oData.Rows.Add(RW)

        ' Items belong to the folder whose index equals their MenuItemType. FrmQty counts SysFrame
        ' rows whose MenuItemCode equals the item index, which CONVERT turns into text for the
        ' comparison.
        xoRS = G_objService.DB_ExecSelectSQL("Select *,dbo.Fun_SysPrvGetBit(" & G_objService.LG_GetParaInt(1501) & ",PvValIndex,PvBitIndex) AS PrvVal,(Select Count(*) From SysFrame Where MenuItemCode=CONVERT(varchar(20),MenuItemIdx)) AS FrmQty from SysMenuItem Where ValidFlag=1 And MenuItemType=" & lFolderIdx.ToString & " Order By OrderIndex", False)
        Do Until xoRS.EOF
            Dim lngCaptionIdx2 As Integer = G_objService.SB_MyVal(xoRS.Fields("ItemCapIndex").Value)
            Dim strCaption2 As String = G_objService.DB_GetFieldCaption(lngCaptionIdx2) : If strCaption2.Length = 0 Then strCaption2 = G_objService.SB_MyTrim(xoRS.Fields("Description").Value)

            RW = oData.NewRow
            RW(0) = G_objService.SB_MyTrim(xoRS.Fields("MenuItemIdx").Value)
            RW(1) = "item"
            ' Full-width spaces indent items one step under their folder in the caption column.
            RW(2) = "|　　|--" & strCaption2
            RW(3) = G_objService.SB_MyTrim(xoRS.Fields("PrvVal").Value)

            ' A zero count shows as a blank cell instead of 0.
            If G_objService.SB_MyTrim(xoRS.Fields("FrmQty").Value) > 0 Then
                RW(4) = G_objService.SB_MyTrim(xoRS.Fields("FrmQty").Value)
            Else
                RW(4) = ""
            End If

            RW(5) = G_objService.SB_MyTrim(xoRS.Fields("PvValIndex").Value)
            RW(6) = G_objService.SB_MyTrim(xoRS.Fields("PvBitIndex").Value)
            oData.Rows.Add(RW)

            ' A non-blank MenuTreeType names this item's sub-menu tree. Its rows are added
            ' straight after this item's row and before the next item.
            If G_objService.SB_MyTrim(xoRS.Fields("MenuTreeType").Value).Length > 0 Then
                Call GetMenuItemSubTree(G_objService.SB_MyTrim(xoRS.Fields("MenuTreeType").Value))
            End If

            xoRS.MoveNext()
        Loop


        Return ""
    End Function

    ''' <summary>
    ''' Adds the rows of one menu tree below the current item. Level 1 rows are skipped and level 2
    ''' rows are appended in order. Deeper rows are inserted right after their father and its
    ''' already-placed children. The string result is always empty.
    ''' </summary>
    Private Function GetMenuItemSubTree(ByVal lMenuTreeType As String) As String
        Dim xoRS As ADODB.Recordset
        ' Ordering by SubLevel first is what makes the insertion work: every level 2 row is in
        ' oData before any level 3 row looks for its father, and so on down. The tree type passes
        ' through SB_MyVal, so it enters the SQL as a number.
        xoRS = G_objService.DB_ExecSelectSQL("Select *,dbo.Fun_SysPrvGetBit(" & G_objService.LG_GetParaInt(1501) & ",PvValIndex,PvBitIndex) AS PrvVal,(Select Count(*) From SysFrame Where MenuItemCode=TreeItemNo) AS FrmQty  From SysMenuTree Where ValidFlag=1 And ItemMstType=" & G_objService.SB_MyVal(lMenuTreeType).ToString & " Order By SubLevel,OrderIndex", False)
        Do Until xoRS.EOF
            If G_objService.SB_MyTrim(xoRS.Fields("SubLevel").Value) > 1 Then
                Dim lngCaptionIdx As Integer = G_objService.SB_MyVal(xoRS.Fields("CaptionIdx").Value)
                Dim strCaption As String = G_objService.DB_GetFieldCaption(lngCaptionIdx) : If strCaption.Length = 0 Then strCaption = G_objService.SB_MyTrim(xoRS.Fields("ItemName").Value)

                Dim strBlankStr As String = ""
                Dim i As Integer
                ' The indent grows with depth. SubLevel 2 gives two pairs of full-width spaces, so
                ' the caption reads "▏", four full-width spaces, then "|--Caption"; SubLevel 3
                ' adds one more pair.
                For i = 1 To G_objService.SB_MyVal(xoRS.Fields("SubLevel").Value)
                    strBlankStr &= "　　"
                Next

                Dim RW As System.Data.DataRow
                RW = oData.NewRow
                RW(0) = G_objService.SB_MyTrim(xoRS.Fields("TreeItemNo").Value)
                RW(1) = "tree"
                RW(2) = "▏" & strBlankStr & "|--" & strCaption
                RW(3) = G_objService.SB_MyTrim(xoRS.Fields("PrvVal").Value)

                If G_objService.SB_MyTrim(xoRS.Fields("FrmQty").Value) > 0 Then
                    RW(4) = G_objService.SB_MyTrim(xoRS.Fields("FrmQty").Value)
                Else
                    RW(4) = ""
                End If

                RW(5) = G_objService.SB_MyTrim(xoRS.Fields("PvValIndex").Value)
                RW(6) = G_objService.SB_MyTrim(xoRS.Fields("PvBitIndex").Value)

                ' Level 2 rows need no father lookup and go to the end. At that point the end lies
                ' just after this item and its earlier level 2 rows.
                If G_objService.SB_MyTrim(xoRS.Fields("SubLevel").Value) < 3 Then
                    oData.Rows.Add(RW)
                Else
                    Dim lngFather As Integer
                    lngFather = Me.SubGetTreeFather(G_objService.SB_MyTrim(xoRS.Fields("FatherNo").Value), G_objService.SB_MyTrim(xoRS.Fields("TreeItemNo").Value))
                    ' When no father position is found, the row is dropped rather than appended.
                    If lngFather >= 0 Then oData.Rows.InsertAt(RW, lngFather)
                End If
            End If
            xoRS.MoveNext()
        Loop

        Return ""
    End Function

    ''' <summary>
    ''' Finds the index at which a child tree row is inserted: the first row after its father whose
    ''' number length differs from the child's. Rows right after the father whose numbers are as
    ''' long as strCurrNo count as earlier siblings and are stepped over, so children keep query
    ''' order. Example: father at row 5, rows 6 and 7 hold numbers as long as strCurrNo, and row 8
    ''' does not, so 8 is returned.
    ''' </summary>
    Private Function SubGetTreeFather(ByVal strFatherNo As String, ByVal strCurrNo As String) As Integer
        Dim i As Integer
        For i = 0 To oData.Rows.Count - 1
            ' Only "tree" rows can be fathers, and the first match wins. A FatherNo shared with a
            ' tree row of an earlier item therefore resolves to that earlier row.
            If oData.Rows(i)(1) = "tree" Then
                If oData.Rows(i)(0) = strFatherNo Then
                    Dim j As Integer
                    ' At most 20 following rows are checked. If all 20 match in length, this
                    ' father yields no index and the outer scan moves on to later rows, ending in
                    ' -1 if none match.
                    For j = 1 To 20
                        ' Reaching the end returns Rows.Count, and InsertAt with that index
                        ' appends the row.
                        If i + j >= oData.Rows.Count Then
                            Return i + j
                        End If
                        If oData.Rows(i + j)(0).ToString.Length <> strCurrNo.Length Then
                            Return i + j
                        End If
                    Next
                End If
            End If
        Next

        ' -1 tells GetMenuItemSubTree to drop the row.
        Return -1
    End Function

End Class
