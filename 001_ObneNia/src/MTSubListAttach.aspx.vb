' Builds the filter and toolbar for an attachment list of order pictures. The base condition
' arrives Base64 encoded in the query string, and one more condition chosen by FromType is
' appended to it using the IDs read from the request. The page also looks up a default document
' number, then passes the filter and upload, preview and download buttons to the list control. The
' form permission check runs last.
Imports CalvoBex
Public Class MTSubListAttach
    Inherits WelraVio.SysPageBase
    '***********************************************************
    '*Object:  MTSubListAttach  *New Create
    '*Function： 明细页的附件逻辑
    '***********************************************************
    Public lOBLID As Integer '订单ID
    Public lHBLID As Integer '运单ID

    Public lOutID As Integer '用于出库单、出库通知、出库装柜
    Public lFromType As Integer '1:用于出库单、出库通知、出库装柜
    Public lInnerType As Integer '内部类型,代表哪个明细页
    Public strObjNo As String '相关单号
    Public lPicShowType As Integer '图片冲洗类型
    Public lPicFromType As Integer '图片分类

    Public oSvcOrderPic As AWSvcMain.SvcOrderPic

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strSQL As String = ""

        ' The decoded AttSQL text is the start of the filter, and the FromType branch below
        ' appends to it.
        strSQL = G_objService.SB_Base64Decode(G_objService.SB_MyTrim(Request.QueryString("AttSQL")))
        lFromType = CInt(G_objService.SB_MyVal(Request.Item("FromType")))
        lOBLID = CInt(G_objService.SB_MyVal(Request.Item("OBLID")))
        lHBLID = CInt(G_objService.SB_MyVal(Request.Item("HBLID")))
        lOutID = CInt(G_objService.SB_MyVal(Request.Item("OutID")))
        lInnerType = CInt(G_objService.SB_MyVal(Request.Item("InnerType")))
        strObjNo = G_objService.SB_MyTrim(Request.Item("ObjNo"))
        '初始化控件
        ctPicFromType.Value = 0
        ' Display type starts at 7 and category at 0, and the public fields copy these control
        ' values so both agree on first load.
        chkPicShowType.Value = 7
        lPicShowType = chkPicShowType.Value
        lPicFromType = ctPicFromType.Value
        '拼接SQL,后续根据入参FromType具体扩展实现
        If lFromType = 0 Then
            strSQL &= " And SvcOrderPic.OrderBillID=" & lOBLID
        ElseIf lFromType = 1 Then
            strSQL &= " And SvcOrderPic.HBillID=" & lHBLID
        ElseIf lFromType = 2 Then
            strSQL &= " And SvcOrderPic.OutID1=" & lOutID
        ElseIf lFromType = 3 Then
            strSQL &= " And SvcOrderPic.OutID2=" & lOutID
        ElseIf lFromType = 4 Then
            strSQL &= " And SvcOrderPic.OutID3=" & lOutID
        ElseIf lFromType = 5 Then
            strSQL &= " And SvcOrderPic.OutID4=" & lOutID
        ElseIf lFromType = 6 Then
            strSQL &= " And SvcOrderPic.OutID5=" & lOutID
        ElseIf lFromType = 7 Then
            ' Single quotes in ObjNo are doubled so the number stays inside its string literal.
            strSQL &= " And SvcOrderPic.InnerType=" & lInnerType & " and DateTypeNo='" & Replace(strObjNo, "'", "''") & "'"
        End If

        Dim oRcd As ADODB.Recordset
        ' 默认单证
        oRcd = G_objService.DB_ExecSelectSQL("Select top 1 DocumentNo from MTDocument Where ValidFlag=1", False)
        If Not oRcd.EOF Then
            mtPicDocumentNo.Value = G_objService.SB_MyTrim(oRcd.Fields("DocumentNo").Value)
        End If

        Ctllistview1.AttSQL = strSQL
        Ctllistview1.AddBtn("btnUploadGrp", G_objService.DB_GetFieldCaption(50510401), "UploadGrp()", True, 90, False)
        Ctllistview1.AddBtn("btnShowPic", "预览图片", "ShowPic()", False, 70, False)
        Ctllistview1.AddBtn("btnDownFile", G_objService.DB_GetFieldCaption(7002222) & "," & G_objService.DB_GetFieldCaption(7002223), "DownPicFile(0)", False, 90, False)
        Ctllistview1.AddBtn("btnShowPic", "多选打包下载", "DownPicFile(1)", False, 90, False)
        Ctllistview1.DoNewUpdate = 276
        ' Runs after the list control has its filter and buttons.
        PrvCheck()
    End Sub
    Private Sub PrvCheck()
        PageChkPrvForm(Ctllistview1.FormIndex, Nothing, Ctllistview1)
    End Sub
End Class
