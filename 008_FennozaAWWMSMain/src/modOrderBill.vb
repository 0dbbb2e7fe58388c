Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

''' <summary>
''' 生成仓储订单: the order bill (SvcOrderBill) that MMSInMain, MMSOutPreMain and WMSOPOutSale make for
''' a document that has none yet, with its customer, quantity and stock records.
''' </summary>
Public Module modOrderBill

    ''' <summary>
    ''' Writes SvcOrderCustomer (customer and its order code), SvcOrderQuantity (totals start at 0,
    ''' WMSFunMain.MakeOBLTotalQty fills them), SvcOrderBill (WMS air/sea type, inner type lOBLInnerType,
    ''' code strOrderBillCode, operation type lOPType) and SvcOrderStock (the warehouse), and returns
    ''' the new OrderBillID, or -1 when the order bill row could not be written.
    ''' </summary>
    Public Function SubMakeOrderBill(ByVal G_objService As SysServer, ByVal lOPType As Integer, ByVal lOBLInnerType As Integer,
                                     ByVal strWareHouseNo As String, ByVal strCustomerNo As String, ByVal strOrderBillCode As String,
                                     ByVal strCustomerCode As String) As Integer
        Dim lOrderCustomerID As Integer = SubParaInsertID(G_objService, "Insert Into SvcOrderCustomer (CustomerNo,CustomerCode) Values (?,?)", strCustomerNo, strCustomerCode)
        Dim lOrderQuantityID As Integer = SubParaInsertID(G_objService, "Insert Into SvcOrderQuantity (QuantityCount,WeightCount,VolumnCount) Values (0,0,0)")
        Dim lOrderBillID As Integer = SubParaInsertID(G_objService, "Insert Into SvcOrderBill (OrderCustomerID,OrderQuantityID,AirSeaType,OBLInnerType,OrderBillCode,SubOrderBillCode,OperateType,StatusOrderBillType,OverFlag,MakingDate,MakingPersonNo) Values (?,?,?,?,?,?,?,0,0,?,?)",
                                                      lOrderCustomerID, lOrderQuantityID, CInt(SysConst.SysOBLAirSeaType.OBLWMS), lOBLInnerType, strOrderBillCode, strCustomerCode, lOPType, Now, G_objService.LG_GetParaStr(101))
        If lOrderBillID < 1 Then
            G_objService.Sys_WriteDebug("SubMakeOrderBill", "生成订单错误! " & strOrderBillCode)
            Return -1
        End If
        Dim lOrderStockID As Integer = SubParaInsertID(G_objService, "Insert Into SvcOrderStock (OrderBillID,StockCompanyNo,StockDate) Values (?,?,?)", lOrderBillID, strWareHouseNo, Now)
        SubParaExec(G_objService, "Update SvcOrderBill Set OrderStockID=? Where OrderBillID=?", lOrderStockID, lOrderBillID)
        Return lOrderBillID
    End Function
End Module
