Imports Fennoza.AWTruckMain
Imports Fennoza.AWSvcMain
Imports Fennoza.AWTruckBase

''' <summary>
''' Page class whose Page_Load reads NodeType and TrkCarBillID from the request into fields, and
''' whose BtnSave click uses NodeType to pick one routine; the truck-bill routines each walk the
''' comma-separated bill IDs, check each bill's status, write order node dates, update TrkCarBill
''' and push a notification.
''' </summary>
Public Class TMSLoadingOver
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Shared by the loading and departure routines: MakeLoading loads it from the bill's first
    ''' SvcOrderNode row, and every MakeEachSave call, for bills and for orders, goes through this
    ''' one instance.
    ''' </summary>
    Dim oOBLNode As New Fennoza.AWTruckMain.SvcOrderNode ' 第一个状态
    ''' <summary>
    ''' Reloaded by LoadFromDB for each ID in a loop, so its properties always describe the bill
    ''' currently being processed.
    ''' </summary>
    Dim oTrkCarBill As New Fennoza.AWTruckMain.TrkCarBill
    ''' <summary>
    ''' Set to 1 at the end of MakeLoading, MakeDeparture and MakeUpArriDate, whatever the per-bill
    ''' outcome.
    ''' </summary>
    Public lok As Integer = 0
    ''' <summary>
    ''' Taken from the NodeType request value; 1 to 5 choose both the title in Page_Load and the
    ''' routine in BtnSave_ServerClick.
    ''' </summary>
    Dim lMyNodeType As Integer = 0 '功能ID
    Public strMyTitle As String = ""
    ''' <summary>
    ''' Comma-separated truck bill IDs, for example "12,15".
    ''' </summary>
    Dim strMyTrkCarBillID As String = ""

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oOBLNode.SetService(G_objService)
        oTrkCarBill.SetService(G_objService)
        ' Read on every request, postbacks included, because page fields are rebuilt each request
        ' and the click handler depends on both values.
        lMyNodeType = G_objService.SB_MyVal(Request("NodeType"))
        strMyTrkCarBillID = G_objService.SB_MyTrim(Request("TrkCarBillID")) 'TO单

        ' A NodeType with no matching case leaves strMyTitle empty.
        Select Case lMyNodeType
            Case 1
                strMyTitle = "到库装车"
            Case 2
                strMyTitle = "发车"
            Case 3
                strMyTitle = "签收"
            Case 4
                strMyTitle = "完成"
            Case 5
                strMyTitle = "修改车皮到站时间"
        End Select

        Dim lUserID As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.SysAuditNew
        ' The date is preset only on the first request, so on postback the dispatcher's chosen
        ' value survives; every save routine uses it as the node date.
        If Not (Page.IsPostBack) Then
            dtOrderNode3Date.Value = Now()
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' Any NodeType outside 1 to 5 makes the click do nothing.
        Select Case lMyNodeType

            Case 1
                Call MakeLoading()
            Case 2
                Call MakeDeparture()
            Case 3
                Call MakeSign()
            Case 4
                Call MakeCarry()
            Case 5
                Call MakeUpArriDate()
        End Select
    End Sub

    '' 到库装车
    Private Sub MakeLoading()
        Dim lCarBillID As Integer
        Dim lOrderBillID As Integer
        Dim strSql As String
        Dim strSelSql As String = ""
        Dim OrderDT As DataTable = Nothing
        Dim i As Integer
        ' For "12,15" the count is 2 and the items are 12 then 15; an item whose value is not
        ' above zero gets the not-found message and is skipped.
        For i = 1 To G_objService.SB_SeperateGetCount(strMyTrkCarBillID, ",")
            lCarBillID = G_objService.SB_SeperateGetItem(strMyTrkCarBillID, i, ",")
            If lCarBillID > 0 Then
                If oTrkCarBill.LoadFromDB(lCarBillID) Then
                    ' Only bills in status 5 go on; any other status sets the message and leaves
                    ' that bill's data unchanged.
                    If oTrkCarBill.CarBillStatus <> 5 Then
                        m_strErrorMsg = "状态不为调度受理无法保存"
                    Else
                        ''2.更改节点状态
                        '3.1更改TO的状态为30装车
                        '3.0更改节点的日期
                        Dim strOrderNodeSql As String = "select OrderNodeID from SvcOrderNode where TrkCarBillID=" & lCarBillID
                        ' Only the first node row of the bill is used to load oOBLNode.
                        Dim OrderNodeDT As DataTable = G_objService.DB_ExecSelectSQLTable(strOrderNodeSql, False)
                        If OrderNodeDT.Rows.Count > 0 Then
                            oOBLNode.LoadFromDB(OrderNodeDT.Rows(0)("OrderNodeID"))
                        End If
                        ' Node 3 is saved for the bill itself (order ID -1) first; status 30 and
                        ' the per-order nodes follow only when this save succeeds.
                        If oOBLNode.MakeEachSave(-1, oTrkCarBill.TrkCarBillID, 3, dtOrderNode3Date.Value, "") Then
                            If G_objService.DB_ExecUpdateSQL("Update TrkCarBill Set CarBillStatus=30 Where TrkCarBillID =" & lCarBillID, False) Then
                                strSelSql = ""
                                strSelSql &= vbCrLf & "Select "
                                strSelSql &= vbCrLf & vbTab & "TrkTransBill.OrderBillID"
                                strSelSql &= vbCrLf & "From "
                                strSelSql &= vbCrLf & vbTab & "TrkTransBill"
                                strSelSql &= vbCrLf & "Where "
                                strSelSql &= vbCrLf & vbTab & "TrkTransBill.TrkCarBillID=" & lCarBillID

                                ' Orders on the bill are found through TrkTransBill; each gets
                                ' node 3 with the same date, and the result of these per-order
                                ' saves is not checked.
                                OrderDT = G_objService.DB_ExecSelectSQLTable(strSelSql, False)
                                If OrderDT.Rows.Count > 0 Then
                                    Dim j As Integer
                                    For j = 0 To OrderDT.Rows.Count - 1
                                        lOrderBillID = G_objService.SB_MyVal(OrderDT.Rows(j)("OrderBillID"))
                                        oOBLNode.MakeEachSave(lOrderBillID, -1, 3, dtOrderNode3Date.Value, "")  '第一个节点状态到库装车）
                                    Next j
                                End If
                                Dim oCarBillStatus As New Fennoza.AWTruckMain.TrkCarBill_Status
                                oCarBillStatus.SetService(G_objService)
                                ' Notification kind 1 carries the chosen date formatted as
                                ' yyyy-MM-dd HH:mm:ss.
                                oCarBillStatus.PushCarBillnotification(lCarBillID, 1, dtOrderNode3Date.Value.ToString("yyyy-MM-dd HH:mm:ss")) '推送消息
                                ' m_strErrorMsg is reassigned for each bill, so the text left
                                ' after the loop comes from the last ID processed.
                                m_strErrorMsg = "装车成功！"
                                lok = 1
                            End If
                        End If
                    End If
                Else
                    m_strErrorMsg = "Save Data But Load Error!" & oTrkCarBill.ErrorMessage & "Key=" & lCarBillID
                End If
            Else
                m_strErrorMsg = "找不到订单信息Key=" & lCarBillID
            End If
        Next
        lok = 1
    End Sub
    '' 发车
    Private Sub MakeDeparture()
        ' The trace and status helpers are created once and reused for every bill in the loop.
        Dim oTrkTrace As New Fennoza.AWTruckMain.TrkTrace
        oTrkTrace.SetService(G_objService)
        Dim lCarBillID As Integer

        Dim oCarBillStatus As New Fennoza.AWTruckMain.TrkCarBill_Status
        oCarBillStatus.SetService(G_objService)

        Dim lOrderBillID As Integer
        Dim strSelSql As String = ""
        Dim OrderDT As DataTable = Nothing
        Dim i As Integer
        For i = 1 To G_objService.SB_SeperateGetCount(strMyTrkCarBillID, ",")
            lCarBillID = G_objService.SB_SeperateGetItem(strMyTrkCarBillID, i, ",")
            If lCarBillID > 0 Then
                If oTrkCarBill.LoadFromDB(lCarBillID) Then
                    ' Departure requires status 30, which is the status MakeLoading sets.
                    If oTrkCarBill.CarBillStatus <> 30 Then
                        m_strErrorMsg = "状态不为装车，无法保存"
                    Else
                        ' The status helper moves the bill to 50 first, then nodes 4 and 5 are
                        ' saved for the bill with the same date.
                        oCarBillStatus.UpDateOrderStatus(lCarBillID, 50)
                        oOBLNode.MakeEachSave(-1, lCarBillID, 4, dtOrderNode3Date.Value, "") 'TO第六个节点状态运输发车）
                        oOBLNode.MakeEachSave(-1, lCarBillID, 5, dtOrderNode3Date.Value, "") 'TO第7个节点状态清关完成）

                        ' Sets status 50, the stowage flag, and both the stowage and actual
                        ' departure dates to the chosen date, with the person number from
                        ' LG_GetParaStr(101); the order nodes below are written only if this
                        ' update succeeds, while the trace and notification further down run
                        ' either way.
                        If G_objService.DB_ExecUpdateSQL("Update TrkCarBill Set CarBillStatus=50,StowageFlag=1,StowageDate='" & dtOrderNode3Date.Value & "',StowagePersonNo='" & G_objService.LG_GetParaStr(101) & "',CarActDepartDate='" & dtOrderNode3Date.Value & "' Where TrkCarBillID =" & oTrkCarBill.TrkCarBillID, False) Then
                            strSelSql = ""
                            strSelSql &= vbCrLf & "Select"
                            strSelSql &= vbCrLf & vbTab & "TrkTransBill.OrderBillID"
                            strSelSql &= vbCrLf & "From"
                            strSelSql &= vbCrLf & vbTab & "TrkTransBill"
                            strSelSql &= vbCrLf & "Where"
                            strSelSql &= vbCrLf & vbTab & "TrkTransBill.TrkCarBillID=" & oTrkCarBill.TrkCarBillID
                            OrderDT = G_objService.DB_ExecSelectSQLTable(strSelSql, False)
                            If OrderDT.Rows.Count > 0 Then
                                For j As Integer = 0 To OrderDT.Rows.Count - 1
                                    lOrderBillID = G_objService.SB_MyVal(OrderDT.Rows(j)("OrderBillID"))
                                    oOBLNode.MakeEachSave(lOrderBillID, -1, 4, dtOrderNode3Date.Value, "")  'TO第6个节点状态运输发车）
                                    oOBLNode.MakeEachSave(lOrderBillID, -1, 5, dtOrderNode3Date.Value, "")  'TO第7个节点状态清关完成）
                                Next
                            End If
                        End If

                        ' All three branches build the same text: the prefix, the chosen date, and
                        ' the site name for LocLoadNo.
                        If oTrkCarBill.CarBillType = 1 Then  '零担
                            If oTrkCarBill.CarBillOpType = 1 Then
                                oTrkTrace.TraceAddress = "运输发车 " & dtOrderNode3Date.Value.ToString("yyyy-MM-dd HH:mm:ss") & "  " & oTrkCarBill.SubSiteNamec(oTrkCarBill.LocLoadNo)
                            Else
                                oTrkTrace.TraceAddress = "运输发车 " & dtOrderNode3Date.Value.ToString("yyyy-MM-dd HH:mm:ss") & "  " & oTrkCarBill.SubSiteNamec(oTrkCarBill.LocLoadNo)
                            End If
                        Else
                            oTrkTrace.TraceAddress = "运输发车 " & dtOrderNode3Date.Value.ToString("yyyy-MM-dd HH:mm:ss") & "  " & oTrkCarBill.SubSiteNamec(oTrkCarBill.LocLoadNo)
                        End If
                        oTrkTrace.TrkCarBillID = lCarBillID
                        ' The trace's making and show dates use server time, while its text
                        ' carries the dispatcher's chosen date.
                        oTrkTrace.MakingDate = Now()
                        oTrkTrace.ShowDate = Now()
                        oTrkTrace.CurrOBLStatus = 1
                        oTrkTrace.CurrCBLStatus = 1
                        oTrkTrace.MakingPersonNo = G_objService.LG_GetParaStr(101)
                        oTrkTrace.SaveToDB()
                        ' Notification kind 2 marks departure, with the same date format as
                        ' loading.
                        oCarBillStatus.PushCarBillnotification(lCarBillID, 2, dtOrderNode3Date.Value.ToString("yyyy-MM-dd HH:mm:ss")) '推送消息
                        m_strErrorMsg = "发车成功！"
                        lok = 1
                    End If
                Else
                    m_strErrorMsg = "Save Data But Load Error!" & oTrkCarBill.ErrorMessage & "Key=" & lCarBillID
                End If
            Else
                m_strErrorMsg = "找不到订单信息Key=" & lCarBillID
            End If
        Next
        lok = 1
    End Sub

    '' 修改到站时间
    Private Sub MakeUpArriDate()
        Dim lOrderBillID As String
        Dim strSql As String = ""
        lOrderBillID = ""
        ' OrderBillID is a comma-separated list; each item is trimmed and parsed, and non-integers
        ' are dropped, so " 3, x,7" becomes "3,7" and only integers reach the IN list.
        lOrderBillID = G_objService.SB_MyTrim(Request("OrderBillID"))
        Dim lstOrderBillIDs As New List(Of String)
        For Each strItem As String In lOrderBillID.Split(","c)
            Dim lItemID As Integer
            If Integer.TryParse(strItem.Trim(), lItemID) Then lstOrderBillIDs.Add(lItemID.ToString())
        Next
        lOrderBillID = String.Join(",", lstOrderBillIDs)
        ' When no item parses, no update runs and only the message is set.
        If lOrderBillID.Length > 0 Then
            ' Sets ArriveDate on every listed SvcOrderBill row to the chosen date; truck bills and
            ' order nodes are not touched here.
            strSql = "Update SvcOrderBill Set ArriveDate ='" & dtOrderNode3Date.Value & "' Where OrderBillID In (" & lOrderBillID & ") "
            G_objService.DB_ExecUpdateSQL(strSql, False)
        Else
            m_strErrorMsg = "找不到订单信息"
        End If
        lok = 1
    End Sub


    '' 签收
    Private Sub MakeSign()
        SubMakeNodeStatus(50, 85, 6, "CarActArrDate", "签收成功！")
    End Sub

    '' 完成
    Private Sub MakeCarry()
        SubMakeNodeStatus(85, 215, 7, "CarOverDate", "完成成功！")
    End Sub

    '所选车单由状态lFrom改为lTo: 订单状态, 第lNode节点和日期字段strDateField取所选日期
    Private Sub SubMakeNodeStatus(ByVal lFrom As Integer, ByVal lTo As Integer, ByVal lNode As Integer, ByVal strDateField As String, ByVal strOKMsg As String)
        Dim oCarBillStatus As New Fennoza.AWTruckMain.TrkCarBill_Status
        oCarBillStatus.SetService(G_objService)
        For Each strID As String In Split(strMyTrkCarBillID, ",")
            Dim lCarBillID As Integer = CInt(G_objService.SB_MyVal(strID))
            If lCarBillID <= 0 OrElse Not oTrkCarBill.LoadFromDB(lCarBillID) Then
                m_strErrorMsg = "找不到订单信息Key=" & strID
            ElseIf oTrkCarBill.CarBillStatus <> lFrom Then
                m_strErrorMsg = "状态不符，无法保存"
            Else
                oCarBillStatus.UpDateOrderStatus(lCarBillID, lTo)
                oOBLNode.MakeEachSave(-1, lCarBillID, lNode, dtOrderNode3Date.Value, "")
                Dim oCmd As New ADODB.Command
                oCmd.ActiveConnection = G_objService.DBConnection
                oCmd.CommandText = "Update TrkCarBill Set CarBillStatus=?," & strDateField & "=? Where TrkCarBillID=?"
                oCmd.Parameters.Append(oCmd.CreateParameter("CarBillStatus", ADODB.DataTypeEnum.adInteger, , , lTo))
                oCmd.Parameters.Append(oCmd.CreateParameter(strDateField, ADODB.DataTypeEnum.adDate, , , dtOrderNode3Date.Value))
                oCmd.Parameters.Append(oCmd.CreateParameter("TrkCarBillID", ADODB.DataTypeEnum.adInteger, , , lCarBillID))
                oCmd.Execute()
                m_strErrorMsg = strOKMsg
            End If
        Next
        lok = 1
    End Sub

End Class
