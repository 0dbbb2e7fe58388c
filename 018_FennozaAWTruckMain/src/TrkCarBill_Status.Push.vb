' Sends WeChat template messages telling a customer's staff that a car bill was dispatched, loaded
' or departed. PushCarBillnotification loads the bill into this partial class, and the bill's
' fields fill the message body. One query then finds the OpenIDs of employees of each order's
' customer on the bill who subscribed to the push type. Each row gets one message with the shared
' template ID.
Imports System.Text

Partial Public Class TrkCarBill_Status

    ''' <summary>
    ''' This is a public field, so a caller can change the template before pushing; every message in
    ''' one call uses it.
    ''' </summary>
    Public strMsgTemplateID As String = "YOUR_WECHAT_TEMPLATE_ID"

    ''' <summary>
    ''' 运单通知：向运单上各订单客户的员工（微信用户订阅了运输通知 TMSStatus 的 lMyPushType 位）发模板消息。
    ''' lMyPushType：0 派车，1 装车，2 发车；strMyDate 为该节点时间。发送失败记入调试日志，不中断。
    ''' </summary>
    Public Function PushCarBillnotification(ByVal lMyTrkCarBillID As Integer, ByVal lMyPushType As Integer, ByVal strMyDate As String) As Boolean
        Dim strStatus() As String = {"派车", "装车", "发车"}
        Dim objWX As New Fennoza.AWWeiXin.WXMain
        Dim rs As ADODB.Recordset
        Dim strSQL As String
        Dim strMsgItem(3) As String
        Dim sbMsgItem As StringBuilder

        If Not Me.LoadFromDB(lMyTrkCarBillID) Then
            Me.ErrorMessage = "装载运单数据错误!"
            Return False
        End If
        objWX.SetService(Me.G_objService)

        ' Using & with Power(2,n) tests one bit, so push type 2 needs TMSStatus & 4 to be nonzero.
        ' Distinct keeps one row per order and OpenID when several TrkTransBill rows share an
        ' order.
        strSQL = "Select Distinct SvcOrderBill.OrderBillID,SvcOrderBill.OrderBillCode,WXMTUser.OpenID From TrkTransBill" &
                 vbCrLf & "Inner Join SvcOrderBill On SvcOrderBill.OrderBillID=TrkTransBill.OrderBillID" &
                 vbCrLf & "Inner Join SvcOrderCustomer On SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID" &
                 vbCrLf & "Inner Join MTEmployee On MTEmployee.MTCustomerNo=SvcOrderCustomer.CustomerNo" &
                 vbCrLf & "Inner Join WXMTUser On WXMTUser.StaffNo=MTEmployee.EmployeeNo" &
                 vbCrLf & "Where TrkTransBill.TrkCarBillID=" & lMyTrkCarBillID &
                 vbCrLf & "And (WXMTUser.SysType & Power(2,0))!=0 And (WXMTUser.TMSStatus & Power(2," & lMyPushType & "))!=0"
        rs = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rs.EOF
            ' Errors are caught per recipient and only logged, and MoveNext stays outside the Try,
            ' so one bad row never stops the loop.
            Try
                ' A type outside 0 to 2, such as 3, leaves the status text empty, giving the title
                ' 运输业务- while the query still filters on bit 3.
                strMsgItem(0) = "运输业务-" & If(lMyPushType >= 0 And lMyPushType <= 2, strStatus(lMyPushType), "")
                strMsgItem(1) = Me.G_objService.SB_MyTrim(rs.Fields("OrderBillCode").Value)
                strMsgItem(2) = If(lMyPushType >= 0 And lMyPushType <= 2, strStatus(lMyPushType), "") & " " & strMyDate
                sbMsgItem = New StringBuilder
                sbMsgItem.AppendLine("运单号：" & Me.CarBillCode)
                sbMsgItem.AppendLine("车号：" & Me.CarCode)
                sbMsgItem.AppendLine("司机：" & Me.DriverName1 & " " & Me.DriverMobile)
                sbMsgItem.AppendLine("起运地：" & Me.LoadAddress)
                sbMsgItem.AppendLine("目的地：" & Me.DestAddress)
                strMsgItem(3) = sbMsgItem.ToString
                If Not objWX.WXSendTempletMsg(0, strMsgTemplateID, Me.G_objService.SB_MyTrim(rs.Fields("OpenID").Value), "", strMsgItem) Then
                    Me.G_objService.Sys_WriteDebug("WX Templet Msg Error", objWX.ErrorMessage)
                End If
            Catch ex As Exception
                Me.G_objService.Sys_WriteDebug("WX Templet Msg", ex.Message)
            End Try
            rs.MoveNext()
        Loop
        ' True is returned even when no recipient matched or every send failed.
        Return True
    End Function

End Class
