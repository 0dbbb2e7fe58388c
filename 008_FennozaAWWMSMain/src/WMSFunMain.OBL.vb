Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

' Order-bill checks that WMSInMain, WMSInPreItem, WMSOutMain, WMSOutPreMain and WMSOutPreItem call
' on WMSFunMain after their own totals change, and the error text WMSFunMain.2.vb reports (declared
' only in the left-out WMSFunMain.vb).
Partial Public Class WMSFunMain

    Private strErrorMsg As String = ""

    ''' <summary>
    ''' 检查订单入库是否完成: the order counts as over (SvcOrderBill.OverFlag=1) once it has receipts
    ''' and every one of them is confirmed; a cancelled confirmation sets it back to 0. lType is kept
    ''' for the callers (0).
    ''' </summary>
    Public Function MakeCheckOBLIn(ByVal lType As Integer, ByVal lMyOrderBillID As Integer) As Boolean
        Return SubSetOBLOver(lMyOrderBillID, SubParaSQL(G_objService, "Select Count(*) AS AllCount,Sum(Case When ConfirmFlag=1 Then 1 Else 0 End) AS OverCount From WMSInMain Where OrderBillID=?", lMyOrderBillID))
    End Function

    ''' <summary>
    ''' 检查订单出库是否完成: over once the order has outbound plans and every one of them has been
    ''' turned into an outbound record (OutMainID>0).
    ''' </summary>
    Public Function MakeCheckOBLOut(ByVal lType As Integer, ByVal lMyOrderBillID As Integer) As Boolean
        Return SubSetOBLOver(lMyOrderBillID, SubParaSQL(G_objService, "Select Count(*) AS AllCount,Sum(Case When OutMainID>0 Then 1 Else 0 End) AS OverCount From WMSOutPreMain Where OrderBillID=?", lMyOrderBillID))
    End Function

    Private Function SubSetOBLOver(ByVal lMyOrderBillID As Integer, ByVal rsCount As ADODB.Recordset) As Boolean
        Dim lAll As Integer = G_objService.SB_MyVal(rsCount.Fields("AllCount").Value)
        If lAll > 0 And G_objService.SB_MyVal(rsCount.Fields("OverCount").Value) = lAll Then
            Return SubParaExec(G_objService, "Update SvcOrderBill Set OverFlag=1,OverDate=?,OverPersonNo=? Where OrderBillID=? And OverFlag=0", Now, G_objService.LG_GetParaStr(101), lMyOrderBillID)
        End If
        Return SubParaExec(G_objService, "Update SvcOrderBill Set OverFlag=0 Where OrderBillID=?", lMyOrderBillID)
    End Function

    ''' <summary>
    ''' 订单货量汇总: the order's quantity record (SvcOrderQuantity through SvcOrderBill.OrderQuantityID)
    ''' takes the summed quantity, weight and volume of its receipts (bIn True) or of its outbound
    ''' plans (bIn False).
    ''' </summary>
    Public Function MakeOBLTotalQty(ByVal bIn As Boolean, ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSum As String
        If bIn Then
            strSum = "Select ISNULL(SUM(InMainQty),0) AS Qty,ISNULL(SUM(InMainWT),0) AS WT,ISNULL(SUM(InMainVol),0) AS Vol From WMSInMain Where OrderBillID=?"
        Else
            strSum = "Select ISNULL(SUM(OutPreMainQuantity),0) AS Qty,ISNULL(SUM(OutPreMainWT),0) AS WT,ISNULL(SUM(OutPreMainVol),0) AS Vol From WMSOutPreMain Where OrderBillID=?"
        End If
        Dim rs As ADODB.Recordset = SubParaSQL(G_objService, strSum, lMyOrderBillID)
        Return SubParaExec(G_objService, "Update SvcOrderQuantity Set QuantityCount=?,WeightCount=?,VolumnCount=? Where OrderQuantityID=(Select OrderQuantityID From SvcOrderBill Where OrderBillID=?)",
                           G_objService.SB_MyVal(rs.Fields("Qty").Value), G_objService.SB_MyVal(rs.Fields("WT").Value), G_objService.SB_MyVal(rs.Fields("Vol").Value), lMyOrderBillID)
    End Function
    ''' <summary>
    ''' 由订单生成出库计划: the plan is made from the order's completed receipt through
    ''' WMSInMain.MakeOutPreMain (every item of it goes out under the same order); returns the new
    ''' OutPreMainID, or 0 or less with strErrorMsg set. lType is kept for the callers (0).
    ''' </summary>
    Public Function MakeOBLOutPreMain(ByVal lType As Integer, ByVal lMyOrderBillID As Integer) As Integer
        Dim rs As ADODB.Recordset = SubParaSQL(G_objService, "Select InMainID From WMSInMain Where OrderBillID=? And ConfirmFlag=1 Order By InMainID", lMyOrderBillID)
        If rs.EOF Then
            strErrorMsg = "此托单没有已完成的入库！"
            Return 0
        End If
        Dim objInMain As New WMSInMain
        objInMain.SetService(G_objService)
        MakeOBLOutPreMain = objInMain.MakeOutPreMain(G_objService.SB_MyVal(rs.Fields("InMainID").Value), lMyOrderBillID)
        If MakeOBLOutPreMain <= 0 Then strErrorMsg = objInMain.ErrorMessage
    End Function
End Class
