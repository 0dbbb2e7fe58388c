' Creates and checks the detail records that an order or house bill shares by type, and builds the
' SQL that removes per-bill detail rows. CreateShareObject saves a new record for one share type
' only when that type's bit is set in a caller-supplied mask. It uses ShareDoing to mark the
' record new and optionally copy an existing one, and returns the new record's ID or -1.
' IsSubOrderExist reports whether a record of a given share type and ID exists by querying its
' table. GetOrderDeleteDetailSQL returns Delete statements as text for the caller to run. The same
' SvcIDOrderBillConstants values choose the class in CreateShareObject and the table in
' IsSubOrderExist.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst

Module modObjectShare
    ''' <summary>
    ''' lObjType picks one share type, and lOrderBillIDsBitCount is a bit mask; each case tests its
    ''' own literal bit. For example, mask 9 (1 + 8) lets the ShareCargoName and ShareQuantity
    ''' branches save, but ShareCustom gets -1 because 9 And 2 is 0. lTabType and lBillKey tell
    ''' SaveToDB which bill the record belongs to. The function returns the saved ID, or -1 when the
    ''' bit is clear, the save fails or the type has no branch.
    ''' </summary>
    Public Function CreateShareObject(ByVal G_objService As CalvoBex.SysServer, ByVal lObjType As SvcIDOrderBillConstants, ByVal lOrderBillIDsBitCount As Integer _
        , ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer, Optional ByVal lOpType As Integer = 0, Optional ByVal lMainKey As Integer = -1) As Integer
        Dim lSubKey As Integer
        lSubKey = -1
        Select Case (lObjType)
            Case SvcIDOrderBillConstants.ShareCargoName '1  货物信息共享
                ' With Option Strict Off the And result is an Integer, and any non-zero value
                ' counts as True.
                If lOrderBillIDsBitCount And 1 Then
                    Dim objOrderCargoName As New SvcOrderCargoName
                    objOrderCargoName.SetService(G_objService)
                    ShareDoing(objOrderCargoName, lOpType, lMainKey)
                    If objOrderCargoName.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderCargoName.OrderCargoNameID
                End If
            Case SvcIDOrderBillConstants.ShareCustom '2    报关信息共享
                If lOrderBillIDsBitCount And 2 Then
                    Dim objOrderCustom As New SvcOrderCustom
                    objOrderCustom.SetService(G_objService)
                    ShareDoing(objOrderCustom, lOpType, lMainKey)
                    If objOrderCustom.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderCustom.OrderCustomID
                End If
            Case SvcIDOrderBillConstants.ShareCustomer '4   客户信息共享
                If lOrderBillIDsBitCount And 4 Then
                    Dim objOrderCustomer As New SvcOrderCustomer
                    objOrderCustomer.SetService(G_objService)
                    ShareDoing(objOrderCustomer, lOpType, lMainKey)
                    If objOrderCustomer.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderCustomer.OrderCustomerID
                End If
            Case SvcIDOrderBillConstants.ShareQuantity '8   数量信息共享
                If lOrderBillIDsBitCount And 8 Then
                    Dim objOrderQuantity As New SvcOrderQuantity
                    objOrderQuantity.SetService(G_objService)
                    ShareDoing(objOrderQuantity, lOpType, lMainKey)
                    ' The trailing 0 is passed to the quantity record's SaveToDB; the ShareNum
                    ' branch saves the same SvcOrderQuantity class with 1 instead.
                    If objOrderQuantity.SaveToDB(lTabType, lBillKey, 0) Then lSubKey = objOrderQuantity.OrderQuantityID
                End If
            Case SvcIDOrderBillConstants.ShareShipper '16 发运信息共享
                If lOrderBillIDsBitCount And 16 Then
                    Dim objOrderShipper As New SvcOrderShipper
                    objOrderShipper.SetService(G_objService)
                    ShareDoing(objOrderShipper, lOpType, lMainKey)
                    If objOrderShipper.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderShipper.OrderShipperID
                End If
            Case SvcIDOrderBillConstants.ShareAir '32    空运信息共享
                If lOrderBillIDsBitCount And 32 Then
                    Dim objOrderAir As New SvcOrderAir
                    objOrderAir.SetService(G_objService)
                    ShareDoing(objOrderAir, lOpType, lMainKey)
                    If objOrderAir.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderAir.OrderAirID
                End If
            Case SvcIDOrderBillConstants.SharePort '64  口岸信息共享
                If lOrderBillIDsBitCount And 64 Then
                    Dim objOrderPort As New SvcOrderPort
                    objOrderPort.SetService(G_objService)
                    ShareDoing(objOrderPort, lOpType, lMainKey)
                    If objOrderPort.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderPort.OrderPortID
                End If
            Case SvcIDOrderBillConstants.ShareDanger '128   危险品信息共享
                If lOrderBillIDsBitCount And 128 Then
                    Dim objOrderDanger As New SvcOrderDanger
                    objOrderDanger.SetService(G_objService)
                    ShareDoing(objOrderDanger, lOpType, lMainKey)
                    If objOrderDanger.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderDanger.OrderDangerID
                End If
            Case SvcIDOrderBillConstants.ShareStock '256     库存信息共享
                If lOrderBillIDsBitCount And 256 Then
                    Dim objOrderStock As New SvcOrderStock
                    objOrderStock.SetService(G_objService)
                    ShareDoing(objOrderStock, lOpType, lMainKey)
                    If objOrderStock.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderStock.OrderStockID
                End If
            Case SvcIDOrderBillConstants.ShareProfit '512   收益信息共享
                If lOrderBillIDsBitCount And 512 Then
                    Dim objOrderProfit As New SvcOrderProfit
                    objOrderProfit.SetService(G_objService)
                    ShareDoing(objOrderProfit, lOpType, lMainKey)
                    If objOrderProfit.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderProfit.OrderProfitID
                End If
            Case SvcIDOrderBillConstants.ShareSea '1024    海运信息共享
                If lOrderBillIDsBitCount And 1024 Then
                    Dim objOrderSea As New SvcOrderSea
                    objOrderSea.SetService(G_objService)
                    ShareDoing(objOrderSea, lOpType, lMainKey)
                    If objOrderSea.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderSea.OrderSeaID
                End If
            ' ShareTruck, like the two base-ID cases at the end, creates nothing and so returns
            ' -1.
            Case SvcIDOrderBillConstants.ShareTruck '2048
            Case SvcIDOrderBillConstants.ShareDisVslvoyage '4096 分港船期
                If lOrderBillIDsBitCount And 4096 Then
                    Dim objOrderDisVslvoyage As New SvcDisVslvoyage
                    objOrderDisVslvoyage.SetService(G_objService)
                    ShareDoing(objOrderDisVslvoyage, lOpType, lMainKey)
                    If objOrderDisVslvoyage.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderDisVslvoyage.OrderDisVslvoyageID
                End If
            Case SvcIDOrderBillConstants.ShareNum '8192  子订单数量(意向客户数量)
                If lOrderBillIDsBitCount And 8192 Then
                    Dim objOrderSubQty As New SvcOrderQuantity
                    objOrderSubQty.SetService(G_objService)
                    ShareDoing(objOrderSubQty, lOpType, lMainKey)
                    If objOrderSubQty.SaveToDB(lTabType, lBillKey, 1) Then lSubKey = objOrderSubQty.OrderQuantityID
                End If
            Case SvcIDOrderBillConstants.ShareVslvoyage '16384 船次共享
                If lOrderBillIDsBitCount And 16384 Then
                    Dim objOrderVslvoyage As New SvcOrderVslvoyage
                    objOrderVslvoyage.SetService(G_objService)
                    ShareDoing(objOrderVslvoyage, lOpType, lMainKey)
                    If objOrderVslvoyage.SaveToDB(lTabType, lBillKey) Then lSubKey = objOrderVslvoyage.OrderVslvoyageID
                End If
            Case SvcIDOrderBillConstants.BaseBillID '1048576
            Case SvcIDOrderBillConstants.BaseHBLID '2097152
        End Select
        Return lSubKey
    End Function
    ''' <summary>
    ''' The object is late-bound through Object, so each class passed in must expose ObjStatus and
    ''' CopyFromDB at run time. The record is marked new first. Only when lOpType is 1 and lMainKey
    ''' is positive is its data copied from the record with that key; with the defaults 0 and -1 it
    ''' keeps its initial values.
    ''' </summary>
    Private Sub ShareDoing(ByRef objShare As Object, ByVal lOpType As Integer, ByVal lMainKey As Integer)
        objShare.ObjStatus = SysObjStatusConstants.NEWOBJECT
        If lOpType = 1 And lMainKey > 0 Then objShare.CopyFromDB(lMainKey)
    End Sub
    ''' <summary>
    ''' Returns a batch of Delete statements, one per line, for the detail rows keyed to the bill;
    ''' the function runs nothing itself. It returns "" when lBillKey is below 1 or the tab type is
    ''' not one of the three handled. For example, OrderShare with key 57 yields Deletes on
    ''' SvcOrderContainer, SvcOrderCustomDoc and SvcOrderProcess, each ending "Where
    ''' OrderBillID=57".
    ''' </summary>
    Public Function GetOrderDeleteDetailSQL(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer) As String
        Dim strSQLExt As String = ""
        Dim strPK As String = ""
        If lBillKey < 1 Then Return ""
        Select Case (lTabType)
            Case SvcTabShareTypeConstants.HBLShare 'HBLShare=1    '分单—独立SQL
                strPK = "HBillID"
            ' Only the order-level share also clears container rows, and that statement comes
            ' first in the batch.
            Case SvcTabShareTypeConstants.OrderShare
                strPK = "OrderBillID"
                strSQLExt = strSQLExt & "Delete SvcOrderContainer Where " & strPK & "=" & lBillKey & vbCrLf
            Case SvcTabShareTypeConstants.OrderAndHBLShare '为了方便，将共享定义至分单,但在分单做任务时搜索订单的所有的分单的任务
                ' Like HBLShare, this type keys the deletes on HBillID, so both produce the same
                ' two statements.
                strPK = "HBillID"
            Case Else
                Return ""
        End Select
        ' Every accepted type ends with these two deletes, keyed on the column chosen above.
        strSQLExt = strSQLExt & "Delete SvcOrderCustomDoc Where " & strPK & "=" & lBillKey & vbCrLf
        strSQLExt = strSQLExt & "Delete SvcOrderProcess Where " & strPK & "=" & lBillKey & vbCrLf
        Return strSQLExt
    End Function
    ''' <summary>
    ''' lID below 0 gives False and lChkType 0 gives True, both without touching the database.
    ''' Otherwise the matching table is queried by its ID column, and any returned row means True.
    ''' lID 0 passes the first check and is looked up.
    ''' </summary>
    Public Function IsSubOrderExist(ByVal G_objService As CalvoBex.SysServer, ByVal lChkType As Integer, ByVal lSubType As SvcIDOrderBillConstants, ByVal lID As Integer) As Boolean
        If lID < 0 Then Return False
        If lChkType = 0 Then Return True '新建模式
        Dim rs As Recordset
        Dim strSQL As String = ""

        ' Each share type maps to its own table and key column. ShareTruck checks truck bills, and
        ' the two base IDs check the order-bill and house-bill tables.
        Select Case (lSubType)
            Case SvcIDOrderBillConstants.ShareCargoName
                strSQL = "Select OrderCargoNameID from SvcOrderCargoName Where OrderCargoNameID=" & lID
            Case SvcIDOrderBillConstants.ShareCustom
                strSQL = "Select OrderCustomID from SvcOrderCustom Where OrderCustomID=" & lID
            Case SvcIDOrderBillConstants.ShareCustomer
                strSQL = "Select OrderCustomerID from SvcOrderCustomer Where OrderCustomerID=" & lID
            Case SvcIDOrderBillConstants.ShareQuantity
                strSQL = "Select OrderQuantityID from SvcOrderQuantity Where OrderQuantityID=" & lID
            Case SvcIDOrderBillConstants.ShareShipper
                strSQL = "Select OrderShipperID from SvcOrderShipper Where OrderShipperID=" & lID
            Case SvcIDOrderBillConstants.ShareAir
                strSQL = "Select OrderAirID from SvcOrderAir Where OrderAirID=" & lID
            Case SvcIDOrderBillConstants.SharePort
                strSQL = "Select OrderPortID from SvcOrderPort Where OrderPortID=" & lID
            Case SvcIDOrderBillConstants.ShareDanger
                strSQL = "Select OrderDangerID from SvcOrderDanger Where OrderDangerID=" & lID
            Case SvcIDOrderBillConstants.ShareStock
                strSQL = "Select OrderStockID from SvcOrderStock Where OrderStockID=" & lID
            Case SvcIDOrderBillConstants.ShareProfit
                strSQL = "Select OrderProfitID from SvcOrderProfit Where OrderProfitID=" & lID
            Case SvcIDOrderBillConstants.ShareSea
                strSQL = "Select OrderSeaID from SvcOrderSea Where OrderSeaID=" & lID
            Case SvcIDOrderBillConstants.ShareTruck
                strSQL = "Select TruckBillID from SvcTruckBill Where TruckBillID=" & lID
            Case SvcIDOrderBillConstants.ShareDisVslvoyage
                strSQL = "Select OrderDisVslvoyageID from SvcOrderDisVslvoyage Where OrderDisVslvoyageID=" & lID
            Case SvcIDOrderBillConstants.ShareNum
                strSQL = "Select OrderSubQtyID from SvcOrderSubQty Where OrderSubQtyID=" & lID
            Case SvcIDOrderBillConstants.ShareVslvoyage
                strSQL = "Select OrderVslvoyageID from SvcOrderVslvoyage Where OrderVslvoyageID=" & lID
            Case SvcIDOrderBillConstants.ShareOperate
                strSQL = "Select OrderOperateID from SvcOrderOperate Where OrderOperateID=" & lID
            Case SvcIDOrderBillConstants.BaseBillID
                strSQL = "Select OrderBillID from SvcOrderBill Where OrderBillID=" & lID
            Case SvcIDOrderBillConstants.BaseHBLID
                strSQL = "Select HBillID from SvcHBill Where HBillID=" & lID
        End Select
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Only the presence of a row matters; no field of it is read.
        If Not rs.EOF Then
            Return True
        Else
            Return False
        End If
    End Function
End Module
