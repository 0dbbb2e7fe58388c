' Extends the base truck car bill with saving, guarded deletion, load totals, building bills from
' stock, and step-by-step status changes, all run through the shared service G_objService for SQL,
' flow numbers, parameters and logs. Building a bill flows from MakeCarStock or MakeCarStockItems,
' which create the bill from the first matching stock's order, through MakeStowageStock and
' MakeStowageStockItem down to SubMakeCarStockItem. SubMakeCarStockItem finds or creates the trans
' bill, trans item and pick-out stock detail rows, then moves the order's status forward. Each
' MakeStatus method reads CarBillStatus, refuses when the bill is already at or past the target,
' and writes the new status through SubMakeCarBillStatusChg. Expected failures set ErrorMessage
' and return False, 0 or -1, while runtime errors are written to the debug log and, in most
' methods, rethrown as a plain Exception.
Imports ADODB
Imports CalvoBex.SysConst
Imports AWSvcMain
Imports System.Runtime.InteropServices

''' <summary>
''' Relies on the base class for the bill's fields, ObjStatus, LoadFromDB, SaveToDB and Delete;
''' callers read ErrorMessage after a False or non-positive return to learn why a step stopped.
''' </summary>
Public Class TrkCarBill
    Inherits AWTruckBase.TrkCarBill

    Public Sub New()
        MyBase.New()
    End Sub
    '保存新增对象
    Public Function SaveToDB() As Boolean
        Dim oRst As Recordset, lMyVal As Double, lStatus As Integer
        On Error GoTo ErrorHand
        ' The status is kept before the base save, so the site step below depends on whether the
        ' object was new when this call began, not on what the base save leaves in ObjStatus.
        lStatus = ObjStatus
        If ObjStatus = 0 Then
            ' An existing flow or bar code is kept; only an empty one is replaced by a generated
            ' number.
            If CarBillFlowNo.Length = 0 Then
                CarBillFlowNo = G_objService.FL_GenerateFlowNo(1301, "")
            End If
            If Me.CarBillBarCode.Length = 0 Then
                Me.CarBillBarCode = G_objService.FL_GenerateFlowNo(1321, "")
            End If
        End If
        ' A failed base save leaves the function at its default False and skips the site step, so
        ' no TrkCarLiner rows are made for an unsaved bill.
        If MyBase.SaveToDB() = False Then
            Exit Function
        End If

        If lStatus = 0 Then
            ' TrkCarBillID is read after the base save, and default sites are added only for new
            ' bills; editing the liner on an existing bill needs MakeDefLiner instead.
            SubMakeDefSite(TrkCarBillID, Me.CarBillLinerNo)
        End If
        Return True
