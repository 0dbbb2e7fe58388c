' Moves truck-freight quantities into, out of and between warehouse sites for orders, using three
' kinds of rows. TrkStock holds one row per order and site, TrkStockItem one row per cargo item
' and stock type within a stock, and TrkStockDetail one row per inbound or outbound movement.
' Arrivals flow from car bill to transport bills to transport items, each level calling the next
' until the stock, stock item and inbound detail are found or created. Self-delivery and
' self-pickup are transfers: SubMakeStkOutStockItemSeft writes an outbound detail at the source,
' then SubMakeStkInCargoItem writes an inbound detail at the target whose FromStockDetailID points
' back to it, and the cancel methods use that link. Most methods signal failure by returning False
' (or 0) with ErrorMessage set, while the batch methods log per-item failures and keep going.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst


Partial Public Class TrkStock
	Inherits Fennoza.AWTruckBase.TrkStock

	''' <summary>
	''' Assigns a generated flow number only to a new object that has none, before the base save, so
	''' an existing number is kept. Returns True only when the base save succeeds; otherwise the
	''' function falls through and returns the default False.
	''' </summary>
	Function SaveToDB() As Boolean
		If Me.ObjStatus = SysObjStatusConstants.Obj_NewStatus AndAlso Me.StockFlowNo.Length = 0 Then
			Me.StockFlowNo = G_objService.FL_GenerateFlowNo(AllConstants.TrkStock, "")
		End If

		If MyBase.SaveToDB Then
			SaveToDB = True
			Exit Function
		End If

	End Function

	''' <summary>
	''' Deletes a stock only when it loads, is neither of the two system-configured sites (pick-up
	''' and send), and has no TrkStockItem rows at all. A failed load returns False without setting
	''' ErrorMessage.
	''' </summary>
	Function Delete(ByVal lMyTrkStockID As Integer) As Boolean
		Dim strSQL As String
		Dim rs As ADODB.Recordset
		If MyBase.LoadFromDB(lMyTrkStockID) Then
			If Me.StockSiteNo = G_objService.DB_GetSystemValue(AllConstants.GlobalStockPickSiteNo) Or Me.StockSiteNo = G_objService.DB_GetSystemValue(AllConstants.GlobalStockSendSiteNo) Then
				Me.ErrorMessage = "系统内置站点，不可删除!"
				Exit Function
			End If
			' Any stock item, even one whose quantities are all zero, blocks the delete.
			strSQL = "Select TrkStockItemID From TrkStockItem Where TrkStockID=" & lMyTrkStockID
			rs = G_objService.DB_ExecSelectSQL(strSQL)
			If Not rs.EOF Then
				Me.ErrorMessage = "站点下有出入库，不可删除!"
				Exit Function
			End If

			If MyBase.Delete(lMyTrkStockID) Then
				Delete = True
			End If
		End If

	End Function

	''' <summary>
	''' Moves a whole order out of the customer pick-up site into strMySiteNo by calling
	''' MakeStkInStockItemSeft once per stock item there, each time with the full cargo quantity,
	''' weight and volume. An empty site falls back to the ParaSiteNo parameter, and the two system
	''' sites are refused as targets.
	''' </summary>
	Function MakeStkInOrderBillSeft(ByVal strMySiteNo As String, ByVal lMyStockType As Integer, ByVal lMyOrderBillID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As Recordset
        If strMySiteNo = G_objService.DB_GetSystemValue(AllConstants.GlobalStockPickSiteNo) Then
            Me.ErrorMessage = "站点不能是客户待提仓!"
            Exit Function
        End If

        If strMySiteNo = G_objService.DB_GetSystemValue(AllConstants.GlobalStockSendSiteNo) Then
            Me.ErrorMessage = "站点不能是客户待送仓!"
            Exit Function
        End If

        If strMySiteNo.Length = 0 Then
            strMySiteNo = G_objService.LG_GetParaStr(AllConstants.ParaSiteNo)
        End If
        If strMySiteNo.Length = 0 Then
            Me.ErrorMessage = "站点不能为空！"
            Exit Function
        End If

        ' Refuses the order if any of its stock items at the pick-up site already has outbound
        ' quantity, so a partially collected order is not transferred.
        strSQL = "Select TrkStockItem.TrkStockItemID From TrkStockItem,TrkStock,TrkCargoItem where TrkStockItem.TrkCargoItemID=TrkCargoItem.TrkCargoItemID "
        strSQL = strSQL & " And TrkStockItem.TrkStockID=TrkStock.TrkStockID And TrkStockItem.StockItemOutQty>0 And TrkCargoItem.OrderBillID=" & lMyOrderBillID
        strSQL = strSQL & " And TrkStock.StockSiteNo='" & G_objService.DB_GetSystemValue(AllConstants.GlobalStockPickSiteNo) & "'"

        rs = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rs.EOF Then
            Me.ErrorMessage = "已经有提货，不可操作!"
            Exit Function
        End If

        ' Unlike the check above, this query has no quantity filter, so every stock item of the
        ' order at the pick-up site is passed on.
        strSQL = "Select TrkStockItem.TrkStockItemID,CargoItemQty,CargoItemWT,CargoItemVol From TrkStockItem,TrkStock,TrkCargoItem where TrkStockItem.TrkCargoItemID=TrkCargoItem.TrkCargoItemID "
        strSQL = strSQL & " And TrkStockItem.TrkStockID=TrkStock.TrkStockID And TrkCargoItem.OrderBillID=" & lMyOrderBillID
        strSQL = strSQL & " And TrkStock.StockSiteNo='" & G_objService.DB_GetSystemValue(AllConstants.GlobalStockPickSiteNo) & "'"
        rs = G_objService.DB_ExecSelectSQL(strSQL)
        If rs.EOF Then
            Me.ErrorMessage = "未检索到货物信息！"
            Exit Function
        End If
        ' A failure on one item is only written to the debug log; the loop continues, and the
        ' method still logs and returns True afterwards.
        Do While Not rs.EOF
            If Not MakeStkInStockItemSeft(G_objService.SB_MyVal(rs.Fields("TrkStockItemID").Value), G_objService.SB_MyVal(rs.Fields("CargoItemQty").Value), G_objService.SB_MyVal(rs.Fields("CargoItemWT").Value), G_objService.SB_MyVal(rs.Fields("CargoItemVol").Value), strMySiteNo, lMyStockType) Then
                G_objService.Sys_WriteDebug("MakeStkInOrderBillSeft", Me.ErrorMessage & " TrkStockItemID=" & rs.Fields("TrkStockItemID").Value)
            End If
            rs.MoveNext()
        Loop
        G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "客户自送入库，入库站点" & strMySiteNo, lMyOrderBillID, -1, -1, -1)
        MakeStkInOrderBillSeft = True
    End Function

	''' <summary>
	''' Confirms that the stock item sits at the customer pick-up site, then delegates to
	''' SubMakeStkOutStockItemSeft, which writes the outbound detail there and the matching inbound
	''' detail at strMySiteNo with lMyStockType.
	''' </summary>
	Function MakeStkInStockItemSeft(ByVal lMyTrkStockItemID As Integer, ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double, ByVal strMySiteNo As String, ByVal lMyStockType As Integer) As Boolean
		'检查是否是提货入库
		Dim rs As ADODB.Recordset
		Dim strSQL As String
		strSQL = "Select TrkStock.StockSiteNo From TrkStockItem,TrkStock where TrkStockItem.TrkStockID=TrkStock.TrkStockID And (TrkStockItem.TrkStockItemID=" & lMyTrkStockItemID & ")"
		rs = G_objService.DB_ExecSelectSQL(strSQL)
		' No row means the stock item or its stock was not found; this is reported as a data error
		' rather than as a site mismatch.
		If Not rs.EOF Then
			If G_objService.SB_MyTrim(rs.Fields("StockSiteNo").Value) <> G_objService.DB_GetSystemValue(AllConstants.GlobalStockPickSiteNo) Then
				Me.ErrorMessage = "来源站点必须是客户待提仓!"
				Exit Function
			End If
		Else
			Me.ErrorMessage = "数据错误!"
			Exit Function
		End If

		If SubMakeStkOutStockItemSeft(lMyTrkStockItemID, dQty, dWT, dVol, strMySiteNo, lMyStockType) Then
			MakeStkInStockItemSeft = True
		End If
	End Function

	''' <summary>
	''' Writes one inbound TrkStockDetail for a cargo item at a site, first creating the order's
	''' TrkStock for that site and the TrkStockItem for the cargo item and stock type when they are
	''' missing. dQty = 0 is refused, a negative dQty means the quantity still missing at this site,
	''' and a negative dWT or dVol means prorate from the cargo item. lMyFromStockDetailID is stored
	''' as the link to the outbound detail the goods came from.
	''' </summary>
	Function SubMakeStkInCargoItem(ByVal strMySiteNo As String, ByVal lMyStockType As Integer, ByVal lMyStkCargoItemID As Integer, ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double, ByVal lMyFromStockDetailID As Integer) As Boolean
		Dim strSQL As String
		Dim rs As ADODB.Recordset
		If dQty = 0 Then
			Me.ErrorMessage = "入库数量错误！"
			Exit Function
		End If

		If strMySiteNo.Length = 0 Then
			strMySiteNo = G_objService.LG_GetParaStr(AllConstants.ParaSiteNo)
		End If
		If strMySiteNo.Length = 0 Then
			Me.ErrorMessage = "站点不能为空！"
			Exit Function
		End If

		Dim objCargoItem As TrkCargoItem
		objCargoItem = New TrkCargoItem
		objCargoItem.SetService(G_objService)
		If objCargoItem.LoadFromDB(lMyStkCargoItemID) Then
			' For a newly created stock this is the only upper bound; for an existing stock the
			' remaining-quantity check below narrows it.
			If dQty > objCargoItem.CargoItemQty Then
				Me.ErrorMessage = "入库数量不能大于货物数量！"
				Exit Function
			End If
			Dim lMyOrderBillID As Integer
			Dim lMyTrkCargoItemID As Integer
			Dim lMyTrkStockID As Integer
			Dim lMyTrkStockItemID As Integer
			lMyOrderBillID = objCargoItem.OrderBillID
			lMyTrkCargoItemID = objCargoItem.TrkCargoItemID
			lMyTrkStockID = -1
			lMyTrkStockItemID = -1
			' One TrkStock per order and site: the first inbound at a site creates it with default
			' index, type and company, and later inbounds reuse it.
			strSQL = "Select TrkStockID From TrkStock Where OrderBillID=" & lMyOrderBillID & " And StockSiteNo='" & Replace(strMySiteNo, "'", "''") & "'"
			rs = G_objService.DB_ExecSelectSQL(strSQL)
			If rs.EOF Then
				Dim objStock As TrkStock
				objStock = New TrkStock
				objStock.SetService(G_objService)
				objStock.OrderBillID = lMyOrderBillID
				objStock.StockSiteIdx = 0
				objStock.StockSiteNo = strMySiteNo
				objStock.StockSiteType = 0
				objStock.StockCompanyNo = ""
				objStock.MakingPersonNo = G_objService.LG_GetParaStr(AllConstants.ParaPerson)
				objStock.MakingDate = Now()
				objStock.StockInDate = Now()
				objStock.SaveToDB()
				lMyTrkStockID = objStock.TrkStockID
				' With no earlier stock at this site nothing has been received yet, so all
				' remaining is the full cargo quantity.
				If dQty < 0 Then dQty = objCargoItem.CargoItemQty
			Else
				lMyTrkStockID = G_objService.SB_MyVal(rs.Fields("TrkStockID").Value)
				' Net quantity already held for this cargo item in this stock: inbound rows
				' (StockDtlInOutType 0) count positive and all others negative. For example, cargo
				' quantity 10 with 6 in and 2 out gives a net of 4 and leaves 6 receivable, so an
				' explicit dQty of 7 is refused and a negative dQty becomes 6. An aggregate
				' without GROUP BY returns one row even when no detail matches.
				strSQL = "Select SUM((CASE StockDtlInOutType WHEN 0 THEN StockDtlQty ELSE -StockDtlQty END)) AS TotalQty From TrkStockDetail Where TrkStockID=" & lMyTrkStockID & " And TrkCargoItemID=" & lMyStkCargoItemID
				rs = G_objService.DB_ExecSelectSQL(strSQL)
				If dQty > 0 Then
					If Not rs.EOF Then
						If dQty > (objCargoItem.CargoItemQty - G_objService.SB_MyVal(rs.Fields("TotalQty").Value)) Then
							Me.ErrorMessage = "数量超出可入库数量！"
							Exit Function
						End If
					End If
				Else
					dQty = objCargoItem.CargoItemQty - G_objService.SB_MyVal(rs.Fields("TotalQty").Value)
				End If
			End If

			' Stock items are keyed by stock type, cargo item and stock, so the same cargo can sit
			' in one stock under several stock types.
			strSQL = "Select TrkStockItemID From TrkStockItem Where StockItemStkType=" & lMyStockType & " And TrkCargoItemID=" & lMyTrkCargoItemID & " And TrkStockID=" & lMyTrkStockID
			rs = G_objService.DB_ExecSelectSQL(strSQL)
			If rs.EOF Then
				Dim objStockItem As TrkStockItem
				objStockItem = New TrkStockItem
				objStockItem.SetService(G_objService)
				objStockItem.TrkStockID = lMyTrkStockID
				objStockItem.TrkCargoItemID = lMyTrkCargoItemID
				objStockItem.StockItemStkType = lMyStockType
				objStockItem.MakingDate = Now()
				objStockItem.MakingPersonNo = G_objService.LG_GetParaStr(AllConstants.ParaPerson)
				objStockItem.SaveToDB()
				lMyTrkStockItemID = objStockItem.TrkStockItemID
			Else
				lMyTrkStockItemID = G_objService.SB_MyVal(rs.Fields("TrkStockItemID").Value)
			End If
			' Reached when the remainder computed above is zero or less, meaning the cargo item is
			' fully received at this site.
			If (dQty <= 0) Then
				Me.ErrorMessage = "入库已完成，不可操作！"
				Exit Function
			End If
			' A negative weight or volume is prorated by quantity from the cargo item; for
			' example, 10 pieces weighing 200 in total, receiving 6, gives 120. A cargo quantity
			' of 0 skips the division, and the value is then clamped to 0.
			If (dWT < 0 And objCargoItem.CargoItemQty > 0) Then
				dWT = objCargoItem.CargoItemWT * dQty / objCargoItem.CargoItemQty
			End If
			If (dWT < 0) Then dWT = 0
			If (dVol < 0 And objCargoItem.CargoItemQty > 0) Then
				dVol = objCargoItem.CargoItemVol * dQty / objCargoItem.CargoItemQty
			End If
			If (dVol < 0) Then dVol = 0
			If dQty <= 0 Then
				Me.ErrorMessage = "入库数量不能为空！"
				Exit Function
			End If
			Dim trkStkDtl As TrkStockDetail
			trkStkDtl = New TrkStockDetail
			trkStkDtl.SetService(G_objService)
			' TrkTransItemID -1 marks a detail that is not tied to a transport item;
			' SubMakeStkInStockDetailSeftCancel accepts only inbound details like this.
			trkStkDtl.TrkTransItemID = -1
			trkStkDtl.TrkCargoItemID = lMyTrkCargoItemID
			trkStkDtl.TrkStockItemID = lMyTrkStockItemID
			trkStkDtl.TrkStockID = lMyTrkStockID
			trkStkDtl.StockDtlInOutType = TrkConst_StockType.Stock_TypeIn
			trkStkDtl.StockDtlType = lMyStockType
			trkStkDtl.StockCvtFlag = 0
			trkStkDtl.StockDtlQty = dQty
			trkStkDtl.StockDtlWT = dWT
			trkStkDtl.StockDtlVol = dVol
			trkStkDtl.MakingDate = Now()
			trkStkDtl.MakingPersonNo = G_objService.LG_GetParaStr(AllConstants.ParaPerson)
			trkStkDtl.FromStockDetailID = lMyFromStockDetailID
			' Returns the save result of the inbound detail.
			SubMakeStkInCargoItem = trkStkDtl.SaveToDB()
		Else
			Me.ErrorMessage = "装载CargoItem数据错误!"
		End If
	End Function

	''' <summary>
	''' Receives a car bill's arrivals by running MakeStkInTransBill for each distinct transport
	''' bill on it. With lOpType 0, only transport bills whose order already has a TrkStock at
	''' strMySiteNo are taken. Any other value drops the site filter, but the order still needs some
	''' TrkStock because the join to TrkStock is an inner one.
	''' </summary>
	Function MakeStkInCarBill(ByVal strMySiteNo As String, ByVal lMyStockType As Integer, ByVal lMyTrkCarBillID As Integer, ByVal lOpType As Integer) As Boolean
		Dim strSQL As String
		Dim rs As ADODB.Recordset

		If strMySiteNo.Length = 0 Then
			strMySiteNo = G_objService.LG_GetParaStr(AllConstants.ParaSiteNo)
		End If
		If strMySiteNo.Length = 0 Then
			Me.ErrorMessage = "站点不能为空！"
			Exit Function
		End If

		Dim objCarBill As TrkCarBill
		objCarBill = New TrkCarBill
		objCarBill.SetService(G_objService)
		If objCarBill.LoadFromDB(lMyTrkCarBillID) Then
			strSQL = "Select Distinct TrkTransBill.TrkTransBillID From TrkTransBill,SvcOrderBill,TrkStock Where TrkTransBill.OrderBillID=SvcOrderBill.OrderBillID"
			strSQL = strSQL & " And SvcOrderBill.OrderBillID=TrkStock.OrderBillID"
			strSQL = strSQL & " And (TrkTransBill.CarBillID=" & lMyTrkCarBillID & ")"
			If lOpType = 0 Then
				strSQL = strSQL & " And TrkStock.StockSiteNo='" & Replace(strMySiteNo, "'", "''") & "'"
			End If
			' Failures per bill go only to the debug log; the method returns True once the car
			' bill has loaded.
			rs = G_objService.DB_ExecSelectSQL(strSQL)
			Do While Not rs.EOF
				If Not MakeStkInTransBill(strMySiteNo, lMyStockType, rs.Fields("TrkTransBillID").Value) Then
					G_objService.Sys_WriteDebug("MakeStkInCarBill", Me.ErrorMessage & " CarBillID=" & lMyTrkCarBillID)
				End If
				rs.MoveNext()
			Loop
			MakeStkInCarBill = True
		Else
			Me.ErrorMessage = "装载TransItem数据错误!"
		End If
	End Function

	''' <summary>
	''' Receives every transport item of a transport bill that still has quantity in transit
	''' (TransItemQty above TransArriQty). Each item is booked as all remaining, with prorated
	''' weight and volume, which is what the three -1 arguments request. An empty site defaults to
	''' the SubDepNo of the order on the first row.
	''' </summary>
	Function MakeStkInTransBill(ByVal strMySiteNo As String, ByVal lMyStockType As Integer, ByVal lMyTrkTransBillID As Integer) As Boolean
		Dim rs As ADODB.Recordset
		Dim strSQL As String
		Dim objTransBill As TrkTransBill

		objTransBill = New TrkTransBill
		objTransBill.SetService(G_objService)
		If objTransBill.LoadFromDB(lMyTrkTransBillID) Then


			strSQL = "Select TrkTransItemID,SubDepNo From TrkTransItem,TrkTransBill,SvcOrderBill Where (TransItemQty-TransArriQty)>0 And TrkTransItem.TrkTransBillID=" & lMyTrkTransBillID
			strSQL = strSQL & " And TrkTransItem.TrkTransBillID=TrkTransBill.TrkTransBillID And TrkTransBill.OrderBillID=SvcOrderBill.OrderBillID"
			rs = G_objService.DB_ExecSelectSQL(strSQL)
			' No row means every item of the bill has fully arrived, or the bill has no items.
			If rs.EOF Then
				Me.ErrorMessage = "订单都已经卸车!"
				Exit Function
			End If
			If strMySiteNo.Length = 0 Then
				strMySiteNo = G_objService.SB_MyTrim(rs.Fields("SubDepNo").Value)
			End If
			If strMySiteNo.Length = 0 Then
				Me.ErrorMessage = "站点不能为空！"
				Exit Function
			End If
			Do While Not rs.EOF
				If Not MakeStkInTransItem(strMySiteNo, lMyStockType, rs.Fields("TrkTransItemID").Value, -1, -1, -1) Then
					G_objService.Sys_WriteDebug("MakeStkInTransBill", Me.ErrorMessage & " TransBillID=" & lMyTrkTransBillID)
				End If
				rs.MoveNext()
			Loop
			' Logged after the loop, whether or not individual items failed.
			G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "订单运输到达入库，入库站点" & strMySiteNo, objTransBill.OrderBillID, objTransBill.TrkCarBillID, -1, lMyTrkTransBillID)
			MakeStkInTransBill = True
		Else
			Me.ErrorMessage = "装载TransItem数据错误!"
		End If
	End Function

	''' <summary>
	''' Books one transport item's arrival at a site. It checks dQty against the transport and
	''' in-transit quantities, finds or creates the order's TrkStock and the stock item for the
	''' type, calls the order status methods, and writes an inbound detail linked to the transport
	''' item. dQty = 0 is refused, and a negative dQty, dWT or dVol means the remaining quantity and
	''' prorated weight or volume.
	''' </summary>
	Function MakeStkInTransItem(ByVal strMySiteNo As String, ByVal lMyStockType As Integer, ByVal lMyTrkTransItemID As Integer, ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double) As Boolean
		Dim strSQL As String
		Dim rs As ADODB.Recordset
		Dim dCargoWT As Double
		Dim dCargoVol As Double
		Dim dCargoPerWT As Double
		Dim dCargoPerVol As Double
		Dim strClassNo As String
		Dim strDepNo As String
		If dQty = 0 Then
			Me.ErrorMessage = "入库数量错误！"
			Exit Function
		End If

		If strMySiteNo.Length = 0 Then
			strMySiteNo = G_objService.LG_GetParaStr(AllConstants.ParaSiteNo)
		End If
		If strMySiteNo.Length = 0 Then
			Me.ErrorMessage = "站点不能为空！"
			Exit Function
		End If

		Dim objTransItem As TrkTransItem
		objTransItem = New TrkTransItem
		objTransItem.SetService(G_objService)
		If objTransItem.LoadFromDB(lMyTrkTransItemID) Then
			If dQty > objTransItem.TransItemQty Then
				Me.ErrorMessage = "入库数量不能大于运输数量！"
				Exit Function
			End If
			' In transit is TransItemQty minus TransArriQty; for example, 10 shipped with 4
			' arrived allows at most 6. A negative dQty passes both bounds and becomes exactly
			' that remainder below.
			If dQty > (objTransItem.TransItemQty - objTransItem.TransArriQty) Then
				Me.ErrorMessage = "入库数量不能大于在途数量！"
				Exit Function
			End If

			' The order's ClassNo and SubDepNo are read here to choose the status calls further
			' down.
			strSQL = "Select TrkCargoItem.OrderBillID,TrkCargoItem.TrkCargoItemID,CargoItemPerWT,CargoItemPerVol,SvcOrderBill.ClassNo,SvcOrderBill.SubDepNo From TrkCargoItem,SvcOrderBill Where TrkCargoItem.OrderBillID=SvcOrderBill.OrderBillID And TrkCargoItemID=" & objTransItem.TrkCargoItemID
			rs = G_objService.DB_ExecSelectSQL(strSQL)
			If rs.EOF Then
				Me.ErrorMessage = "未找到对应订单，数据错误!"
				Exit Function
			End If

			dCargoPerWT = G_objService.SB_MyVal(rs.Fields("CargoItemPerWT").Value)
			dCargoPerVol = G_objService.SB_MyVal(rs.Fields("CargoItemPerVol").Value)
			strClassNo = G_objService.SB_MyTrim(rs.Fields("ClassNo").Value)
			strDepNo = G_objService.SB_MyTrim(rs.Fields("SubDepNo").Value)

			If dQty < 0 Then
				dQty = objTransItem.TransItemQty - objTransItem.TransArriQty
			End If

			Dim lMyOrderBillID As Integer
			Dim lMyTrkCargoItemID As Integer
			Dim lMyTrkStockID As Integer
			Dim lMyTrkStockItemID As Integer
			lMyOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
			lMyTrkCargoItemID = G_objService.SB_MyVal(rs.Fields("TrkCargoItemID").Value)
			lMyTrkStockID = -1
			lMyTrkStockItemID = -1
			' Same find-or-create of the order's TrkStock for this site as in
			' SubMakeStkInCargoItem and SubMakeTrkStock.
			strSQL = "Select TrkStockID From TrkStock Where OrderBillID=" & lMyOrderBillID & " And StockSiteNo='" & Replace(strMySiteNo, "'", "''") & "'"
			rs = G_objService.DB_ExecSelectSQL(strSQL)
			If rs.EOF Then
				Dim objStock As TrkStock
				objStock = New TrkStock
				objStock.SetService(G_objService)
				objStock.OrderBillID = lMyOrderBillID
				objStock.StockSiteIdx = 0
				objStock.StockSiteNo = strMySiteNo
				objStock.StockSiteType = 0
				objStock.StockCompanyNo = ""
				objStock.MakingPersonNo = G_objService.LG_GetParaStr(AllConstants.ParaPerson)
				objStock.MakingDate = Now()
				objStock.StockInDate = Now()
				objStock.SaveToDB()
				lMyTrkStockID = objStock.TrkStockID
			Else
				lMyTrkStockID = G_objService.SB_MyVal(rs.Fields("TrkStockID").Value)
			End If

			strSQL = "Select TrkStockItemID From TrkStockItem Where StockItemStkType=" & lMyStockType & " And TrkCargoItemID=" & lMyTrkCargoItemID & " And TrkStockID=" & lMyTrkStockID
			rs = G_objService.DB_ExecSelectSQL(strSQL)
			If rs.EOF Then
				Dim objStockItem As TrkStockItem
				objStockItem = New TrkStockItem
				objStockItem.SetService(G_objService)
				objStockItem.TrkStockID = lMyTrkStockID
				objStockItem.TrkCargoItemID = lMyTrkCargoItemID
				objStockItem.StockItemStkType = lMyStockType
				objStockItem.MakingDate = Now()
				objStockItem.MakingPersonNo = G_objService.LG_GetParaStr(AllConstants.ParaPerson)
				objStockItem.SaveToDB()
				lMyTrkStockItemID = objStockItem.TrkStockItemID
			Else
				lMyTrkStockItemID = G_objService.SB_MyVal(rs.Fields("TrkStockItemID").Value)
			End If
			' Prorated from the transport item, not the cargo item; for example, a transport item
			' of 10 pieces and volume 50, receiving 6, gives volume 30.
			If (dWT < 0 And objTransItem.TransItemQty > 0) Then
				dWT = objTransItem.TransItemWT * dQty / objTransItem.TransItemQty
			End If
			If (dWT < 0) Then dWT = 0
			If (dVol < 0 And objTransItem.TransItemQty > 0) Then
				dVol = objTransItem.TransItemVol * dQty / objTransItem.TransItemQty
			End If
			If (dVol < 0) Then dVol = 0
			' Catches a remainder of zero, for example when TransArriQty already equals
			' TransItemQty and -1 was passed.
			If dQty <= 0 Then
				Me.ErrorMessage = "入库数量为空！"
				Exit Function
			End If

			' The log entry and the order status calls come before the inbound detail is written.
			G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "运单货物到达入库，入库站点" & strMySiteNo, lMyOrderBillID, SubGetTransItemCarBillID(G_objService, lMyTrkTransItemID), -1, objTransItem.TrkTransBillID)

			Dim objOrderBill As TrkOrderBill
			objOrderBill = New TrkOrderBill
            objOrderBill.SetService(G_objService)
			' Arrival at the order's ClassNo site calls MakeStatusPickStkIn, and arrival at its
			' SubDepNo site calls MakeStatusSendStkIn; when both codes equal the site, both calls
			' run.
			If strMySiteNo = strClassNo Then
				objOrderBill.MakeStatusPickStkIn(lMyOrderBillID)
			End If
			If strMySiteNo = strDepNo Then
				objOrderBill.MakeStatusSendStkIn(lMyOrderBillID)
			End If

			Dim trkStkDtl As TrkStockDetail
			trkStkDtl = New TrkStockDetail
			trkStkDtl.SetService(G_objService)
			' Unlike the self-delivery path, this detail keeps the transport item ID, which is
			' what the transport-bill and transport-item cancel methods search by.
			trkStkDtl.TrkTransItemID = lMyTrkTransItemID
			trkStkDtl.TrkCargoItemID = lMyTrkCargoItemID
			trkStkDtl.TrkStockItemID = lMyTrkStockItemID
			trkStkDtl.TrkStockID = lMyTrkStockID
			trkStkDtl.StockDtlInOutType = TrkConst_StockType.Stock_TypeIn
			trkStkDtl.StockDtlType = lMyStockType
			trkStkDtl.StockCvtFlag = 0
			trkStkDtl.StockDtlQty = dQty
			trkStkDtl.StockDtlWT = dWT
			trkStkDtl.StockDtlVol = dVol
			trkStkDtl.MakingDate = Now()
			trkStkDtl.MakingPersonNo = G_objService.LG_GetParaStr(AllConstants.ParaPerson)

			MakeStkInTransItem = trkStkDtl.SaveToDB()
		Else
			Me.ErrorMessage = "装载TransItem数据错误!"
		End If
	End Function
    ''' <summary>
    ''' 取消运单到达入库
    ''' </summary>
    ''' <param name="lMyStkTransBillID">TrkStkTransBillID</param>
    ''' <remarks>把已入库未出库的Detail都删除</remarks>
	Function MakeStkInTransBillCancel(ByVal lMyStkTransBillID As Integer) As Boolean
		' Returns False without setting ErrorMessage when the transport bill does not load.
		Dim strSQL As String
		Dim strMySiteNo As String
		Dim dStkQty As Decimal
		Dim rs As ADODB.Recordset
		Dim objTransBill As TrkTransBill
		Dim trkStkDtl As TrkStockDetail

		If lMyStkTransBillID < 1 Then
			Me.ErrorMessage = "ID错误！"
			Exit Function
		End If
		objTransBill = New TrkTransBill
		objTransBill.SetService(G_objService)
		strMySiteNo = ""
		dStkQty = 0
		If objTransBill.LoadFromDB(lMyStkTransBillID) Then
			' One row per inbound detail of this bill's transport items. Each row carries its
			' stock's site, the item's arrived quantity and the on-hand quantity (in minus out) of
			' the stock item the detail went into.
			strSQL = "Select TrkStockDetail.TrkStockDetailID,TrkStock.StockSiteNo,TrkTransItem.TransArriQty,(TrkStockItem.StockItemInQty-TrkStockItem.StockItemOutQty) AS StkQty From TrkStockItem,TrkStock,TrkStockDetail,TrkTransItem Where TrkStockItem.TrkStockID=TrkStock.TrkStockID "
			strSQL = strSQL & " And TrkStockItem.TrkStockItemID=TrkStockDetail.TrkStockItemID And TrkStockDetail.TrkTransItemID=TrkTransItem.TrkTransItemID And TrkStockDetail.StockDtlInOutType=0 And (TrkTransItem.TrkTransBillID=" & lMyStkTransBillID & ")"
			rs = New ADODB.Recordset
			G_objService.DB_GetRecordSet(rs, strSQL)
			If rs.EOF Then
				Me.ErrorMessage = "未入库，不可操作！"
				Exit Function
			End If
			strMySiteNo = G_objService.SB_MyTrim(rs.Fields("StockSiteNo").Value)

			Do While Not rs.EOF
				' Every row must share the first row's site; arrivals split across sites have to
				' be cancelled item by item.
				If strMySiteNo <> G_objService.SB_MyTrim(rs.Fields("StockSiteNo").Value) Then
					Me.ErrorMessage = "订单在多个站点卸货，请从明细进行操作！"
					Exit Function
				End If
				' If the arrived quantity exceeds what is still on hand, some of it has left the
				' stock; for example, 8 arrived, 8 in and 3 out leaves 5 on hand and blocks the
				' cancel.
				If G_objService.SB_MyVal(rs.Fields("TransArriQty").Value) > G_objService.SB_MyVal(rs.Fields("StkQty").Value) Then
					Me.ErrorMessage = "订单货物已有出库，不可操作！"
					Exit Function
				End If
				rs.MoveNext()
			Loop

			' All checks finish before the first delete, so a refused cancel writes nothing.
			' Delete failures after this point are only logged, and the method still returns True.
			rs.MoveFirst()
			trkStkDtl = New TrkStockDetail
			trkStkDtl.SetService(G_objService)
			Do While Not rs.EOF
				If Not trkStkDtl.Delete(G_objService.SB_MyVal(rs.Fields("TrkStockDetailID").Value)) Then
					G_objService.Sys_WriteDebug("MakeStkInTransBillCancel", trkStkDtl.ErrorMessage & " TrkStockDetailID=" & G_objService.SB_MyVal(rs.Fields("TrkStockDetailID").Value))
				End If
				rs.MoveNext()
			Loop
			G_MakeLogTMS(G_objService, SysLogType.Log_TMS_Message, "订单取消到达入库,件=" & objTransBill.TransBillQty & " 重=" & objTransBill.TransBillWT & " 体=" & objTransBill.TransBillVol, objTransBill.OrderBillID, objTransBill.TrkCarBillID, -1, -1)
			MakeStkInTransBillCancel = True
		End If
	End Function
    ''' <summary>
    ''' 取消运单货物到达入库
    ''' </summary>
    ''' <param name="lMyStkTransItemID">TrkTransItemID</param>
    ''' <remarks>删除已入库未出库的TrkStockDetail</remarks>
	Function MakeStkInTransItemCancel(ByVal lMyStkTransItemID As Integer) As Boolean
		' Same flow as MakeStkInTransBillCancel, narrowed to one transport item; the order ID for
		' the log is taken from the first row's stock.
		Dim strSQL As String
		Dim strMySiteNo As String
		Dim dStkQty As Decimal
        Dim lOrderBillID As Integer
		Dim rs As ADODB.Recordset
		Dim objTransItem As TrkTransItem
		Dim trkStkDtl As TrkStockDetail
		If lMyStkTransItemID < 1 Then
			Me.ErrorMessage = "ID错误！"
			Exit Function
		End If
		objTransItem = New TrkTransItem
		objTransItem.SetService(G_objService)
		strMySiteNo = ""
		dStkQty = 0
        lOrderBillID = -1
		If objTransItem.LoadFromDB(lMyStkTransItemID) Then
			strSQL = "Select TrkStock.OrderBillID,TrkStockDetail.TrkStockDetailID,TrkStock.StockSiteNo,(TrkStockItem.StockItemInQty-TrkStockItem.StockItemOutQty) AS StkQty From TrkStockItem,TrkStock,TrkStockDetail Where TrkStockItem.TrkStockID=TrkStock.TrkStockID "
			strSQL = strSQL & " And TrkStockItem.TrkStockItemID=TrkStockDetail.TrkStockItemID And TrkStockDetail.StockDtlInOutType=0 And (TrkStockDetail.TrkTransItemID=" & lMyStkTransItemID & ")"
			rs = New ADODB.Recordset
			G_objService.DB_GetRecordSet(rs, strSQL)
			If rs.EOF Then
				Me.ErrorMessage = "未入库，不可操作！"
				Exit Function
			End If
			strMySiteNo = G_objService.SB_MyTrim(rs.Fields("StockSiteNo").Value)
			' Only the first row's on-hand quantity is kept; it is compared with the item's
			' TransArriQty once the site check passes.
			dStkQty = G_objService.SB_MyVal(rs.Fields("StkQty").Value)
            lOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)

			Do While Not rs.EOF
				If strMySiteNo <> G_objService.SB_MyTrim(rs.Fields("StockSiteNo").Value) Then
					Me.ErrorMessage = "货物在多个站点卸货，请从明细进行操作！"
					Exit Function
				End If
				rs.MoveNext()
			Loop

			' For example, 6 arrived but only 4 still on the stock item means 2 have gone out, so
			' the cancel is refused.
			If objTransItem.TransArriQty > dStkQty Then
				Me.ErrorMessage = "货物已有出库，不可操作！"
				Exit Function
			End If

			rs.MoveFirst()
			trkStkDtl = New TrkStockDetail
			trkStkDtl.SetService(G_objService)
			Do While Not rs.EOF
				If Not trkStkDtl.Delete(G_objService.SB_MyVal(rs.Fields("TrkStockDetailID").Value)) Then
					G_objService.Sys_WriteDebug("MakeStkInTransItemCancel", trkStkDtl.ErrorMessage & " TrkStockDetailID=" & G_objService.SB_MyVal(rs.Fields("TrkStockDetailID").Value))
				End If
				rs.MoveNext()
			Loop
            G_MakeLogTMS(G_objService, SysLogType.Log_TMS_Message, "货物取消配载,件=" & objTransItem.TransItemQty & " 重=" & objTransItem.TransItemWT & " 体=" & objTransItem.TransItemVol, lOrderBillID, SubGetTransItemCarBillID(G_objService, lMyStkTransItemID), -1, -1)
            MakeStkInTransItemCancel = True
		End If
	End Function

	''' <summary>
	''' Recomputes the stock's inbound and outbound quantity, weight and volume as sums over its
	''' stock items, with ISNULL giving 0 for a stock without items. It then totals the owning order
	''' when OrderBillID is positive. IDs below 1 and stocks that fail to load are ignored without a
	''' message.
	''' </summary>
	Sub MakeTotal(ByVal lMyTrkStockID As Integer)
		Dim strSQL As String
		Dim objStock As TrkStock
		If lMyTrkStockID < 1 Then Exit Sub

		objStock = New TrkStock
		objStock.SetService(G_objService)
		strSQL = ""
		If objStock.LoadFromDB(lMyTrkStockID) Then
			strSQL = "Update TrkStock Set "
			strSQL = strSQL & "StockInQty=(Select ISNULL(SUM(StockItemInQty),0) From TrkStockItem Where TrkStockItem.TrkStockID=" & lMyTrkStockID & "),"
			strSQL = strSQL & "StockInWT=(Select ISNULL(SUM(StockItemInWT),0) From TrkStockItem Where TrkStockItem.TrkStockID=" & lMyTrkStockID & "),"
			strSQL = strSQL & "StockInVol=(Select ISNULL(SUM(StockItemInVol),0) From TrkStockItem Where TrkStockItem.TrkStockID=" & lMyTrkStockID & "),"
			strSQL = strSQL & "StockOutQty=(Select ISNULL(SUM(StockItemOutQty),0) From TrkStockItem Where TrkStockItem.TrkStockID=" & lMyTrkStockID & "),"
			strSQL = strSQL & "StockOutWT=(Select ISNULL(SUM(StockItemOutWT),0) From TrkStockItem Where TrkStockItem.TrkStockID=" & lMyTrkStockID & "),"
			strSQL = strSQL & "StockOutVol=(Select ISNULL(SUM(StockItemOutVol),0) From TrkStockItem Where TrkStockItem.TrkStockID=" & lMyTrkStockID & ")"
			strSQL = strSQL & " Where TrkStockID=" & lMyTrkStockID
			G_objService.DB_ExecUpdateSQL(strSQL)
			If objStock.OrderBillID > 0 Then
                Dim objOrderBill As TrkOrderBill
                objOrderBill = New TrkOrderBill
                objOrderBill.SetService(G_objService)
				objOrderBill.MakeTotal(objStock.OrderBillID)
			End If
		End If
	End Sub

	''' <summary>
	''' Moves on-hand quantity of a stock item to another stock type in the same stock by writing a
	''' conversion pair, both details with StockCvtFlag 1. An outbound detail is written at the old
	''' item and an inbound detail at the item for lNewStkType, the second pointing to the first
	''' through FromStockDetailID. Returns -1, which is True as an Integer, only when the inbound
	''' save succeeds, and otherwise 0.
	''' </summary>
	Function MakeStkChgStockItem(ByVal lMyTrkStockItemID As Integer, ByVal lNewStkType As Integer, ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double) As Integer
		Dim objStockItem As TrkStockItem

		If dQty = 0 Then
			Me.ErrorMessage = "数量错误！"
			Exit Function
		End If

		objStockItem = New TrkStockItem
		objStockItem.SetService(G_objService)
		If objStockItem.LoadFromDB(lMyTrkStockItemID) Then

			If (objStockItem.StockItemInQty - objStockItem.StockItemOutQty) = 0 Then
				Me.ErrorMessage = "无库存数量！"
				Exit Function
			End If
			If dQty > (objStockItem.StockItemInQty - objStockItem.StockItemOutQty) Then
				Me.ErrorMessage = "转换数量错误！"
				Exit Function
			End If
			If lNewStkType = objStockItem.StockItemStkType Then
				Me.ErrorMessage = "仓库类型错误！"
				Exit Function
			End If

			' Any dQty below 1, whether negative or a fraction such as 0.5, becomes the whole
			' on-hand quantity. For example, 10 in weighing 50 with 4 out gives dQty 6, and with
			' dWT negative the weight is 50 * 6 / 10 = 30.
			If dQty < 1 Then
				dQty = (objStockItem.StockItemInQty - objStockItem.StockItemOutQty)
			End If
			If (dWT < 0 And objStockItem.StockItemInQty > 0) Then
				dWT = objStockItem.StockItemInWT * dQty / objStockItem.StockItemInQty
			End If
			If (dVol < 0 And objStockItem.StockItemInQty > 0) Then
				dVol = objStockItem.StockItemInVol * dQty / objStockItem.StockItemInQty
			End If
			If dQty <= 0 Then
				Me.ErrorMessage = "入库数量不能为空！"
				Exit Function
			End If

			Dim lMyTrkStkDtl1ID As Integer
			lMyTrkStkDtl1ID = -1
			Dim trkStkDtl As TrkStockDetail
			trkStkDtl = New TrkStockDetail
			trkStkDtl.SetService(G_objService)
			trkStkDtl.TrkTransItemID = -1
			trkStkDtl.TrkCargoItemID = objStockItem.TrkCargoItemID
			trkStkDtl.TrkStockItemID = objStockItem.TrkStockItemID
			trkStkDtl.TrkStockID = objStockItem.TrkStockID
			trkStkDtl.StockDtlInOutType = TrkConst_StockType.Stock_TypeOut
			trkStkDtl.StockDtlType = objStockItem.StockItemStkType
			trkStkDtl.StockCvtFlag = 1
			trkStkDtl.StockDtlQty = dQty
			trkStkDtl.StockDtlWT = dWT
			trkStkDtl.StockDtlVol = dVol
			trkStkDtl.MakingDate = Now()
			trkStkDtl.MakingPersonNo = G_objService.LG_GetParaStr(AllConstants.ParaPerson)
			trkStkDtl.SaveToDB()
			' The outbound detail's ID is kept for the inbound detail's FromStockDetailID link.
			lMyTrkStkDtl1ID = trkStkDtl.TrkStockDetailID
			Dim strSQL As String
			Dim rs As ADODB.Recordset
			Dim lMyNewStockItemID As Integer
			lMyNewStockItemID = -1
			Dim trkStockItemNew As TrkStockItem
			trkStockItemNew = New TrkStockItem
			trkStockItemNew.SetService(G_objService)
			' The target stock item is looked up by the new type, the same cargo item and the same
			' stock, and it is created when missing.
			strSQL = "Select TrkStockItemID From TrkStockItem Where StockItemStkType=" & lNewStkType & " And TrkCargoItemID=" & objStockItem.TrkCargoItemID & " And TrkStockID=" & objStockItem.TrkStockID
			rs = G_objService.DB_ExecSelectSQL(strSQL)
			If rs.EOF Then
				trkStockItemNew.TrkStockID = objStockItem.TrkStockID
				trkStockItemNew.TrkCargoItemID = objStockItem.TrkCargoItemID
				trkStockItemNew.StockItemStkType = lNewStkType
				trkStockItemNew.MakingDate = Now()
				trkStockItemNew.MakingPersonNo = G_objService.LG_GetParaStr(AllConstants.ParaPerson)
				trkStockItemNew.SaveToDB()
				lMyNewStockItemID = trkStockItemNew.TrkStockItemID
			Else
				lMyNewStockItemID = G_objService.SB_MyVal(rs.Fields("TrkStockItemID").Value)
			End If

			G_MakeLogTMS(G_objService, SysLogType.Log_TMS_Message, "转换仓库类型，从" & G_objService.CO_ConvertToString(AllConstants.DepotType, objStockItem.StockItemStkType) & "到" & G_objService.CO_ConvertToString(AllConstants.DepotType, lNewStkType) & " 件=" & dQty & " 重=" & dWT & " 体=" & dVol & "(TrkStockItemID=" & lMyTrkStockItemID & ")", SubGetStockItemOBLID(G_objService, lMyTrkStockItemID), -1, -1, -1)

			' The detail object is reused for the inbound half after ClearData, and every field is
			' set again below.
			trkStkDtl.ClearData()
			trkStkDtl.TrkTransItemID = -1
			trkStkDtl.FromStockDetailID = lMyTrkStkDtl1ID
			trkStkDtl.TrkCargoItemID = objStockItem.TrkCargoItemID
			trkStkDtl.TrkStockItemID = lMyNewStockItemID
			trkStkDtl.TrkStockID = objStockItem.TrkStockID
			trkStkDtl.StockDtlInOutType = TrkConst_StockType.Stock_TypeIn
			trkStkDtl.StockDtlType = lNewStkType
			trkStkDtl.StockCvtFlag = 1
			trkStkDtl.StockDtlQty = dQty
			trkStkDtl.StockDtlWT = dWT
			trkStkDtl.StockDtlVol = dVol
			trkStkDtl.MakingDate = Now()
			trkStkDtl.MakingPersonNo = G_objService.LG_GetParaStr(AllConstants.ParaPerson)
			If trkStkDtl.SaveToDB Then
				MakeStkChgStockItem = -1
			End If
		Else
			Me.ErrorMessage = "装载StockItem数据错误!"
		End If
	End Function

	''' <summary>
	''' Self-pickup of a whole order at strMySiteNo. Every stock item of the order at that site must
	''' be fully in (InQty equal to the cargo quantity) and have nothing out. When that holds, each
	''' item is moved to the system send site through MakeStkOutStockItemSeft with its full cargo
	''' quantity.
	''' </summary>
	Function MakeStkOutOrderBillSeft(ByVal lMyOrderBillID As Integer, ByVal strMySiteNo As String) As Boolean
		Dim strSQL As String
		Dim rs As ADODB.Recordset

        If strMySiteNo = G_objService.DB_GetSystemValue(AllConstants.GlobalStockPickSiteNo) Then
            Me.ErrorMessage = "站点不能是客户待提仓!"
            Exit Function
        End If

        If strMySiteNo = G_objService.DB_GetSystemValue(AllConstants.GlobalStockSendSiteNo) Then
            Me.ErrorMessage = "站点不能是客户待送仓!"
            Exit Function
        End If

        If strMySiteNo.Length = 0 Then
            strMySiteNo = G_objService.LG_GetParaStr(AllConstants.ParaSiteNo)
        End If
        If strMySiteNo.Length = 0 Then
            Me.ErrorMessage = "站点不能为空！"
            Exit Function
        End If

        strSQL = "Select TrkStockItem.TrkStockItemID,CargoItemQty,CargoItemWT,CargoItemVol,"
        strSQL = strSQL & "TrkStockItem.StockItemInQty AS InQty,"
        strSQL = strSQL & "TrkStockItem.StockItemOutQty AS OutQty"
        strSQL = strSQL & " From TrkCargoItem,TrkStockItem,TrkStock Where TrkCargoItem.OrderBillID=" & lMyOrderBillID & " And TrkStock.StockSiteNo='" & Replace(strMySiteNo, "'", "''") & "'"
        strSQL = strSQL & " And TrkCargoItem.TrkCargoItemID=TrkStockItem.TrkCargoItemID And TrkStockItem.TrkStockID=TrkStock.TrkStockID"
		rs = New ADODB.Recordset
		G_objService.DB_GetRecordSet(rs, strSQL)

		If rs.EOF Then
			Me.ErrorMessage = "没有货物，不可操作!"
			Exit Function
		End If
		' All rows are checked before any movement, so one incomplete or already issued item
		' blocks the whole order.
		Do While Not rs.EOF
			If G_objService.SB_MyVal(rs.Fields("CargoItemQty").Value) <> G_objService.SB_MyVal(rs.Fields("InQty").Value) Then
				Me.ErrorMessage = "订单货物没有到全，不可操作!"
				Exit Function
			End If

			If G_objService.SB_MyVal(rs.Fields("OutQty").Value) > 0 Then
				Me.ErrorMessage = "订单货物已有出库，不可操作!"
				Exit Function
			End If
			rs.MoveNext()
		Loop

		' The send site is the transfer target; with an empty setting, SubMakeStkInCargoItem would
		' fall back to the ParaSiteNo site instead.
		If G_objService.DB_GetSystemValue(AllConstants.GlobalStockSendSiteNo).Length = 0 Then
			Me.ErrorMessage = "系统设置客户待送仓错误!"
			Exit Function
		End If

		' Failures per item are only logged; the method returns True after the loop.
		rs.MoveFirst()
		Do While Not rs.EOF
			If Not MakeStkOutStockItemSeft(G_objService.SB_MyVal(rs.Fields("TrkStockItemID").Value), G_objService.SB_MyVal(rs.Fields("CargoItemQty").Value), G_objService.SB_MyVal(rs.Fields("CargoItemWT").Value), G_objService.SB_MyVal(rs.Fields("CargoItemVol").Value)) Then
				G_objService.Sys_WriteDebug("MakeStkOutOrderBillSeft", Me.ErrorMessage & " TrkStockItemID=" & G_objService.SB_MyVal(rs.Fields("TrkStockItemID").Value))
			End If
			rs.MoveNext()
		Loop
        G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "整单自提，操作站点" & strMySiteNo, lMyOrderBillID, -1, -1, -1)
        MakeStkOutOrderBillSeft = True
	End Function

	''' <summary>
	''' Transfers to the system send site with stock type 0, and logs the pickup against the stock
	''' item's order only when the transfer succeeds.
	''' </summary>
	Function MakeStkOutStockItemSeft(ByVal lMyTrkStockItemID As Integer, ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double) As Boolean
		If SubMakeStkOutStockItemSeft(lMyTrkStockItemID, dQty, dWT, dVol, G_objService.DB_GetSystemValue(AllConstants.GlobalStockSendSiteNo), 0) Then
			G_MakeLogTMS(G_objService, SysLogType.Log_TMS_Message, "货物自提,件=" & dQty & " 重=" & dWT & " 体=" & dVol, SubGetStockItemOBLID(G_objService, lMyTrkStockItemID), -1, -1, -1)
			MakeStkOutStockItemSeft = True
		End If
	End Function

    ''' <summary>
    ''' Shared transfer core: writes an outbound detail at the source stock item, then books the
    ''' same quantity, weight and volume into the target site through SubMakeStkInCargoItem. It
    ''' passes the new outbound detail's ID as FromStockDetailID. dQty = 0 is refused, a negative
    ''' dQty means everything on hand, and a negative weight or volume is prorated.
    ''' </summary>
    Private Function SubMakeStkOutStockItemSeft(ByVal lMyTrkStockItemID As Integer, ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double, ByVal strMySiteNo As String, ByVal lMyStockType As Integer) As Boolean
		Dim objStockItem As TrkStockItem
        Dim strSQL As String

		If dQty = 0 Then
			Me.ErrorMessage = "数量错误！"
			Exit Function
		End If

		objStockItem = New TrkStockItem
		objStockItem.SetService(G_objService)
		If objStockItem.LoadFromDB(lMyTrkStockItemID) Then
			' Checked before a negative dQty is resolved; the resolved value equals the on-hand
			' quantity, so it cannot exceed it.
			If dQty > (objStockItem.StockItemInQty - objStockItem.StockItemOutQty) Then
				Me.ErrorMessage = "出库数量不能大于库存数量！"
				Exit Function
            End If

            Dim dCargoPerWT As Double
            Dim dCargoPerVol As Double
            Dim lOrderBillID As Integer
            Dim strCargoNo As String
            Dim rs As Recordset
            strSQL = "Select TrkStock.OrderBillID,TrkStock.StockSiteNo,TrkCargoItem.TrkCargoNo,CargoItemPerWT,CargoItemPerVol From TrkStockItem,TrkStock,TrkCargoItem Where TrkStockItem.TrkStockID=TrkStock.TrkStockID And TrkStockItem.TrkCargoItemID=TrkCargoItem.TrkCargoItemID And TrkStockItem.TrkStockItemID=" & lMyTrkStockItemID
            rs = G_objService.DB_ExecSelectSQL(strSQL)
            If rs.EOF Then
                Me.ErrorMessage = "未找到对应订单，数据错误!"
                Exit Function
            End If
            lOrderBillID = G_objService.SB_MyTrim(rs.Fields("OrderBillID").Value)
            strCargoNo = G_objService.SB_MyTrim(rs.Fields("TrkCargoNo").Value)
            dCargoPerWT = G_objService.SB_MyVal(rs.Fields("CargoItemPerWT").Value)
            dCargoPerVol = G_objService.SB_MyVal(rs.Fields("CargoItemPerVol").Value)

            Dim trkStkDtl As TrkStockDetail
            trkStkDtl = New TrkStockDetail
            trkStkDtl.SetService(G_objService)
            trkStkDtl.TrkTransItemID = -1
            trkStkDtl.TrkCargoItemID = objStockItem.TrkCargoItemID
            trkStkDtl.TrkStockItemID = lMyTrkStockItemID
            trkStkDtl.TrkStockID = objStockItem.TrkStockID
            trkStkDtl.StockDtlInOutType = TrkConst_StockType.Stock_TypeOut
            trkStkDtl.StockDtlType = objStockItem.StockItemStkType
            trkStkDtl.StockCvtFlag = 0
            trkStkDtl.MakingDate = Now()
            trkStkDtl.MakingPersonNo = G_objService.LG_GetParaStr(AllConstants.ParaPerson)
            ' For example, 10 in with 3 out turns -1 into 7, and with a total weight of 140 in,
            ' the weight becomes 140 * 7 / 10 = 98.
            If dQty < 0 Then
                dQty = (objStockItem.StockItemInQty - objStockItem.StockItemOutQty)
            End If
            trkStkDtl.StockDtlQty = dQty
            If dWT < 0 And objStockItem.StockItemInQty > 0 Then
                dWT = objStockItem.StockItemInWT * dQty / objStockItem.StockItemInQty
            End If
            If dWT < 0 Then dWT = 0
            If dVol < 0 And objStockItem.StockItemInQty > 0 Then
                dVol = objStockItem.StockItemInVol * dQty / objStockItem.StockItemInQty
            End If
            If dVol < 0 Then dVol = 0
            trkStkDtl.StockDtlWT = dWT
            trkStkDtl.StockDtlVol = dVol
            ' Reached when nothing is on hand and the whole quantity was requested.
            If dQty <= 0 Then
                Me.ErrorMessage = "出库数量不能为空！"
                Exit Function
            End If
            ' The status call and the inbound booking run only after the outbound save succeeds;
            ' the method's result is the result of the inbound booking.
            If trkStkDtl.SaveToDB() Then
                Dim objOrderBill As TrkOrderBill
                objOrderBill = New TrkOrderBill
                objOrderBill.SetService(G_objService)
                ' MakeStatusPickStkIn is called on the source order for every transfer, whatever
                ' the target site.
                objOrderBill.MakeStatusPickStkIn(lOrderBillID)
                SubMakeStkOutStockItemSeft = SubMakeStkInCargoItem(strMySiteNo, lMyStockType, trkStkDtl.TrkCargoItemID, trkStkDtl.StockDtlQty, trkStkDtl.StockDtlWT, trkStkDtl.StockDtlVol, trkStkDtl.TrkStockDetailID)
            End If
		Else
			Me.ErrorMessage = "装载StockItem数据错误!"
		End If
	End Function

    ''' <summary>
    ''' Returns the ID of the TrkStock for an order and site, creating one with default fields when
    ''' needed, or returns -1 with ErrorMessage set. With an empty site, the order's SubDepNo is
    ''' used and also stored in this object's StockSiteNo.
    ''' </summary>
    Public Function SubMakeTrkStock(ByVal lMyOrderBillID As Integer, ByVal strMySiteNo As String) As Integer
        Dim strSQL As String
        Dim rs As ADODB.Recordset
        If lMyOrderBillID < 1 Then
            Me.ErrorMessage = "OrderBillID错误！"
            SubMakeTrkStock = -1
            Exit Function
        End If
        If strMySiteNo.Length = 0 Then
            strSQL = "Select SubDepNo From SvcOrderBill Where SvcOrderBill.OrderBillID=" & lMyOrderBillID
            rs = G_objService.DB_ExecSelectSQL(strSQL)
            If Not rs.EOF Then
                strMySiteNo = G_objService.SB_MyTrim(rs.Fields("SubDepNo").Value)
                Me.StockSiteNo = strMySiteNo
            End If
        End If
        If strMySiteNo.Length = 0 Then
            Me.ErrorMessage = "站点不能为空！"
            SubMakeTrkStock = -1
            Exit Function
        End If

        strSQL = "Select TrkStock.TrkStockID From TrkStock Where TrkStock.StockSiteNo='" & Replace(strMySiteNo, "'", "''") & "' And TrkStock.OrderBillID=" & lMyOrderBillID
        rs = G_objService.DB_ExecSelectSQL(strSQL)
        If rs.EOF Then
            Dim objStock As TrkStock
            objStock = New TrkStock
            objStock.SetService(G_objService)
            objStock.OrderBillID = lMyOrderBillID
            objStock.StockSiteIdx = 0
            objStock.StockSiteNo = strMySiteNo
            objStock.StockSiteType = 0
            objStock.StockCompanyNo = ""
            objStock.MakingPersonNo = G_objService.LG_GetParaStr(AllConstants.ParaPerson)
            objStock.MakingDate = Now()
            objStock.StockInDate = Now()
            objStock.SaveToDB()
            SubMakeTrkStock = objStock.TrkStockID
        Else
            SubMakeTrkStock = G_objService.SB_MyVal(rs.Fields("TrkStockID").Value)
        End If
    End Function

    ''' <summary>
    ''' Cancels every inbound movement of one stock. When the first inbound detail belongs to a
    ''' transport bill, the work is handed to MakeStkInTransBillCancel. Otherwise each detail is
    ''' cancelled as self-delivery or self-pickup through SubMakeStkInStockDetailSeftCancel.
    ''' </summary>
    Function MakeStkInStockCancel(ByVal lMyStkStockID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As ADODB.Recordset
        Dim lTransbillID As Integer
        Dim lIntransBillCnt As Integer
        Dim lTransItemID As Integer
        Dim lIntransItemCnt As Integer
        Dim objStock As TrkStock


        If lMyStkStockID < 1 Then
            Me.ErrorMessage = "ID错误！"
            Exit Function
        End If
        ' The counters start at 1 for the first row, and the loop adds 1 for every row whose ID
        ' differs from the first row's, so they count mismatching rows rather than distinct IDs.
        ' For example, transport bills A, A, B, B give 3; only a result of 1 means all rows match.
        lIntransBillCnt = 1
        lTransbillID = -1
        lIntransItemCnt = 1
        lTransItemID = -1

        objStock = New TrkStock
        objStock.SetService(G_objService)
        If objStock.LoadFromDB(lMyStkStockID) Then
            If objStock.StockSiteNo = G_objService.DB_GetSystemValue(AllConstants.GlobalStockPickSiteNo) Then
                Me.ErrorMessage = "客户待提仓不能取消！"
                Exit Function
            End If

            If (objStock.StockInQty - objStock.StockOutQty) <= 0 Then
                Me.ErrorMessage = "没有库存，不能取消！"
                Exit Function
            End If

            ' *= is the legacy SQL Server left outer join, so inbound details without a transport
            ' item still appear with no TrkTransBillID. The ordering by transport bill decides
            ' which row comes first.
            strSQL = "Select TrkTransItem.TrkTransBillID,TrkStockDetail.TrkTransItemID,TrkStockDetail.TrkStockDetailID,FromStockDetailID,(StockItemInQty-StockItemOutQty) AS StkQty,StockDtlQty From TrkStockDetail,TrkTransItem,TrkStockItem Where TrkStockDetail.TrkTransItemID*=TrkTransItem.TrkTransItemID And TrkStockDetail.TrkStockItemID=TrkStockItem.TrkStockItemID And StockDtlInOutType=0 And (TrkStockDetail.TrkStockID=" & lMyStkStockID & ") Order By TrkTransItem.TrkTransBillID"
            rs = New ADODB.Recordset
            G_objService.DB_GetRecordSet(rs, strSQL)
            If rs.EOF Then
                Me.ErrorMessage = "未入库，不可操作！"
                Exit Function
            End If

            lTransbillID = G_objService.SB_MyVal(rs.Fields("TrkTransBillID").Value)
            lTransItemID = G_objService.SB_MyVal(rs.Fields("TrkTransItemID").Value)
            Do While Not rs.EOF
                ' Each detail's quantity must still be on hand in its stock item; for example, a
                ' detail of 5 into an item that now holds 3 blocks the cancel.
                If G_objService.SB_MyVal(rs.Fields("StockDtlQty").Value) > G_objService.SB_MyVal(rs.Fields("StkQty").Value) Then
                    Me.ErrorMessage = "货物库存不足，不可操作！"
                    Exit Function
                End If

                If G_objService.SB_MyVal(rs.Fields("TrkTransBillID").Value) <> lTransbillID Then
                    lIntransBillCnt = lIntransBillCnt + 1
                End If
                If G_objService.SB_MyVal(rs.Fields("TrkTransItemID").Value) <> lTransItemID Then
                    lIntransItemCnt = lIntransItemCnt + 1
                End If

                rs.MoveNext()
            Loop

            ' The branch is chosen by the first row's transport bill alone.
            If lTransbillID > 0 Then
                If lIntransBillCnt > 1 Then
                    Me.ErrorMessage = "多个运单入库，请从运单取消入库！"
                    Exit Function
                End If
                ' The result comes straight from MakeStkInTransBillCancel, which runs its own
                ' checks and deletes.
                MakeStkInStockCancel = MakeStkInTransBillCancel(lTransbillID)
            Else
                If lIntransItemCnt > 1 Then
                    Me.ErrorMessage = "多种方式入库，请从明细取消入库！"
                    Exit Function
                End If

                rs.MoveFirst()
                Do While Not rs.EOF
                    ' Stops at the first failed detail; details cancelled before it stay removed.
                    If Not SubMakeStkInStockDetailSeftCancel(G_objService.SB_MyVal(rs.Fields("TrkStockDetailID").Value)) Then
                        Exit Function
                    End If
                    rs.MoveNext()
                Loop
                MakeStkInStockCancel = True
            End If
        Else
            Me.ErrorMessage = objStock.ErrorMessage
        End If
    End Function

    ''' <summary>
    ''' Cancels one self-delivery or self-pickup inbound detail, which must be inbound, carry no
    ''' transport item, and still be fully on hand. The outbound detail it was transferred from
    ''' (FromStockDetailID) is deleted first, then the detail itself, so both halves of the transfer
    ''' are removed.
    ''' </summary>
    Function SubMakeStkInStockDetailSeftCancel(ByVal lMyStkStockDetailID As Integer) As Boolean
        Dim strSQL As String
        Dim rs As ADODB.Recordset
        Dim trkStkDtl As TrkStockDetail
        strSQL = "Select TrkStockDetail.TrkTransItemID,TrkStockDetail.TrkStockDetailID,FromStockDetailID,(StockItemInQty-StockItemOutQty) AS StkQty,StockDtlQty,StockDtlWT,StockDtlVol,StockDtlInOutType,TrkStock.OrderBillID From TrkStockDetail,TrkStockItem,TrkStock Where TrkStockDetail.TrkStockItemID=TrkStockItem.TrkStockItemID And TrkStockItem.TrkStockID=TrkStock.TrkStockID And (TrkStockDetail.TrkStockDetailID=" & lMyStkStockDetailID & ")"
        rs = G_objService.DB_ExecSelectSQL(strSQL)
        If rs.EOF Then
            Me.ErrorMessage = "数据错误！"
            Exit Function
        End If
        If G_objService.SB_MyVal(rs.Fields("StockDtlInOutType").Value) <> 0 Then
            Me.ErrorMessage = "必须是入库！"
            Exit Function
        End If
        If G_objService.SB_MyVal(rs.Fields("TrkTransItemID").Value) > 0 Then
            Me.ErrorMessage = "必须是自送/自提！"
            Exit Function
        End If
        If G_objService.SB_MyVal(rs.Fields("StockDtlQty").Value) > G_objService.SB_MyVal(rs.Fields("StkQty").Value) Then
            Me.ErrorMessage = "库存不足，不可以取消！"
            Exit Function
        End If

        trkStkDtl = New TrkStockDetail
        trkStkDtl.SetService(G_objService)
        ' A missing link is written to the debug log and does not stop the delete below.
        If G_objService.SB_MyVal(rs.Fields("FromStockDetailID").Value) > 0 Then
            trkStkDtl.Delete(G_objService.SB_MyVal(rs.Fields("FromStockDetailID").Value))
        Else
            G_objService.Sys_WriteDebug("MakeStkInStockDetailSeftCancel", "删除TrkStockDetail对应的FromStockDetailID错误，StkStockDetailID=" & lMyStkStockDetailID)
        End If
        ' Success and the log entry depend only on deleting the inbound detail itself.
        If trkStkDtl.Delete(G_objService.SB_MyVal(rs.Fields("TrkStockDetailID").Value)) Then
            G_MakeLogTMS(G_objService, SysLogType.Log_TMS_Message, "自送/自提货物入库取消,件=" & G_objService.SB_MyVal(rs.Fields("StockDtlQty").Value) & " 重=" & G_objService.SB_MyVal(rs.Fields("StockDtlWT").Value) & " 体=" & G_objService.SB_MyVal(rs.Fields("StockDtlVol").Value), CInt(G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)), -1, -1, -1)
            SubMakeStkInStockDetailSeftCancel = True
        Else
            Me.ErrorMessage = trkStkDtl.ErrorMessage
        End If
    End Function

	End Class
