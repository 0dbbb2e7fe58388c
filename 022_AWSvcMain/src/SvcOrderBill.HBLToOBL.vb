' Turns comma-separated HBill IDs into a new order bill, or attaches them to or detaches them from
' an existing one, by saving the order bill and then rewriting the OrderBillID links in the HBill,
' PreOrder and detail tables with batched SQL. MakeHBLToOBL must run on a new object: SaveToDB
' fills lOrderBillID, lOrderPortID and the other record IDs, and every later statement is built
' from them. AddHBLToOBL needs an already saved object and hands off to AddHBL or RemoveHBL.
' AddHBLUpdateDetail builds the per-table relinking SQL used by every path. Each path ends by
' recomputing HBill totals and order bill profit.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst


Partial Public Class SvcOrderBill
	Inherits CalvoBex.SysBaseCargo
	
	'====================================================================================
	'主单对象不不包括主单对象(也不包括费用,这个通过OrderBillProfit对象操作)
	'====================================================================================
	' 设置自己的模块变量,通过Property访问
	'***************************
	' 下面设置属性
	' Property Default

	'========================================================================
	'主单表
	'=========================================================================
	' 下面设置属性
	' Property Default

	' 下面设置属性
	' Property Default
	' Property Default

	' 下面设置属性
	' Property Default

	' 下面设置属性

	' 下面设置属性
	'------------------------
	' 下面设置本业务模块拥有的变量和属性
	'-------------------------

	Public Function MakeHBLToOBL(ByVal strHBills As String) As Boolean
		' f is the result and becomes True only when SaveToDB succeeds.
		Dim f As Boolean
		f = False
		Dim bMakeByParts As Boolean
		Dim iNo As Integer
		Dim iCount As Integer
		Dim iTabShareBit As Integer
		Dim objHBill As SvcHBill
		Dim strSQLDel As String
		Dim strSQLTotal As String
		Dim strMsgLog As String
		Dim strSQLUpdate As String
		Dim objProfit As SvcOrderProfit
		Dim objProfitWhole As SvcOrderProfit
		' The order bill record is created here, so the object must still be in the new state.
		If lObjStatus <> SysObjStatusConstants.SYS_OBJ_STATE_NEW Then
			strErrorMsg = "当前托单状态必须为新增!"
			MakeHBLToOBL = f
			Exit Function
		End If
		' SB_SeperateGetCount counts the items in the list, so "12,15" gives 2 and an empty list
		' gives less than 1.
		iCount = G_objService.SB_SeperateGetCount(strHBills, ",")
		If iCount < 1 Then
			strErrorMsg = "应该至少有一个分单ID号!"
			MakeHBLToOBL = f
			Exit Function
		End If
		' The whole call is rejected if any listed HBill already maps to an order bill (ID > 0).
		' Nothing has been written yet, so no undo is needed.
		For iNo = 1 To iCount
			If G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SVC_TAB_SHARE_HBL, Val(G_objService.SB_SeperateGetItem(strHBills, iNo, ",")), SvcIDOrderBillConstants.SVC_ORDERBILL_HBLID) > 0 Then
				MakeHBLToOBL = f
				strErrorMsg = "分单" & G_objService.SB_SeperateGetItem(strHBills, iNo, ",") & "已经有对应的主单!"
				Exit Function
			End If
		Next
		objHBill = New SvcHBill
		objHBill.SetService(G_objService)
		' Two or more HBills raise lWholePartType from 0 to 1. A nonzero value set by the caller
		' is kept.
		If iCount > 1 Then
			If lWholePartType = 0 Then
				lWholePartType = 1
			End If
		End If
		bMakeByParts = True
		If bMakeByParts Then
			' 设置共享到HBL的
			If lAirSeaType = 1 Then
				iTabShareBit = Val(G_objService.DB_GetSystemValue(913))
			Else
				iTabShareBit = Val(G_objService.DB_GetSystemValue(912))
			End If
			' Only the first HBill is loaded. PreCheckMakeOBL fills the order bill from it, and
			' its BLSalesNo is used only when no salesperson is set yet.
			If objHBill.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strHBills, 1, ","))) Then
				PreCheckMakeOBL(iTabShareBit, objHBill)
				If strSalesNo.Length = 0 Then
					
					strSalesNo = objHBill.BLSalesNo
				End If
			End If
			' To OrderBill
			If SaveToDB(0) Then
				' After a successful save, lOrderBillID, lOrderPortID, lOrderVslvoyageID and
				' lOrderDisVslvoyageID hold the new record IDs that every statement below embeds.
				f = True
				AftCheckMakeOBL(iTabShareBit, objHBill, 0)
				' '合并时设置取ETD时的汇率(主单)
				If Val(G_objService.DB_GetSystemValue(10205)) > 0 Then
					' When system value 10205 is positive, the profit record takes its default
					' exchange rates as of dtShippingDate.
					objProfit = New SvcOrderProfit
					objProfit.SetService(G_objService)
					objProfit.SetDefExchByETD(lOrderProfitID, dtShippingDate)
				End If
				
				
				' -----------------------------
				' 还要修改和处理下列数据
				' ----------------------------
				' 1以下表要共享
				strSQLUpdate = ""
				' Items whose Val is not positive (for example "abc" gives 0) are skipped.
				' SvcPreOrder is updated at once through a parameterized command, while the HBill
				' and detail updates wait in a batch that runs after the loop.
				For iNo = 1 To G_objService.SB_SeperateGetCount(strHBills, ",")
					If Val(G_objService.SB_SeperateGetItem(strHBills, iNo, ",")) > 0 Then
						strSQLUpdate = strSQLUpdate & "Update SvcHBill Set OrderBillID=" & lOrderBillID & " Where HBillID=" & CInt(Val(G_objService.SB_SeperateGetItem(strHBills, iNo, ","))) & vbCrLf
						Dim cmdPre As New ADODB.Command
						cmdPre.ActiveConnection = G_objService.DBConnection
						cmdPre.CommandText = "Update SvcPreOrder Set OrderBillID=? Where HBillID=?"
						cmdPre.Parameters.Append(cmdPre.CreateParameter("@OrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lOrderBillID))
						cmdPre.Parameters.Append(cmdPre.CreateParameter("@HBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(Val(G_objService.SB_SeperateGetItem(strHBills, iNo, ",")))))
						cmdPre.Execute()
						' AddHBLUpdateDetail(True, id) adds statements that point this HBill's
						' rows in the twelve detail tables at lOrderBillID.
						strSQLUpdate = strSQLUpdate & vbCrLf & AddHBLUpdateDetail(True, Val(G_objService.SB_SeperateGetItem(strHBills, iNo, ",")))
					End If
				Next
				If strSQLUpdate <> "" Then
					G_objService.DB_ExecSelectSQL(strSQLUpdate, False)
				End If
				
				strSQLUpdate = ""
				strSQLDel = ""
				' 更新主单对象后,要更新分单的相应内容:
				' 1港口
				If (iTabShareBit And SvcHBillShareBitConstants.SVC_HBL_SHARE_PORT) = 0 Then
					strSQLDel = strSQLDel & "Delete SvcOrderPort From SvcOrderPort,SvcHBill Where SvcHBill.OrderPortID=SvcOrderPort.OrderPortID And SvcHBill.OrderBillID=" & lOrderBillID & " And SvcOrderPort.OrderPortID !=" & lOrderPortID & vbCrLf
					strSQLUpdate = strSQLUpdate & "Update SvcHBill Set OrderPortID=" & lOrderPortID & " Where OrderBillID=" & lOrderBillID & vbCrLf
				End If
				' 2船名
				If (iTabShareBit And SvcHBillShareBitConstants.SVC_HBL_SHARE_VSLVOYAGE) = 0 Then
					strSQLDel = strSQLDel & "Delete SvcOrderVslvoyage From SvcOrderVslvoyage,SvcHBill Where SvcHBill.OrderVslvoyageID=SvcOrderVslvoyage.OrderVslvoyageID And SvcHBill.OrderBillID=" & lOrderBillID & " And SvcOrderVslvoyage.OrderVslvoyageID !=" & lOrderVslvoyageID & vbCrLf
					strSQLUpdate = strSQLUpdate & "Update SvcHBill Set OrderVslvoyageID=" & lOrderVslvoyageID & " Where OrderBillID=" & lOrderBillID & vbCrLf
				End If
				' 3卸货港
				If (iTabShareBit And 4096) = 0 Then
					strSQLDel = strSQLDel & "Delete SvcOrderDisVslvoyage From SvcOrderDisVslvoyage,SvcHBill Where SvcHBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID And SvcHBill.OrderBillID=" & lOrderBillID & " And SvcOrderDisVslvoyage.OrderDisVslvoyageID !=" & lOrderDisVslvoyageID & vbCrLf
					strSQLUpdate = strSQLUpdate & "Update SvcHBill Set OrderDisVslvoyageID=" & lOrderDisVslvoyageID & " Where OrderBillID=" & lOrderBillID & vbCrLf
				End If
				' strSQLDel is filled in exactly the same branches as strSQLUpdate, so testing one
				' covers both. Order matters here. The deletes find old rows through the HBills'
				' current foreign keys after the earlier batch set OrderBillID. Repointing first
				' would leave only the order bill's row, which the != excludes, so the old rows
				' would remain.
				If strSQLUpdate <> "" Then
					G_objService.DB_ExecSelectSQL(strSQLDel, False)
					G_objService.DB_ExecSelectSQL(strSQLUpdate, False)
				End If

				' SV_GetHBillTotal returns SQL that clears and recomputes the totals for this
				' order bill. An empty string means nothing is run.
				strSQLTotal = G_objService.SV_GetHBillTotal(SvcTabShareTypeConstants.SVC_TAB_SHARE_ORDERBILL, lOrderBillID)
				' 清除原来的合计再进行合计
				If strSQLTotal <> "" Then
					G_objService.DB_ExecSelectSQL(strSQLTotal, False)
				End If
			End If
		Else
			' In this branch the order bill represents exactly one HBill, so a list of several is
			' refused.
			If iCount > 1 Then
				MakeHBLToOBL = f
				strErrorMsg = "如果为整票，则分单ID号只能有一个!"
				Exit Function
			End If
			' A non-positive first ID exits without setting an error message.
			If Val(G_objService.SB_SeperateGetItem(strHBills, 1, ",")) < 1 Then
				MakeHBLToOBL = f
				Exit Function
			End If
			If objHBill.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strHBills, 1, ","))) Then
				' The loaded record is checked again here, through its own OrderBillID.
				If objHBill.OrderBillID > 0 Then
					MakeHBLToOBL = f
					strErrorMsg = "分单" & objHBill.HBillID & "已经有对应的主单!"
					Exit Function
				End If
				' lHBillID keeps the linked HBill and is passed to AddHBLUpdateDetail below.
				lHBillID = objHBill.HBillID
				If objHBill.BLSalesNo.Length > 0 And strSalesNo.Length = 0 Then
					strSalesNo = objHBill.BLSalesNo
				End If
				' This branch takes its share masks from system values 911 and 910, not 913 and
				' 912.
				If lAirSeaType = 1 Then
					PreCheckMakeOBL(Val(G_objService.DB_GetSystemValue(911)), objHBill)
				Else
					PreCheckMakeOBL(Val(G_objService.DB_GetSystemValue(910)), objHBill)
				End If
			End If
			lObjStatus = SysObjStatusConstants.SYS_OBJ_STATE_NEW
			If SaveToDB(0) Then
				' 设置取ETD时的汇率
				If Val(G_objService.DB_GetSystemValue(10205)) > 0 Then
					objProfitWhole = New SvcOrderProfit
					objProfitWhole.SetService(G_objService)
					objProfitWhole.SetDefExchByETD(lOrderProfitID, dtShippingDate)
				End If
				If lAirSeaType = 1 Then
					AftCheckMakeOBL(Val(G_objService.DB_GetSystemValue(911)), objHBill, 1)
				Else
					AftCheckMakeOBL(Val(G_objService.DB_GetSystemValue(910)), objHBill, 1)
				End If
				f = True
			End If
			' The single HBill and its PreOrder row are linked by plain SQL, together with the
			' detail tables.
			strSQLUpdate = "Update SvcHBill Set OrderBillID=" & lOrderBillID & " Where HBillID=" & CInt(Val(G_objService.SB_SeperateGetItem(strHBills, 1, ","))) & vbCrLf
			strSQLUpdate = strSQLUpdate & "Update SvcPreOrder Set OrderBillID=" & lOrderBillID & " Where HBillID=" & CInt(Val(G_objService.SB_SeperateGetItem(strHBills, 1, ","))) & vbCrLf
			strSQLUpdate = strSQLUpdate & vbCrLf & AddHBLUpdateDetail(True, lHBillID)
			If strSQLUpdate <> "" Then
				G_objService.DB_ExecSelectSQL(strSQLUpdate, False)
			End If
		End If
		' Profit is recomputed for lOrderBillID on both branches.
		G_objService.SV_UpdateOrderBillProfit(lOrderBillID)

		' Contents are copied and procedure 35 runs only when the order bill has a positive ID.
		If lOrderBillID > 0 Then
			MakeHBLToOBL_CopyCotents(lOrderBillID, strHBills)
			ExecProcedure(G_objService, 35, 0, lOrderBillID, 0, "", "")
		End If

		MakeHBLToOBL = f
		' The log entry records the new ID, the type fields and the raw ID list as passed in.
		If f Then
			' 完成动态表更改
			strMsgLog = "MakeHBLToOBL:OBLID-" & lOrderBillID & "," & lAirSeaType & "," & lImExType & "," & lWholePartType & ",HBLIDs=" & strHBills
			G_objService.LG_WriteToLog(strMsgLog, lOrderBillID)
		End If

	End Function

	' 这个函数可以用于直接生成OBL,并拷贝HBL的内容到主单
	Private Function MakeHBLToOBL_CopyCotents(ByVal lOrderBillID As Integer, ByVal strHBills As String) As Boolean
		' The first HBill is loaded as a part bill and the order bill as a whole bill. Vessel,
		' voyage, port, discharge, pay mode and package fields are copied from the first onto the
		' second, which is then saved.
		Dim objC As SvcCBPartBill
		Dim objO As SvcCBWholeBill
		Dim lFirstHBLID As Integer
		' Only the first listed HBill supplies content; the others contribute nothing here.
		lFirstHBLID = Val(G_objService.SB_SeperateGetItem(strHBills, 1, ","))
		If lFirstHBLID > 0 Then
			objC = New SvcCBPartBill()
			objO = New SvcCBWholeBill()
			objC.SetService(G_objService)
			objO.SetService(G_objService)
			' VB's And is not short-circuit, so both loads always run. Both must succeed before
			' anything is copied.
			If objC.LoadFromDB(lFirstHBLID) And objO.LoadFromDB(lOrderBillID) Then
				objO.Obj_OrderBill.CarrierNo = objC.Obj_Vslvoyage.CarrierNo
				objO.Obj_OrderBill.AgentNo = objC.Obj_Vslvoyage.AgentNo
				objO.Obj_OrderBill.AirCarrierCode = objC.Obj_Vslvoyage.AirCarrierCode
				objO.Obj_OrderBill.ArriveDate = objC.Obj_Vslvoyage.ArriveDate
				objO.Obj_OrderBill.ShippingDate = objC.Obj_Vslvoyage.ShippingDate
				objO.Obj_OrderBill.LinerNo = objC.Obj_Vslvoyage.LinerNo
				' The order bill's DRCode is taken from the part bill's MBLCode.
				objO.Obj_OrderBill.DRCode = objC.Obj_Vslvoyage.MBLCode
				objO.Obj_OrderBill.OrderAgentNo = objC.Obj_Vslvoyage.OrderAgentNo
				objO.Obj_OrderBill.VessleCode = objC.Obj_Vslvoyage.VessleCode
				objO.Obj_OrderBill.VessleName = objC.Obj_Vslvoyage.VessleName
				objO.Obj_OrderBill.VessleNameC = objC.Obj_Vslvoyage.VessleNameC
				objO.Obj_OrderBill.VessleNo = objC.Obj_Vslvoyage.VessleNo
				objO.Obj_OrderBill.Voyage = objC.Obj_Vslvoyage.Voyage

				' 操作员		MBLOperatorNo	varchar(20)		用户自己填
				objO.Obj_OrderBill.OPNo = G_objService.LG_GetParaStr(101)
				' A salesperson already on the order bill is kept; the HBill's value fills only a
				' blank one.
				If objO.Obj_OrderBill.SalesNo.Length = 0 Then
					objO.Obj_OrderBill.SalesNo = objC.Obj_HBill.BLSalesNo
				End If
				objO.Obj_Customer.CustomerNo = objC.Obj_Customer.CustomerNo
				objO.Obj_Port.LoadingPortNo = objC.Obj_Port.LoadingPortNo
				objO.Obj_Port.LoadingPortName = objC.Obj_Port.LoadingPortName
				objO.Obj_Port.MiddlePortNo = objC.Obj_Port.MiddlePortNo
				objO.Obj_Port.MiddlePortName = objC.Obj_Port.MiddlePortName
				objO.Obj_Port.DeliveryPortNo = objC.Obj_Port.DeliveryPortNo
				objO.Obj_Port.DeliveryPortName = objC.Obj_Port.DeliveryPortName
				objO.Obj_Port.CargoSource = objC.Obj_Port.CargoSource
				' Destination comes from the HBill record itself, not from its port object.
				objO.Obj_Port.Destination = objC.Obj_HBill.HBLDestination

				objO.Obj_DisVslvoyage.DischargePortNo = objC.Obj_DisVslvoyage.DischargePortNo
				objO.Obj_DisVslvoyage.DischargePortName = objC.Obj_DisVslvoyage.DischargePortName
				objO.Obj_OrderBill.MstPayModeType = objC.Obj_HBill.HMstPayModeType
				objO.Obj_OrderBill.MstPayModeName = objC.Obj_HBill.HMstPayModeName
				objO.Obj_Quantity.Package = objC.Obj_Quantity.Package
				objO.Obj_Quantity.PackageNo = objC.Obj_Quantity.PackageNo
				' Shipper and notifier are not copied. They come from GetDefShipper and system
				' value 10019.
				objO.Obj_Shipper.Shipper = GetDefShipper(G_objService)
				objO.Obj_Shipper.Notifier = G_objService.DB_GetSystemValue(10019)

				objO.SaveToDB()
			End If
		End If
	End Function

	Public Function AddHBLToOBL(ByVal bAdd As Boolean, ByVal strHBills As String) As Boolean
		' bExistsDetails only serves as the False result of the two early exits.
		Dim bExistsDetails As Boolean
		bExistsDetails = False
		Dim iNo As Integer
		Dim strSQLTotal As String
		' This is the reverse of MakeHBLToOBL: the order bill must already exist in the database.
		If lObjStatus = SysObjStatusConstants.SYS_OBJ_STATE_NEW Then
			strErrorMsg = "当前托单状态不能为新增!"
			AddHBLToOBL = bExistsDetails
			Exit Function
		End If
		iNo = G_objService.SB_SeperateGetCount(strHBills, ",")
		If iNo < 1 Then
			strErrorMsg = "应该至少有一个分单ID号!"
			AddHBLToOBL = bExistsDetails
			Exit Function
		End If
		If bAdd Then
			AddHBLToOBL = AddHBL(strHBills)
		Else
			AddHBLToOBL = RemoveHBL(strHBills)
		End If
		' The totals SQL is fetched before the profit update and run after it, so the totals
		' reflect the HBills just added or removed.
		strSQLTotal = G_objService.SV_GetHBillTotal(SvcTabShareTypeConstants.SVC_TAB_SHARE_ORDERBILL, lOrderBillID)
		G_objService.SV_UpdateOrderBillProfit(lOrderBillID)
		' 清除原来的合计再进行合计
		If strSQLTotal <> "" Then
			G_objService.DB_ExecSelectSQL(strSQLTotal, False)
		End If
	End Function

	' 处理分单中的内容
	Private Function RemoveHBL(ByVal strHBills As String) As Boolean
		Dim iNo As Integer
		Dim lOneHBillID As Integer
		Dim strMsgLog As String
		Dim strSQL As String
		Dim objHBill As SvcHBill
		strSQL = ""
		' A single SvcHBill instance is reused to load each listed ID in turn.
		objHBill = New SvcHBill
		RemoveHBL = False
		objHBill.SetService(G_objService)
		For iNo = 1 To G_objService.SB_SeperateGetCount(strHBills, ",")
			lOneHBillID = Val(G_objService.SB_SeperateGetItem(strHBills, iNo, ","))
			' For each positive ID, a successfully loaded HBill is checked with CheckSingleHBill.
			' Statements are then queued that set OrderBillID to -1 in SvcHBill, SvcPreOrder and
			' the detail tables.
			If lOneHBillID > 0 Then
				If objHBill.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strHBills, iNo, ","))) Then
					CheckSingleHBill(objHBill)
					' 移开分单措施
					strSQL = strSQL & "Update SvcHBill Set OrderBillID= -1 Where HBillID=" & lOneHBillID & vbCrLf
					strSQL = strSQL & "Update SvcPreOrder Set OrderBillID= -1 Where HBillID=" & lOneHBillID & vbCrLf
					strSQL = strSQL & AddHBLUpdateDetail(False, lOneHBillID)
				End If
				' Procedure 36 with flag 1 runs at once for every positive ID, even when the load
				' failed, and before the queued batch runs.
				If lOneHBillID > 0 Then
					ExecProcedure(G_objService, 36, 1, lOneHBillID, 0, "", "")
				End If
				' The result is True as soon as any positive ID is seen, whether or not it loaded.
				RemoveHBL = True
			End If
		Next
		' The batch and its log entry run only when at least one HBill loaded.
		If strSQL <> "" Then
			G_objService.DB_ExecSelectSQL(strSQL, False)
			strMsgLog = "RemoveHBLFmOBL:OBLID-" & lOrderBillID & ",HBLIDs=" & strHBills
			G_objService.LG_WriteToLog(strMsgLog, lOrderBillID)
		End If
	End Function

	Private Function AddHBL(ByVal strHBills As String) As Boolean
		Dim iNo As Integer
		Dim i As Integer
		Dim strSQLUpdate As String
		Dim strMsgLog As String
		strSQLUpdate = ""
		AddHBL = False
		For iNo = 1 To G_objService.SB_SeperateGetCount(strHBills, ",")
			i = Val(G_objService.SB_SeperateGetItem(strHBills, iNo, ","))
			If i > 0 Then
				' Only HBills that report a negative order bill ID (unlinked, as RemoveHBL leaves
				' them with -1) are attached. Any other value, including 0, adds an error line
				' instead.
				If G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SVC_TAB_SHARE_HBL, i, SvcIDOrderBillConstants.SVC_ORDERBILL_HBLID) < 0 Then
					' 要Share的表要加入OrderBillID
					If lAirSeaType = 1 Then
						strSQLUpdate = strSQLUpdate & "Update SvcHBill Set OrderBillID=" & lOrderBillID & " Where HBillID=" & i & vbCrLf
						strSQLUpdate = strSQLUpdate & "Update SvcPreOrder Set OrderBillID=" & lOrderBillID & " Where HBillID=" & i & vbCrLf
						If (Val(G_objService.DB_GetSystemValue(913)) And SvcHBillShareBitConstants.SVC_HBL_SHARE_PORT) = 0 Then
							' 如果不共享到HBL
							' 设置更新主单的港口字段
							strSQLUpdate = strSQLUpdate & "Update SvcHBill Set OrderPortID=" & lOrderPortID & ",OrderDisVslvoyageID=" & lOrderDisVslvoyageID & " Where HBillID=" & i & vbCrLf
							' 设置删除分单的返行的港口
							strSQLUpdate = strSQLUpdate & "Delete SvcOrderDisVslvoyage Where OrderDisVslvoyageID=" & G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SVC_TAB_SHARE_HBL, i, SvcIDOrderBillConstants.SVC_ORDERBILL_DISVSLVOYAGEID) & vbCrLf
							' The HBill's own discharge and port IDs are looked up while the
							' string is built, before the batch repoints the HBill, so the deletes
							' remove its old rows and not the order bill's.
							strSQLUpdate = strSQLUpdate & "Delete SvcOrderPort Where OrderPortID=" & G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SVC_TAB_SHARE_HBL, i, SvcIDOrderBillConstants.SVC_ORDERBILL_ORDERPORTID) & vbCrLf
						End If
					Else
						strSQLUpdate = strSQLUpdate & "Update SvcHBill Set OrderBillID=" & lOrderBillID & " Where HBillID=" & i & vbCrLf
						strSQLUpdate = strSQLUpdate & "Update SvcPreOrder Set OrderBillID=" & lOrderBillID & " Where HBillID=" & i & vbCrLf
						If (Val(G_objService.DB_GetSystemValue(912)) And SvcHBillShareBitConstants.SVC_HBL_SHARE_PORT) = 0 Then
							' 如果不共享到HBL
							' 设置更新主单的港口字段
							strSQLUpdate = strSQLUpdate & "Update SvcHBill Set OrderPortID=" & lOrderPortID & ",OrderDisVslvoyageID=" & lOrderDisVslvoyageID & " Where HBillID=" & i & vbCrLf
							' 设置删除分单的返行的港口
							strSQLUpdate = strSQLUpdate & "Delete SvcOrderDisVslvoyage Where OrderDisVslvoyageID=" & G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SVC_TAB_SHARE_HBL, i, SvcIDOrderBillConstants.SVC_ORDERBILL_DISVSLVOYAGEID) & vbCrLf
							strSQLUpdate = strSQLUpdate & "Delete SvcOrderPort Where OrderPortID=" & G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.SVC_TAB_SHARE_HBL, i, SvcIDOrderBillConstants.SVC_ORDERBILL_ORDERPORTID) & vbCrLf
						End If
					End If
					strSQLUpdate = strSQLUpdate & AddHBLUpdateDetail(True, i)
					If i > 0 Then
						' Procedure 36 with flag 0 runs at once for each attached HBill, before
						' the batch runs.
						ExecProcedure(G_objService, 36, 0, i, 0, "", "")
					End If
					AddHBL = True
				Else
					' Messages pile up one per line, and strErrorMsg is not cleared first, so
					' earlier text stays.
					strErrorMsg = strErrorMsg & "分单" & i & "已有对应的主单!" & vbCrLf
				End If
			End If
		Next
		If strSQLUpdate <> "" Then
			G_objService.DB_ExecSelectSQL(strSQLUpdate, False)
			strMsgLog = "AddHBLToOBL:OBLID-" & lOrderBillID & ",HBLIDs=" & strHBills
			G_objService.LG_WriteToLog(strMsgLog, lOrderBillID)
		End If
	End Function

	' 添加或删除分单时，对分单的的所有需要涉及到的表
	Private Function AddHBLUpdateDetail(ByVal bAdd As Boolean, ByVal lNewHBillID As Integer) As String
		' Returns SQL only; the caller executes it inside its own batch. bAdd True links the rows
		' to this lOrderBillID, and False writes -1, the unlinked marker that AddHBL looks for.
		Dim strSetOrderBillID As String
		Dim strSQL As String
		If bAdd Then
			strSetOrderBillID = "OrderBillID=" & lOrderBillID
		Else
			strSetOrderBillID = "OrderBillID=-1"
		End If
		' The same assignment is applied to twelve tables, matched by HBillID.
		strSQL = "Update SvcOrderCustomDoc Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		strSQL = strSQL & "Update SvcOrderProcess Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		strSQL = strSQL & "Update SvcOrderFee Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		strSQL = strSQL & "Update StkCargoDetail Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		strSQL = strSQL & "Update SvcAccount Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		strSQL = strSQL & "Update SvcTruckBill Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		strSQL = strSQL & "Update SvcCusBill Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		strSQL = strSQL & "Update SvcOrderContainer Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		strSQL = strSQL & "Update SvcInvoice Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		strSQL = strSQL & "Update SvcOrderArrive Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		strSQL = strSQL & "Update SvcOrderPic Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		strSQL = strSQL & "Update SvcOrderStock Set " & strSetOrderBillID & " Where HBillID=" & lNewHBillID & vbCrLf
		' A second SvcOrderFee update reaches fee rows that belong to this HBill's accounts by
		' AccountID, which the HBillID update above would miss.
		strSQL = strSQL & "Update SvcOrderFee Set " & strSetOrderBillID & " Where AccountID In (Select AccountID From SvcAccount Where HBillID=" & lNewHBillID & ")" & vbCrLf
		AddHBLUpdateDetail = strSQL
	End Function
End Class