' Runtime errors are written to the debug log under "TrkCarBill.SaveToDB" and rethrown with only
' the description, so a caller sees an exception rather than False.
ErrorHand:
        G_objService.Sys_WriteDebug("TrkCarBill.SaveToDB", Err.Description)
        Throw New Exception(Err.Description)
    End Function

    ''' <summary>
    ''' Refuses an ID below 1, a bill that still has any TrkTransBill row (goods) and a bill with
    ''' any SvcOrderFee row (fees), setting ErrorMessage and returning False in each case.
    ''' </summary>
    Public Function Delete(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim oRst As Recordset
        On Error GoTo ErrHandle
        If lMyTrkCarBillID < 1 Then
            ErrorMessage = "TrkCarBillID错误!"
            Exit Function
        End If

        ' Only existence is tested: a single linked trans bill is enough to block deletion.
        oRst = G_objService.DB_ExecSelectSQL("Select TrkTransBillID From TrkTransBill Where TrkCarBillID=" & lMyTrkCarBillID, False)
        If oRst.EOF = False Then
            ErrorMessage = "此运单下有货物，不可删除!"
            Exit Function
        End If

        oRst = G_objService.DB_ExecSelectSQL("Select OrderFeeID From SvcOrderFee Where TrkCarBillID=" & lMyTrkCarBillID, False)
        If oRst.EOF = False Then
            ErrorMessage = "此运单下有费用，不可删除!"
            Exit Function
        End If

        ' The liner site and verify rows are removed only after the base delete returned True, so
        ' a refused base delete leaves them in place.
        If MyBase.Delete(lMyTrkCarBillID) = False Then Exit Function
        G_objService.DB_ExecUpdateSQL("Delete TrkCarLiner Where TrkCarBillID=" & lMyTrkCarBillID, False)
        G_objService.DB_ExecUpdateSQL("Delete TrkCarVerify Where TrkCarBillID=" & lMyTrkCarBillID, False)
        Delete = True
        Exit Function
ErrHandle:
        ' Runtime errors go to the debug log tagged "RstCarBill.Delete" and are rethrown.
        G_objService.Sys_WriteDebug("RstCarBill.Delete", Err.Description)
        Throw New Exception(Err.Description)
    End Function

    ''' <summary>
    ''' Recomputes CarTotalQty, CarTotalWT and CarTotalVol as sums over every TrkTransItem of every
    ''' TrkTransBill linked to the bill; for example items of qty 3 and 5 on two trans bills give
    ''' CarTotalQty 8. IDs below 1 and missing bills return without change.
    ''' </summary>
    Public Sub MakeTotal(ByVal lMyTrkCarBillID As Integer)
        Dim oCarBill As TrkCarBill
        Dim oRst As Recordset
        Dim strSQL As String
        On Error GoTo ErrorHand
        If lMyTrkCarBillID < 1 Then Exit Sub
        ' A separate instance is loaded only to confirm the bill exists, so the fields of Me are
        ' not overwritten.
        oCarBill = New TrkCarBill
        oCarBill.SetService(G_objService)
        strSQL = ""

        If oCarBill.LoadFromDB(lMyTrkCarBillID) = False Then Exit Sub
        strSQL = "Select SUM(TrkTransItem.TransItemQty) AS TotalQty,SUM(TrkTransItem.TransItemWT) AS TotalWT, SUM(TrkTransItem.TransItemVol) AS TotalVol" & _
                 " From TrkTransItem,TrkTransBill Where TrkTransItem.TrkTransBillID=TrkTransBill.TrkTransBillID And TrkTransBill.TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' An aggregate with no GROUP BY yields one row even when nothing is loaded, with NULL
        ' sums; those values pass through SB_MyVal before being written.
        If oRst.EOF Then Exit Sub
        strSQL = "Update TrkCarBill Set CarTotalQty=" & G_objService.SB_MyVal(oRst.Fields("TotalQty").Value) & ",CarTotalWT=" & G_objService.SB_MyVal(oRst.Fields("TotalWT").Value) & ",CarTotalVol=" & G_objService.SB_MyVal(oRst.Fields("TotalVol").Value) & _
                  " Where TrkCarBill.TrkCarBillID=" & lMyTrkCarBillID
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        Exit Sub
ErrorHand:
        G_objService.Sys_WriteDebug("MakeTotal", Err.Description)
        Throw New Exception(Err.Description)
    End Sub
    '上门整车直发，（提货站点直发），生成整车配载，且直接出库
    Public Function MakeCarOrderBillDirect(ByVal lMyOrderBillID As Integer, ByVal lMyStockType As Integer, ByVal strLinerNo As String) As Integer
        Dim strPickupSiteNo As String, oRst As Recordset, strSQL As String, lStockID As Integer, lCarBillID As Integer
        Dim oBackOrderBill As TrkOrderBill
        On Error GoTo ErrorHand
        ' System value 26000 supplies the pickup site number; without it nothing else is
        ' attempted.
        strPickupSiteNo = G_objService.DB_GetSystemValue(26000) '确定标准的提货站点编号!!  *****
        If strPickupSiteNo.Length = 0 Then
            ErrorMessage = "未设置标准提货站点!"
            Exit Function
        End If
        ' Stays -1 when the order has no stock details at the pickup site, which ends the call
        ' with "StockID错误".
        lStockID = -1
        strSQL = "Select TrkStockItem.TrkStockItemID,TrkStock.TrkStockID,StockDtlInOutType" & _
                 " From TrkStockDetail,TrkStockItem,TrkStock" & _
                 " where TrkStockDetail.TrkStockItemID=TrkStockItem.TrkStockItemID "
        strSQL = strSQL & " And TrkStockItem.TrkStockID=TrkStock.TrkStockID" & _
                          " And TrkStock.OrderBillID=" & lMyOrderBillID & _
                          " And TrkStock.StockSiteNo='" & Replace(strPickupSiteNo, "'", "''") & _
                          "'"
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Every detail row is checked; one pick-out row anywhere aborts. When several rows exist,
        ' lStockID ends as the TrkStockID of the last row read.
        Do While oRst.EOF = False
            lStockID = G_objService.SB_MyVal(oRst.Fields("TrkStockID").Value)
            If G_objService.SB_MyVal(oRst.Fields("StockDtlInOutType").Value) = StockDtlInOutTypeConstants.StockPickOut Then
                ErrorMessage = "已经有出库，不可操作!"
                Exit Function
            End If
            oRst.MoveNext()
        Loop
        If lStockID < 1 Then
            ErrorMessage = "StockID错误!"
            Exit Function
        End If
        '更新订单状态至出库完成
        oBackOrderBill = New TrkOrderBill
        ' The order status is changed before the car bill is built, so if MakeCarStock then fails
        ' the order keeps its new status.
        oBackOrderBill.SetService(G_objService)
        oBackOrderBill.MakeStatusPickOver(lMyOrderBillID)

        '生成整车配载
        lCarBillID = MakeCarStock(lStockID)
        ' Only a returned ID above 1 counts as success; any other value leaves the function
        ' returning 0.
        If lCarBillID > 1 Then
            '上门整车直发
            G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "上门整车直发，当前站点" & strPickupSiteNo, lMyOrderBillID, lCarBillID, -1, -1)
            Return lCarBillID
        Else
            Exit Function
        End If
        Exit Function
ErrorHand:
        G_objService.Sys_WriteDebug("MakeCarOrderBillDirect", Err.Description)
        Throw New Exception(Err.Description)
    End Function
    '‘子过程--
    Public Function SubMakeCarStockItem(ByVal lMyTrkCarBillID As Integer, ByVal lMyTrkStockItemID As Integer, _
                                       ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double) As Integer
        Dim oStockItem As TrkStockItem, oRst As Recordset
        Dim dblStockInPerWT As Double, dblStockInPerVol As Double
        Dim strOrderBillID As Integer, strTrkCargoNo As String, lTrkTransBillID As Integer, lTrkTransItemID As Integer
        Dim strStockSiteNo As String, strClassNo As String, strSubDepNo As String, lVal As Integer
        Dim oTransBill As TrkTransBill, oTransItem As TrkTransItem, strSQL As String
        Dim oStockDetail As TrkStockDetail, oBackOrderBill As TrkOrderBill
        On Error GoTo ErrorHand
        ' Only zero is rejected: a negative dQty is accepted and later means "all remaining
        ' quantity".
        If dQty = 0 Then
            ErrorMessage = "入库数量错误！"
            Exit Function
        End If
        If lMyTrkCarBillID < 1 Then
            ErrorMessage = "CarBillID错误！"
            Exit Function
        End If
        oStockItem = New TrkStockItem
        oStockItem.SetService(G_objService)
        If oStockItem.LoadFromDB(lMyTrkStockItemID) = False Then GoTo EndHand '可用的框架LoadfromDB！！！！
        '库存入库item数ȡ--可用
        If dQty > oStockItem.StockItemInQty - oStockItem.StockItemOutQty Then
            ErrorMessage = "配车数量不能大于库存数量！" '20120904
            Exit Function
        End If
        ' Joins the stock item to its stock, cargo item and order to get the order ID, stock site,
        ' cargo number and the order's ClassNo and SubDepNo used for the status choice below.
        strSQL = "Select TrkStock.OrderBillID,TrkStock.StockSiteNo,TrkCargoItem.TrkCargoNo,CargoItemPerWT,CargoItemPerVol,SvcOrderBill.ClassNo,SvcOrderBill.SubDepNo From TrkStockItem,TrkStock,TrkCargoItem,SvcOrderBill "
        strSQL = strSQL & " Where TrkStock.OrderBillID=SvcOrderBill.OrderBillID And TrkStockItem.TrkStockID = TrkStock.TrkStockID And TrkStockItem.TrkCargoItemID = TrkCargoItem.TrkCargoItemID And TrkStockItem.TrkStockItemID = " & lMyTrkStockItemID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF Then
            ErrorMessage = "未找到对应订单，数据错误!"
            Exit Function
        End If
        strStockSiteNo = G_objService.SB_MyTrim(oRst.Fields("StockSiteNo").Value)
        strClassNo = G_objService.SB_MyTrim(oRst.Fields("ClassNo").Value)
        strSubDepNo = G_objService.SB_MyTrim(oRst.Fields("SubDepNo").Value)
        ' The variable is declared Integer, so the trimmed value is converted to a number on
        ' assignment.
        strOrderBillID = G_objService.SB_MyTrim(oRst.Fields("OrderBillID").Value)
        strTrkCargoNo = G_objService.SB_MyTrim(oRst.Fields("TrkCargoNo").Value)
        dblStockInPerWT = G_objService.SB_MyVal(oRst.Fields("CargoItemPerWT").Value)
        dblStockInPerVol = G_objService.SB_MyVal(oRst.Fields("CargoItemPerVol").Value)
        ' These starting values are replaced by one of the branches below before use.
        lTrkTransBillID = 1
        lTrkTransItemID = 1
        ' One trans bill per order and car bill: repeated loads of the same order onto the same
        ' bill reuse this row.
        strSQL = "Select TrkTransBillID From TrkTransBill Where OrderBillID=" & strOrderBillID & " And TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = True Then
            oTransBill = New TrkTransBill
            oTransBill.SetService(G_objService)
            oTransBill.OrderBillID = strOrderBillID
            oTransBill.TrkCarBillID = lMyTrkCarBillID
            oTransBill.TransBillType = 0 '需要导出运单生成多个运输单
            ' The trans site comes from parameter 112 and the making person from parameter 101,
            ' the same parameter used for every MakingPersonNo in this class.
            oTransBill.TransSiteNo = G_objService.LG_GetParaStr(112)
            oTransBill.MakingDate = Now
            oTransBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            ' A failed save jumps to EndHand, which sets the generic load message and returns -1
            ' without a debug log entry.
            If oTransBill.SaveToDB() = False Then GoTo EndHand
            lTrkTransBillID = oTransBill.TrkTransBillID
        Else
            lTrkTransBillID = G_objService.SB_MyVal(oRst.Fields("TrkTransBillID").Value)
        End If

        ' One trans item per trans bill and cargo item, so loading the same cargo again adds to
        ' the same item's stock detail.
        strSQL = "Select TrkTransItemID From TrkTransItem Where TrkTransBillID=" & lTrkTransBillID & " And TrkCargoItemID=" & oStockItem.TrkCargoItemID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = True Then
            oTransItem = New TrkTransItem
            oTransItem.SetService(G_objService)
            oTransItem.TrkTransBillID = lTrkTransBillID
            oTransItem.TrkCargoItemID = oStockItem.TrkCargoItemID
            oTransItem.MakingDate = Now
            oTransItem.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oTransItem.SaveToDB()
            lTrkTransItemID = oTransItem.TrkTransItemID
        Else
            lTrkTransItemID = G_objService.SB_MyVal(oRst.Fields("TrkTransItemID").Value)
        End If

        ' An existing detail for the same cargo item, trans item and stock item is reused so
        ' repeated loads accumulate in one row; otherwise a new pick-out detail is set up carrying
        ' the stock item's type.
        oStockDetail = New TrkStockDetail
        oStockDetail.SetService(G_objService)
        strSQL = "Select TrkStockDetailID From TrkStockDetail Where StockDtlInOutType=1 And TrkCargoItemID=" & oStockItem.TrkCargoItemID & _
                 " And TrkTransItemID=" & lTrkTransItemID & " And TrkStockItemID=" & lMyTrkStockItemID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = True Then
            oStockDetail.TrkTransItemID = lTrkTransItemID
            oStockDetail.TrkCargoItemID = oStockItem.TrkCargoItemID
            oStockDetail.TrkStockItemID = lMyTrkStockItemID
            oStockDetail.TrkStockID = oStockItem.TrkStockID
            oStockDetail.StockDtlInOutType = StockDtlInOutTypeConstants.StockPickOut
            oStockDetail.StockDtlType = oStockItem.StockItemStkType
            oStockDetail.StockCvtFlag = 0
            oStockDetail.MakingDate = Now
            oStockDetail.MakingPersonNo = G_objService.LG_GetParaStr(101)
        Else
            oStockDetail.LoadFromDB(oRst.Fields("TrkStockDetailID").Value)
        End If

        ' Take-all case: with 10 in and 4 out, dQty becomes 6. This runs after the availability
        ' check and before the amounts are added.
        If dQty < 0 Then dQty = oStockItem.StockItemInQty - oStockItem.StockItemOutQty
        ' Amounts are added to the detail's current totals, so a reused detail grows with each
        ' load.
        oStockDetail.StockDtlQty = oStockDetail.StockDtlQty + dQty
        ' A negative weight is prorated from the stock item's inbound weight: InWT 500, InQty 10
        ' and dQty 6 give 300. With InQty 0 the weight stays negative and the next line sets it to
        ' 0; volume below follows the same rule.
        If dWT < 0 And oStockItem.StockItemInQty > 0 Then dWT = oStockItem.StockItemInWT * dQty / oStockItem.StockItemInQty
        If dWT < 0 Then dWT = 0
        If dVol < 0 And oStockItem.StockItemInQty > 0 Then dVol = oStockItem.StockItemInVol * dQty / oStockItem.StockItemInQty
        If dVol < 0 Then dVol = 0
        oStockDetail.StockDtlWT = oStockDetail.StockDtlWT + dWT
        oStockDetail.StockDtlVol = oStockDetail.StockDtlVol + dVol
        ' A failed detail save exits with 0 and leaves the trans bill and trans item already
        ' created.
        If oStockDetail.SaveToDB() = False Then Exit Function

        ' The bill type picks the order status step: a long-haul bill sets long stowage, a city
        ' bill sets pick or send stowage depending on where the stock sits.
        strSQL = "Select CarBillType From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        oBackOrderBill = New TrkOrderBill
        oBackOrderBill.SetService(G_objService)
        If G_objService.SB_MyVal(oRst.Fields("CarBillType").Value) = CarbillType.LongCarBill Then
            oBackOrderBill.MakeStatusLongStowage(strOrderBillID)
        End If

        If G_objService.SB_MyVal(oRst.Fields("CarBillType").Value) = CarbillType.CityCarBill Then
            ' A city load from the standard pickup site (system value 26000) counts as pick
            ' stowage; otherwise the stock site is compared with the order's SubDepNo for send
            ' stowage and with ClassNo for pick stowage, and both calls run if the site equals
            ' both.
            If strStockSiteNo = G_objService.DB_GetSystemValue(26000) Then
                oBackOrderBill.MakeStatusPickStowage(strOrderBillID)
            Else
                If strSubDepNo.Length Then

                End If
                If strStockSiteNo = strSubDepNo Then
                    oBackOrderBill.MakeStatusSendStowage(strOrderBillID)
                End If
                If strStockSiteNo = strClassNo Then
                    oBackOrderBill.MakeStatusPickStowage(strOrderBillID)
                End If
            End If

        End If
        ' Success returns the car bill ID. Callers test for a positive value.
        SubMakeCarStockItem = lMyTrkCarBillID
        Exit Function
' Runtime errors fall through into EndHand, so they are logged and then returned as -1 with the
' generic message instead of being rethrown like in the other methods.
ErrorHand:
        G_objService.Sys_WriteDebug("SubMakeCarStockItem", Err.Description)
EndHand:
        ErrorMessage = "装载TransItem数据错误!"
        SubMakeCarStockItem = -1
    End Function

    ''' <summary>
    ''' Copies every TsLinerSite row of the liner, in LinerSiteIdx order, into TrkCarLiner rows for
    ''' the bill, keeping each site's number, index and type. An empty liner number does nothing;
    ''' existing TrkCarLiner rows are not removed here, which is why MakeDefLiner deletes them
    ''' first.
    ''' </summary>
    Private Sub SubMakeDefSite(ByVal lMyTrkCarBillID As Integer, ByVal strMyLinerNo As String)
        Dim oSite As TrkCarLiner, oRst As Recordset
        On Error GoTo ErrorHand
        If strMyLinerNo.Length = 0 Then Exit Sub
        oSite = New TrkCarLiner
        oSite.SetService(G_objService)

        ' Single quotes in the liner number are doubled before it is placed in the SQL text.
        oRst = G_objService.DB_ExecSelectSQL("Select * From TsLinerSite Where LinerNo='" & Replace(strMyLinerNo, "'", "''") & "' Order By LinerSiteIdx", False)
        Do While oRst.EOF = False
            ' One TrkCarLiner object serves every row, so it is cleared before each row is filled
            ' and saved.
            oSite.ClearData(False)
            oSite.TrkCarBillID = lMyTrkCarBillID
            oSite.LinerSiteNo = G_objService.SB_MyTrim(oRst.Fields("LinerSiteNo").Value)
            oSite.LinerSiteIdx = G_objService.SB_MyVal(oRst.Fields("LinerSiteIdx").Value)
            oSite.LinerkSiteType = G_objService.SB_MyVal(oRst.Fields("LinerSiteType").Value)
            oSite.MakingDate = Now
            oSite.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oSite.SaveToDB()
            oRst.MoveNext()
        Loop
        Exit Sub
ErrorHand:
        G_objService.Sys_WriteDebug("SubMakeDefSite", Err.Description)
        Throw New Exception(Err.Description)
    End Sub

    '在当前运单上配载某一票库存
    Public Function MakeStowageStockItem(ByVal lMyTrkCarBillID As Integer, ByVal lMyTrkStockItemID As Integer, ByVal strMyNextSiteNo As String, ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double) As Boolean
        Dim oRst As Recordset, strSQL As String, strNextSiteNo As String, lTemp As Integer, lOrderBillID As Integer
        On Error GoTo ErrorHand
        If lMyTrkCarBillID < 1 Then
            ErrorMessage = "CarBillID不能为空！"
            Exit Function
        End If
        lOrderBillID = -1
        strSQL = "Select TrkStock.OrderBillID,SvcOrderBill.SubDepNo From TrkStockItem,TrkStock,TrkCargoItem,SvcOrderBill Where TrkStock.OrderBillID=SvcOrderBill.OrderBillID And TrkStockItem.TrkStockID=TrkStock.TrkStockID And TrkStockItem.TrkCargoItemID=TrkCargoItem.TrkCargoItemID And TrkStockItem.TrkStockItemID=" & lMyTrkStockItemID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF Then
            ErrorMessage = "未找到对应订单，数据错误!"
            Exit Function
        End If
        lOrderBillID = G_objService.SB_MyVal(oRst.Fields("OrderBillID").Value)
        strNextSiteNo = strMyNextSiteNo
        If strNextSiteNo.Length = 0 Then
            strNextSiteNo = G_objService.SB_MyTrim(oRst.Fields("SubDepNo").Value)
        End If
        If strNextSiteNo.Length = 0 Then
            ErrorMessage = "订单目的站点不能为空！"
            Exit Function
        End If
        Dim dataStock As TrkStock
        dataStock = New TrkStock
        dataStock.SetService(G_objService)
        ' This stock set-up runs before the load on every call, even when the load that follows is
        ' then refused.
        Call dataStock.SubMakeTrkStock(lOrderBillID, strNextSiteNo) '在变更目的地场景应用“设置运单库存”功能！！！！

        lTemp = SubMakeCarStockItem(lMyTrkCarBillID, lMyTrkStockItemID, dQty, dWT, dVol)
        ' Only a positive result counts; both 0 from the early checks and -1 from load failures
        ' give False.
        If lTemp > 0 Then
            ' A negative dQty is logged as a full-quantity load and any other value as a partial
            ' one; the order ID for the log comes from SubGetStockItemOBLID.
            G_MakeLogTMS(G_objService, SysLogType.Log_TMS_CarBill, "库存货物配载," & IIf(dQty < 0, "全部数量配载  ", "部分数量配载  ") & "件=" & dQty & " 重=" & dWT & " 体=" & dVol, SubGetStockItemOBLID(G_objService, lMyTrkStockItemID), lMyTrkCarBillID, -1, -1)
            MakeStowageStockItem = True
        Else
            MakeStowageStockItem = False
        End If

        Exit Function
ErrorHand:
        G_objService.Sys_WriteDebug("MakeStowageStockItem", Err.Description)
        Throw New Exception(Err.Description)
    End Function
    '1、一票订单生成一个库存，一个库存可为多票订单组成，故源自于一个库存的新运单可能具有多票订单。变更目的地时依赖于初次生成运单，故运单id在此为key非常重要！！！
    '2、一个订单可以多次装载至卡车，生成库存运单均对应，但是每次必有一个唯一的TrkStockDetailID
    Public Function MakeStowageStock(ByVal lMyTrkCarBillID As Integer, ByVal lMyTrkStockID As Integer, ByVal strMyNextSiteNo As String) As Boolean
        Dim oRst As Recordset, strSQL As String, lTemp As Integer
        Dim lOrderBillID As Integer
        On Error GoTo ErrorHand
        If lMyTrkCarBillID < 1 Then
            ErrorMessage = "CarBillID不能为空！"
            Exit Function
        End If
        ' Only items with StockItemInQty minus StockItemOutQty above zero are selected; none gives
        ' "未找到库存!".
        strSQL = "Select TrkStock.OrderBillID,TrkStockItemID From TrkStockItem,TrkStock Where TrkStockItem.TrkStockID=TrkStock.TrkStockID And (StockItemInQty-StockItemOutQty)>0 And (TrkStockItem.TrkStockID=" & lMyTrkStockID & ")"
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF Then
            ErrorMessage = "未找到库存!"
            Exit Function
        End If
        '不精确表达---lOrderBillID
        lOrderBillID = -1
        Do While oRst.EOF = False
            lOrderBillID = G_objService.SB_MyVal(oRst.Fields("OrderBillID").Value)
            lTemp = MakeStowageStockItem(lMyTrkCarBillID, G_objService.SB_MyVal(oRst.Fields("TrkStockItemID").Value), strMyNextSiteNo, -1, -1, -1)
            If lTemp = False Then
                ' The failure is logged under the tag "MakeStkInCargoItem" with the stock and
                ' stock item IDs, and the function returns False.
                G_objService.Sys_WriteDebug("MakeStkInCargoItem", ErrorMessage & " StockID=" & lMyTrkStockID & " StockItemID=" & G_objService.SB_MyVal(oRst.Fields("TrkStockItemID").Value))
                Exit Function
            End If
            oRst.MoveNext()
        Loop
        G_MakeLogTMS(G_objService, SysLogType.Log_TMS_CarBill, "整票配载", lOrderBillID, lMyTrkCarBillID, -1, -1)
        MakeStowageStock = True
        Exit Function
ErrorHand:
        G_objService.Sys_WriteDebug("MakeStkInCarBill", Err.Description)
        Throw New Exception(Err.Description)
    End Function

    ''' <summary>
    ''' Sets StowageFlag, the stowage date and the stowage person, then moves the bill to
    ''' CarStowage. A missing bill gives "装载数据错误!" and False.
    ''' </summary>
    Public Function MakeStatusStowage(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strSQL As String, oRst As Recordset, lStatus As Integer
        strSQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = False Then
            lStatus = G_objService.SB_MyVal(oRst.Fields("CarBillStatus").Value)
            ' The guard refuses any current status numerically at or above the target, so the
            ' numeric order of TMSCarBillStatus decides which moves are allowed and a repeated
            ' call for the same step is refused.
            If lStatus >= SysConst.TMSCarBillStatus.CarStowage Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(8000000, lStatus) & ",不可操作!"
                Exit Function
            End If
            ' The person number from parameter 101 has its single quotes doubled before going into
            ' the SQL text.
            strSQL = "Update TrkCarBill Set StowageFlag=1,StowageDate='" & G_objService.SB_GetTimeNow() & "',StowagePersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' Where TrkCarBillID=" & lMyTrkCarBillID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' The stowage fields are written before the status change, so a failed status update
            ' leaves them set.
            MakeStatusStowage = SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarStowage, "", False)
            Exit Function
        End If
        ErrorMessage = "装载数据错误!"
        Exit Function
    End Function

    ''' <summary>
    ''' Only the guard and the status change to CarVerify; no other bill fields are written.
    ''' </summary>
    Public Function MakeStatusVerify(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strSQL As String, oRst As Recordset, lStatus As Integer
        Dim lOBillID As Integer
        strSQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = False Then
            lStatus = G_objService.SB_MyVal(oRst.Fields("CarBillStatus").Value)
            If lStatus >= SysConst.TMSCarBillStatus.CarVerify Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(8000000, lStatus) & ",不可操作!"
                Exit Function
            End If
            MakeStatusVerify = SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarVerify, "", False)
            Exit Function
        End If
        ErrorMessage = "装载数据错误!"
        Exit Function
    End Function

    ''' <summary>
    ''' Stamps CarActDepartDate, then moves the orders on the bill forward before setting CarDepart:
    ''' a long-haul bill marks every order on its trans bills long-depart, and a city bill compares
    ''' the bill's CarBillSiteNo with each order's SubDepNo (send depart) and ClassNo (pick depart).
    ''' </summary>
    Public Function MakeStatusDepart(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strSQL As String, oRst As Recordset, lStatus As Integer, lBillType As Integer
        Dim oBackOrderBill As TrkOrderBill, strSiteNo As String, strClassNo As String, strSubDepNo As String
        lBillType = 0
        strSQL = "Select CarBillStatus,CarBillType,CarBillSiteNo From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = False Then
            lStatus = G_objService.SB_MyVal(oRst.Fields("CarBillStatus").Value)
            strSiteNo = G_objService.SB_MyTrim(oRst.Fields("CarBillSiteNo").Value)
            If lStatus >= SysConst.TMSCarBillStatus.CarDepart Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(8000000, lStatus) & ",不可操作!"
                Exit Function
            End If
            ' The depart date is written before the order updates and the status change, so a
            ' later failure leaves the date in place.
            strSQL = "Update TrkCarBill Set CarActDepartDate='" & G_objService.SB_GetTimeNow() & "' Where TrkCarBillID=" & lMyTrkCarBillID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            oBackOrderBill = New TrkOrderBill
            oBackOrderBill.SetService(G_objService)
            ' The bill type must be read here, before oRst is reassigned to the trans bill query
            ' in the long-haul branch.
            lBillType = G_objService.SB_MyVal(oRst.Fields("CarBillType").Value)
            If lBillType = CarbillType.LongCarBill Then
                'Get OBL ID
                strSQL = "Select OrderBillID from TrkTransBill Where TrkCarBillID=" & lMyTrkCarBillID
                oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
                ' Every trans bill row of the bill is visited; with one trans bill per order and
                ' bill, as SubMakeCarStockItem makes them, each order is updated once.
                Do While oRst.EOF = False
                    oBackOrderBill.MakeStatusLongDepart(G_objService.SB_MyVal(oRst.Fields("OrderBillID").Value))
                    oRst.MoveNext()
                Loop
            End If
            If lBillType = CarbillType.CityCarBill Then
                strSQL = "Select TrkTransBill.OrderBillID,SvcOrderBill.ClassNo,SvcOrderBill.SubDepNo from TrkTransBill,SvcOrderBill" & _
                         " Where TrkTransBill.OrderBillID=SvcOrderBill.OrderBillID And (TrkTransBill.TrkCarBillID=" & lMyTrkCarBillID & ")"
                oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
                Do While oRst.EOF = False
                    strClassNo = G_objService.SB_MyTrim(oRst.Fields("ClassNo").Value)
                    strSubDepNo = G_objService.SB_MyTrim(oRst.Fields("SubDepNo").Value)
                    ' Both tests can succeed for the same order, which then gets both the send and
                    ' the pick depart step.
                    If strSiteNo = strSubDepNo Then oBackOrderBill.MakeStatusSendDepart(G_objService.SB_MyVal(oRst.Fields("OrderBillID").Value))
                    If strSiteNo = strClassNo Then oBackOrderBill.MakeStatusPickDepart(G_objService.SB_MyVal(oRst.Fields("OrderBillID").Value))
                    oRst.MoveNext()
                Loop
            End If
            MakeStatusDepart = SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarDepart, "", False)
            Exit Function
        End If
        ErrorMessage = "装载数据错误!"
        Exit Function
    End Function

    ''' <summary>
    ''' Stamps CarActArrDate and then moves the bill to CarArrive; unlike departure, no order status
    ''' is changed here.
    ''' </summary>
    Public Function MakeStatusArrive(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strSQL As String, oRst As Recordset, lStatus As Integer, lBillType As Integer
        Dim oBackOrderBill As TrkOrderBill, lOrderBillID As Integer
        lBillType = 0
        strSQL = "Select CarBillStatus,CarBillType From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = False Then
            lStatus = G_objService.SB_MyVal(oRst.Fields("CarBillStatus").Value)
            If lStatus >= SysConst.TMSCarBillStatus.CarArrive Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(8000000, lStatus) & ",不可操作!"
                Exit Function
            End If
            strSQL = "Update TrkCarBill Set CarActArrDate='" & G_objService.SB_GetTimeNow() & "' Where TrkCarBillID=" & lMyTrkCarBillID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            lBillType = G_objService.SB_MyVal(oRst.Fields("CarBillType").Value)
            If lBillType = CarbillType.LongCarBill Then

            End If
            MakeStatusArrive = SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarArrive, "", False)
            Exit Function
        End If
        ErrorMessage = "装载数据错误!"
        Exit Function
    End Function

    ''' <summary>
    ''' Sets CarOverFlag, the finish date and the finish person, then moves the bill to CarOver.
    ''' </summary>
    Public Function MakeStatusOver(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strSQL As String, oRst As Recordset, lStatus As Integer
        strSQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = False Then
            lStatus = G_objService.SB_MyVal(oRst.Fields("CarBillStatus").Value)
            If lStatus >= SysConst.TMSCarBillStatus.CarOver Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(8000000, lStatus) & ",不可操作!"
                Exit Function
            End If
            strSQL = "Update TrkCarBill Set CarOverFlag=1,CarOverDate='" & G_objService.SB_GetTimeNow() & "',CarOverPersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' Where TrkCarBillID=" & lMyTrkCarBillID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            MakeStatusOver = SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarOver, "", False)
            Exit Function
        End If
        ErrorMessage = "装载数据错误!"
        Exit Function
    End Function

    ''' <summary>
    ''' Builds one new car bill from a comma-separated list of stock IDs and loads every listed
    ''' stock that still has quantity. The bill is made from the order of the first matching row,
    ''' and each stock is loaded toward its order's SubDepNo. Returns the bill ID, 0 when no bill
    ''' could be made and -1 when a stock fails to load.
    ''' </summary>
    Public Function MakeCarStock(ByVal strTrkStockIDs As String) As Integer
        Dim oRst As Recordset, strSQL As String, lInnerTemp As Integer, lCarBillID As Integer, lOBillID As Integer, i As Integer, strStockIDs As String
        strStockIDs = ""
        For i = 1 To G_objService.SB_SeperateGetCount(strTrkStockIDs, ",")
            lInnerTemp = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strTrkStockIDs, i, ","))
            ' Only IDs above 1 are kept. For "12,0,15" the text is " Or  TrkStock.TrkStockID=12 Or
            ' TrkStock.TrkStockID=15"; dropping its first four characters below yields " And (
            ' TrkStock.TrkStockID=12 Or  TrkStock.TrkStockID=15)".
            If lInnerTemp > 1 Then strStockIDs = strStockIDs & " Or  TrkStock.TrkStockID=" & lInnerTemp
        Next i
        ' No usable ID returns 0 with "未找到对应的StockID!" before any query runs.
        If strStockIDs.Length > 0 Then strStockIDs = " And (" & Right(strStockIDs, strStockIDs.Length - 4) & ")" Else ErrorMessage = "未找到对应的StockID!" : Exit Function

        strSQL = "Select TrkStockItemID,TrkStock.TrkStockID,TrkStock.OrderBillID From TrkStockItem,TrkStock Where TrkStockItem.TrkStockID=TrkStock.TrkStockID And (StockItemInQty-StockItemOutQty)>0 " & strStockIDs
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF Then
            ErrorMessage = "未找到库存!"
            Exit Function
        End If
        lCarBillID = -1 '20120925

        ' Only the first row's order is used to create the bill, with this object's CarBillType; a
        ' row with no positive order ID leaves lCarBillID at -1.
        If G_objService.SB_MyVal(oRst.Fields("OrderBillID").Value) > 0 Then
            lCarBillID = SubMakeCarBillFromOBL(G_objService, G_objService.SB_MyVal(oRst.Fields("OrderBillID").Value), CarBillType)
        End If

        ' Creation failure returns 0 with "生成运单错误!".
        If lCarBillID < 1 Then
            ErrorMessage = "生成运单错误!"
            Exit Function
        End If

        ' Only listed stocks that still have quantity left are loaded. A stock that fails in
        ' MakeStowageStock ends the run with -1, and the bill already created stays.
        strSQL = "Select TrkStock.TrkStockID,SubDepNo,SvcOrderBill.OrderBillID,SvcOrderBill.StatusOrderBillType From TrkStock,SvcOrderBill Where TrkStock.OrderBillID=SvcOrderBill.OrderBillID And TrkStock.TrkStockID In (Select TrkStockItem.TrkStockID From TrkStockItem Where (StockItemInQty-StockItemOutQty)>0) " & strStockIDs

        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While oRst.EOF = False
            ' Each stock is loaded toward its own order's SubDepNo, so orders with different
            ' destinations can share the bill.
            Dim b As Boolean = MakeStowageStock(lCarBillID, G_objService.SB_MyVal(oRst.Fields("TrkStockID").Value), G_objService.SB_MyTrim(oRst.Fields("SubDepNo").Value))   '20140705MakeStkInTransBill
            If b = False Then
                G_objService.Sys_WriteDebug("MakeCarStock", ErrorMessage & " StockID=" & G_objService.SB_MyVal(oRst.Fields("TrkStockID").Value))
                Return -1
            End If
            oRst.MoveNext()
        Loop
        ' The log keeps the raw ID list as passed in, including any entries that were skipped.
        G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "多票订单生成新运单(TrkStockID=" & strTrkStockIDs & ")", -1, lCarBillID, -1, -1)
        MakeCarStock = lCarBillID
        Exit Function
    End Function
    ''' <summary>
    ''' Builds one new car bill from a comma-separated list of stock item IDs with matching lists of
    ''' quantities, weights and volumes, paired by position. The bill comes from the first matching
    ''' row's order, and each item is then loaded through MakeStowageStockItem. Returns the bill ID,
    ''' or 0 on any failure.
    ''' </summary>
    Public Function MakeCarStockItems(ByVal strTrkStockItemIDs As String, ByVal strQtys As String, ByVal strWTs As String, ByVal strVols As String) As Integer
        Dim oRst As Recordset, strSQL As String, lInnerTemp As Integer, lCarBillID As Integer
        Dim strStockItemIDs As String, dblInnerQty As Decimal, lOBillID As Integer, lStockItemID As Integer
        Dim dblQty As Decimal, dblWT As Decimal, dblVol As Decimal, i As Integer
        Dim dQty, dWT, dVol As Double
        strStockItemIDs = ""
        For i = 1 To G_objService.SB_SeperateGetCount(strTrkStockItemIDs, ",")
            lInnerTemp = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strTrkStockItemIDs, i, ","))
            If lInnerTemp > 1 Then
                strStockItemIDs = strStockItemIDs & " Or TrkStockItem.TrkStockItemID=" & lInnerTemp
            End If
            ' The quantity is checked at every position, even one whose ID is skipped, and a zero
            ' anywhere stops the call before any bill is made.
            dblInnerQty = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strQtys, i, ","))
            If dblInnerQty = 0 Then
                ErrorMessage = "数量不能为零!"
                Exit Function
            End If
        Next i
        ' Same trimming as MakeCarStock: the first four characters " Or " are dropped before the
        ' clause is wrapped in " And (...)".
        If strStockItemIDs.Length > 0 Then strStockItemIDs = " And (" & Right(strStockItemIDs, strStockItemIDs.Length - 4) & ")" Else ErrorMessage = "未找到对应的StockItemID!" : Exit Function

        strSQL = "Select TrkStockItemID,TrkStock.TrkStockID,TrkStock.OrderBillID From TrkStockItem,TrkStock Where TrkStockItem.TrkStockID=TrkStock.TrkStockID And (StockItemInQty-StockItemOutQty)>0 " & strStockItemIDs
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF Then
            ErrorMessage = "未找到库存!"
            Exit Function
        End If
        lCarBillID = -1 '20120925

        ' The bill is created from the order of the first matching row with this object's
        ' CarBillType.
        If G_objService.SB_MyVal(oRst.Fields("OrderBillID").Value) > 0 Then
            lCarBillID = SubMakeCarBillFromOBL(G_objService, G_objService.SB_MyVal(oRst.Fields("OrderBillID").Value), CarBillType)
        End If

        If lCarBillID < 1 Then
            ErrorMessage = "生成运单错误!"
            Exit Function
        End If

        For i = 1 To G_objService.SB_SeperateGetCount(strTrkStockItemIDs, ",")
            lStockItemID = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strTrkStockItemIDs, i, ","))
            ' The same above-1 filter as the query keeps positions aligned: position i of each
            ' list belongs to the i-th ID.
            If lStockItemID > 1 Then
                '库存入库item数ȡ--可用
                dQty = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strQtys, i, ","))
                dWT = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strWTs, i, ","))
                ' A zero weight or volume becomes -1 so it is prorated from the stock item's
                ' inbound totals; weights "0,120" give a prorated first item and 120 for the
                ' second. A negative quantity loads all that remains.
                If dWT = 0 Then dWT = -1
                dVol = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strVols, i, ","))
                If dVol = 0 Then dVol = -1
                ' An empty next site makes each item load toward its order's SubDepNo; the first
                ' failure stops the loop and leaves the bill and earlier items in place.
                If MakeStowageStockItem(lCarBillID, lStockItemID, "", dQty, dWT, dVol) = False Then
                    G_objService.Sys_WriteDebug("MakeCarStockItems", ErrorMessage & " StockItemID=" & lStockItemID)
                    Exit Function
                End If
            End If
        Next i
        G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "多个货物生成新运单(TrkStockItemID=" & strTrkStockItemIDs & ")", -1, lCarBillID, -1, -1)
        MakeCarStockItems = lCarBillID
    End Function

    ''' <summary>
    ''' Reloads the bill into this object, replacing its current fields, and when it has a liner
    ''' number deletes its TrkCarLiner rows and rebuilds them from TsLinerSite. A missing bill or
    ''' empty liner number returns False with "数据错误，请检查!".
    ''' </summary>
    Public Function MakeDefLiner(ByVal lMyTrkCarBillID As Integer, ByVal lOpType As Integer) As Boolean
        Dim strSQL As String
        On Error GoTo ErrorHand
        If LoadFromDB(lMyTrkCarBillID) = True Then
            If Me.CarBillLinerNo.Length > 0 Then
                ' Old sites must go first because SubMakeDefSite only adds rows and would
                ' otherwise duplicate them.
                strSQL = "Delete TrkCarLiner Where TrkCarBillID=" & lMyTrkCarBillID
                G_objService.DB_ExecUpdateSQL(strSQL, False)
                SubMakeDefSite(lMyTrkCarBillID, Me.CarBillLinerNo)
                MakeDefLiner = True
                Exit Function
            End If
        End If
        ErrorMessage = "数据错误，请检查!"
        MakeDefLiner = False
        Exit Function
ErrorHand:
        G_objService.Sys_WriteDebug("MakeDefLiner", Err.Description)
        Throw New Exception(Err.Description)
    End Function

    '子过程用
    Public Function SubMakeCarBillStatusChg(ByVal lMyTrkCarBillID As Integer, ByVal lMyStatus As SysConst.TMSCarBillStatus, ByVal strDate As String, ByVal bMakeTrace As Boolean) As Boolean
        Dim strSQL As String
        strSQL = "Update TrkCarBill Set CarBillStatus=" & lMyStatus & " Where TrkCarBillID=" & lMyTrkCarBillID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "运单状态操作至" & G_objService.CO_ConvertToString(8000000, lMyStatus), -1, lMyTrkCarBillID, -1, -1)
            SubMakeCarBillStatusChg = True
        Else
            ErrorMessage = G_objService.ErrorMessage
            SubMakeCarBillStatusChg = False
        End If
    End Function

    '车管中心-直接调度初始化，不存在库存和订单的属性和状态与之耦合
    Public Function MakeStatusReady(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strSQL As String, oRst As Recordset, lStatus As Integer
        strSQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = False Then
            lStatus = G_objService.SB_MyVal(oRst.Fields("CarBillStatus").Value)
            If lStatus >= SysConst.TMSCarBillStatus.CarReady Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(8000000, lStatus) & ",不可操作!"
                Exit Function
            End If
            MakeStatusReady = SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarReady, "", False)
            Exit Function
        End If
        ErrorMessage = "装载数据错误!"
        Exit Function
    End Function


    ''' <summary>
    ''' Moves the bill to CarBeginLoad after the at-or-above guard; no other fields or order
    ''' statuses change.
    ''' </summary>
    Public Function MakeStatusBeginLoad(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strSQL As String, oRst As Recordset, lStatus As Integer
        strSQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = False Then
            lStatus = G_objService.SB_MyVal(oRst.Fields("CarBillStatus").Value)
            If lStatus >= SysConst.TMSCarBillStatus.CarBeginLoad Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(8000000, lStatus) & ",不可操作!"
                Exit Function
            End If
            MakeStatusBeginLoad = SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarBeginLoad, "", False)
            Exit Function
        End If
        ErrorMessage = "装载数据错误!"
        Exit Function

    End Function

    ''' <summary>
    ''' Moves the bill to CarEndLoad after the same guard; a missing bill gives "装载数据错误!".
    ''' </summary>
    Public Function MakeStatusEndLoad(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strSQL As String, oRst As Recordset, lStatus As Integer
        strSQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = False Then
            lStatus = G_objService.SB_MyVal(oRst.Fields("CarBillStatus").Value)
            If lStatus >= SysConst.TMSCarBillStatus.CarEndLoad Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(8000000, lStatus) & ",不可操作!"
                Exit Function
            End If
            MakeStatusEndLoad = SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarEndLoad, "", False)
            Exit Function
        End If
        ErrorMessage = "装载数据错误!"
        Exit Function

    End Function

    ''' <summary>
    ''' Moves the bill to CarTransit after the same guard; the log entry comes from
    ''' SubMakeCarBillStatusChg.
    ''' </summary>
    Public Function MakeStatusTransit(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strSQL As String, oRst As Recordset, lStatus As Integer
        strSQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = False Then
            lStatus = G_objService.SB_MyVal(oRst.Fields("CarBillStatus").Value)
            If lStatus >= SysConst.TMSCarBillStatus.CarTransit Then
                ErrorMessage = "当前状态为" & G_objService.CO_ConvertToString(8000000, lStatus) & ",不可操作!"
                Exit Function
            End If
            MakeStatusTransit = SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarTransit, "", False)
            Exit Function
        End If
        ErrorMessage = "装载数据错误!"
        Exit Function
    End Function

End Class
