' Gathers one order bill and its related sections (cargo name, customs, customer, quantities,
' profit, shipper, air, sea, port, danger, stock, discharge voyage, house bill, truck bill) into a
' single object that is loaded, saved, reset and copied as a unit. SetService must run first: it
' stores the connected service in G_objService and passes it to every section, and every database
' path here reads through that service. LoadFromDB reads the order bill first and then loads each
' section by the foreign key IDs the order bill holds. SaveToDB fills in the chargeable weight and
' saves the order bill, plus the house bill on the update path. The copy methods load a source
' bill, mark the sections New or Modify, and save the result as a new or current bill.
Option Strict Off
Option Explicit On
Imports CalvoBex
Imports ADODB
Public Class SvcCBWholeBill
Inherits SysBaseCargo
	
	''' <summary>
	''' Holds the last failure text; LoadFromDB and LoadDataFromDB append to it rather than replace
	''' it, so old text can build up across calls.
	''' </summary>
	Private strErrorMsg As String
	
	''' <summary>
	''' One instance per section is created with the object and reused for its whole life; loads,
	''' clears and copies refill these same instances rather than replacing them.
	''' </summary>
	Private objOrderBill As New SvcOrderBill
	Private objCargoName As New SvcOrderCargoName
	Private objCustom As New SvcOrderCustom
	Private objCustomer As New SvcOrderCustomer
	Private objQuantity As New SvcOrderQuantity
	''' <summary>
	''' Uses the same type as objQuantity but is filled from the order bill's OrderSubQtyID, so it
	''' holds a second, separate quantity record.
	''' </summary>
	Private objSubQty As New SvcOrderQuantity
	Private objProfit As New SvcOrderProfit
	Private objShipper As New SvcOrderShipper
	Private objAir As New SvcOrderAir
	Private objSea As New SvcOrderSea
	Private objPort As New SvcOrderPort
	Private objDanger As New SvcOrderDanger
	Private objStock As New SvcOrderStock
	Private objDisVslvoyage As New SvcDisVslvoyage
	Private objHBill As New SvcHBill
	Private objTruck As New SvcTruckBill
	
	''' <summary>
	''' Each Obj_ property returns the live section instance, not a copy, so callers edit the
	''' sections in place and the next SaveToDB or status check sees those edits.
	''' </summary>
	Public ReadOnly Property Obj_OrderBill() As SvcOrderBill
		Get
			Obj_OrderBill = objOrderBill
		End Get
	End Property
	Public ReadOnly Property Obj_CargoName() As SvcOrderCargoName
		Get
			Obj_CargoName = objCargoName
		End Get
	End Property
	Public ReadOnly Property Obj_Custom() As SvcOrderCustom
		Get
			Obj_Custom = objCustom
		End Get
	End Property
	Public ReadOnly Property Obj_Customer() As SvcOrderCustomer
		Get
			Obj_Customer = objCustomer
		End Get
	End Property
	Public ReadOnly Property Obj_Quantity() As SvcOrderQuantity
		Get
			Obj_Quantity = objQuantity
		End Get
	End Property
	Public ReadOnly Property Obj_SubQty() As SvcOrderQuantity
		Get
			Obj_SubQty = objSubQty
		End Get
	End Property
	Public ReadOnly Property Obj_Profit() As SvcOrderProfit
		Get
			Obj_Profit = objProfit
		End Get
	End Property
	Public ReadOnly Property Obj_Shipper() As SvcOrderShipper
		Get
			Obj_Shipper = objShipper
		End Get
	End Property
	Public ReadOnly Property Obj_Air() As SvcOrderAir
		Get
			Obj_Air = objAir
		End Get
	End Property
	Public ReadOnly Property Obj_Sea() As SvcOrderSea
		Get
			Obj_Sea = objSea
		End Get
	End Property
	Public ReadOnly Property Obj_Port() As SvcOrderPort
		Get
			Obj_Port = objPort
		End Get
	End Property
	Public ReadOnly Property Obj_Danger() As SvcOrderDanger
		Get
			Obj_Danger = objDanger
		End Get
	End Property
	Public ReadOnly Property Obj_Stock() As SvcOrderStock
		Get
			Obj_Stock = objStock
		End Get
	End Property
	Public ReadOnly Property Obj_DisVslvoyage() As SvcDisVslvoyage
		Get
			Obj_DisVslvoyage = objDisVslvoyage
		End Get
	End Property
	Public ReadOnly Property Obj_HBill() As SvcHBill
		Get
			Obj_HBill = objHBill
		End Get
	End Property
	Public ReadOnly Property Obj_Truck() As SvcTruckBill
		Get
			Obj_Truck = objTruck
		End Get
	End Property
	
	''' <summary>
	''' The combined status works like this: if the order bill is New the whole bill counts as New,
	''' whatever the sections say.
	''' </summary>
	Public Overloads Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			Dim bTemp As Boolean
			If objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew Then
				ObjStatus = objOrderBill.ObjStatus
			Else
				' Otherwise the bill is Modify if any one of the sixteen instances is Modify, else
				' Ready; for example, order bill Ready with only objQuantity Modify gives Modify.
				bTemp = False
				If objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If objQuantity.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If objSubQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If objProfit.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
                If objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
                If objAir.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If objSea.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
                If objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
                If objDanger.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If objStock.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If objHBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If objTruck.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify Then bTemp = True
				If bTemp Then
					ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify
				Else
					ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusReady
				End If
			End If
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			' A new status reaches the sections only when it differs from the order bill's current
			' status; if the order bill already has Value, sections with other statuses are left
			' as they are.
			If objOrderBill.ObjStatus <> Value Then
				objOrderBill.ObjStatus = Value
				objCargoName.ObjStatus = Value
				objCustom.ObjStatus = Value
				objCustomer.ObjStatus = Value
				objQuantity.ObjStatus = Value
				objSubQty.ObjStatus = Value
				objProfit.ObjStatus = Value
				objShipper.ObjStatus = Value
                objAir.ObjStatus = Value
                objSea.ObjStatus = Value
                objPort.ObjStatus = Value
                objDanger.ObjStatus = Value
                objStock.ObjStatus = Value
				objDisVslvoyage.ObjStatus = Value
				objHBill.ObjStatus = Value
				objTruck.ObjStatus = Value
			End If
		End Set
	End Property
	
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	
	''' <summary>
	''' Starts every section in its cleared state; no service is attached yet, so SetService is
	''' still needed before any database call.
	''' </summary>
	Public Sub New()
		ClearData()
	End Sub
	
	''' <summary>
	''' Nothing is stored when the service is not connected, so G_objService and the sections keep
	''' whatever service they had before, and the False result tells the caller.
	''' </summary>
	Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetServiceOther()
            SetService = True
        Else
            SetService = False
        End If
	End Function
	
	''' <summary>
	''' A negative key fails at once without clearing the sections; zero is passed on to
	''' LoadDataFromDB.
	''' </summary>
	Public Function LoadFromDB(ByVal lOrderBillKey As Integer) As Boolean
		On Error GoTo L1
		If lOrderBillKey < 0 Then LoadFromDB = False : Exit Function
		LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lOrderBillKey) Then
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            ' On no connection the message is set before the jump so that the error handler's
            ' append keeps it.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
		Exit Function
' Every failure, whether from an error or from LoadDataFromDB returning False, clears all sections
' so no half-loaded bill stays in memory.
L1: 
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function
	
	Public Function SaveToDB() As Boolean
		Dim bTemp As Boolean
        ' Chargeable weight is filled in before either save path so the stored quantity never
        ' keeps a near-zero value when weight and volume are known.
        CheckFeeWT()
        ' A New order bill goes through the insert path; here only the order bill's own SaveToDB
        ' is called directly.
        If objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew Then
            bTemp = objOrderBill.SaveToDB
            If bTemp Then
                ' When the bill links to a house bill and that house bill has no sales number, it
                ' takes the order bill's sales number.
                If objOrderBill.HBillID > 0 And objOrderBill.SalesNo.Length > 0 And objHBill.BLSalesNo.Length = 0 Then
                    objHBill.BLSalesNo = objOrderBill.SalesNo
                End If
                AfterSaveNew()
                ' The default exchange rate by shipping date is applied only when system value
                ' 10205 is greater than zero; the profit record is addressed by the order bill's
                ' OrderProfitID.
                If Val(G_objService.DB_GetSystemValue(10205)) > 0 Then
                    objProfit.SetDefExchByETD(objProfit.OrderProfitID, objOrderBill.ShippingDate)
                End If

                ' Procedure 50 is run with 0 after an insert; the update path below runs it with
                ' 1.
                Call ExecProcedure(G_objService, 50, 0, objOrderBill.OrderBillID, -1, "", "")
                SaveToDB = True
            Else
                strErrorMsg = objOrderBill.ErrorMessage
            End If
        Else
            ' On update, a linked house bill (ID above 0) is saved before the order bill, so a
            ' house bill failure stops the save before the order bill is written.
            If objOrderBill.HBillID > 0 Then
                If objOrderBill.SalesNo.Length > 0 And objHBill.BLSalesNo.Length = 0 Then
                    objHBill.BLSalesNo = objOrderBill.SalesNo
                End If
                If Not objHBill.SaveToDB() Then
                    strErrorMsg = objHBill.ErrorMessage
                    SaveToDB = False
                    Exit Function
                End If
            Else
                ' With no house bill, the master bill code and DR code are synced both ways:
                ' whichever is empty takes the other's value; for example, DRCode "A1" and MBLCode
                ' "" gives MBLCode "A1".
                If objHBill.MBLCode = "" Then
                    objHBill.MBLCode = objOrderBill.DRCode
                End If
                If objOrderBill.DRCode = "" Then
                    objOrderBill.DRCode = objHBill.MBLCode
                End If
            End If
            If Not objOrderBill.SaveToDB() Then
                strErrorMsg = objOrderBill.ErrorMessage
                SaveToDB = False
                Exit Function
            End If
            Call ExecProcedure(G_objService, 50, 1, objOrderBill.OrderBillID, -1, "", "")
            SaveToDB = True
            Exit Function
        End If
		SaveToDB = True
	End Function
	
	''' <summary>
	''' Without a key, or with a key of 0 or below, the current order bill's ID is used; if that is
	''' also 0 or below nothing is copied.
	''' </summary>
	Public Function CopyFromDB(ByVal bNewOBL As Boolean, Optional ByVal lBillKey As Integer = -1) As Boolean
		Dim bTemp As Boolean
		If lBillKey <= 0 Then lBillKey = objOrderBill.OrderBillID
		If lBillKey <= 0 Then CopyFromDB = False : Exit Function
		
		' True reloads the source and turns every section into a New record; False copies selected
		' fields from the source into the current, already saved bill.
		If bNewOBL Then
			bTemp = LoadFromDB(lBillKey)
			If bTemp Then
				CopyNewOrderBill()
				CopyFromDB = True
			Else
				CopyFromDB = False
			End If
		Else
			CopyFromDB = CopyLoadOrderBill(lBillKey)
		End If
	End Function
	
	
	''' <summary>
	''' The order bill must load first because its ID fields are the keys for every section load
	''' that follows.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lOrderBillKey As Integer) As Boolean
		Dim bResult As Boolean
		On Error GoTo L0
		
		bResult = False
		If objOrderBill.LoadFromDB(lOrderBillKey) Then
			' Section load results are not checked; only the order bill's load decides the result.
			objCargoName.LoadFromDB(objOrderBill.OrderCargoNameID)
			objCustom.LoadFromDB(objOrderBill.OrderCustomID)
			objCustomer.LoadFromDB(objOrderBill.OrderCustomerID)
			objQuantity.LoadFromDB(objOrderBill.OrderQuantityID)
			objSubQty.LoadFromDB(objOrderBill.OrderSubQtyID)
			objProfit.LoadFromDB(objOrderBill.OrderProfitID)
			objShipper.LoadFromDB(objOrderBill.OrderShipperID)
            objPort.LoadFromDB(objOrderBill.OrderPortID)
            objDanger.LoadFromDB(objOrderBill.OrderDangerID)
            objStock.LoadFromDB(objOrderBill.OrderStockID)
            objDisVslvoyage.LoadFromDB(objOrderBill.OrderDisVslvoyageID)


            objSea.LoadFromDB(objOrderBill.OrderSeaID)
            objAir.LoadFromDB(objOrderBill.OrderAirID)
            objHBill.LoadFromDB(objOrderBill.HBillID)
			objTruck.LoadFromDB(objOrderBill.TruckBillID)
            ' An HBillID of 0 or below clears the house bill section, so no house bill data stays
            ' behind from an earlier bill.
            If objOrderBill.HBillID > 0 Then
                objHBill.LoadFromDB(objOrderBill.HBillID)
            Else
                objHBill.ClearData()
            End If
			bResult = True
		Else
			LoadDataFromDB = bResult
			Exit Function
		End If
		LoadDataFromDB = bResult
		Exit Function
' Any runtime error during the loads appends its text to strErrorMsg and returns False; the
' caller, LoadFromDB, then clears all sections.
L0: 
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
	End Function
	
	''' <summary>
	''' Cargo name, profit, shipper, discharge voyage and truck bill are cleared with a False
	''' argument, while the others use their no-argument ClearData.
	''' </summary>
	Public Sub ClearData()
		objOrderBill.ClearData()
		objCargoName.ClearData(False)
		objCustom.ClearData()
		objCustomer.ClearData()
		objQuantity.ClearData()
		objSubQty.ClearData()
		objProfit.ClearData(False)
		objShipper.ClearData(False)
		objAir.ClearData()
        objSea.ClearData()
        objPort.ClearData()
        objDanger.ClearData()
		objStock.ClearData()
		objDisVslvoyage.ClearData(False)
		objHBill.ClearData()
		objTruck.ClearData(False)
	End Sub
	
    ''' <summary>
    ''' Fills defaults for a new bill from login parameters and system values; ImExType 1 sets the
    ''' delivery port and consignee, any other value sets the loading port and shipper.
    ''' </summary>
    Public Sub SetDefaultNew(ByVal lDefType As Integer)
		If objOrderBill.ImExType = 1 Then
            objPort.DeliveryPortNo = G_objService.LG_GetParaStr(102)
            ' The port name is looked up from the port number just set, so the number must be
            ' assigned first.
            objPort.DeliveryPortName = GetPortNameE(objPort.DeliveryPortNo)
            objOrderBill.MBLNote = G_objService.DB_GetSystemValue(6101)
            objShipper.Consignee = GetDefShipper(G_objService)
            objShipper.Notifier = G_objService.DB_GetSystemValue(10019)
		Else
            objPort.LoadingPortNo = G_objService.LG_GetParaStr(102)
            objPort.LoadingPortName = GetPortNameE(objPort.LoadingPortNo)
            objOrderBill.MBLNote = G_objService.DB_GetSystemValue(6100)
            objShipper.Shipper = GetDefShipper(G_objService)
            objShipper.Notifier = G_objService.DB_GetSystemValue(10019)
        End If
        objStock.StockNote = G_objService.DB_GetSystemValue(6120)
        objHBill.HBillNote = G_objService.DB_GetSystemValue(6110)
        ' The pay mode name is derived from the current MstPayModeType, so that type must already
        ' be set when this runs.
        objOrderBill.MstPayModeName = G_objService.CO_ConvertToString(SysConst.AllConstants.SysMstPayMode, objOrderBill.MstPayModeType)
    End Sub
	
	''' <summary>
	''' Called only after SetService has stored a connected service; each section gets that same
	''' service object.
	''' </summary>
	Private Sub SetServiceOther()
		objOrderBill.SetService(G_objService)
		objCargoName.SetService(G_objService)
		objCustom.SetService(G_objService)
		objCustomer.SetService(G_objService)
		objQuantity.SetService(G_objService)
		objSubQty.SetService(G_objService)
		objProfit.SetService(G_objService)
		objShipper.SetService(G_objService)
        objAir.SetService(G_objService)
        objSea.SetService(G_objService)
        objPort.SetService(G_objService)
        objDanger.SetService(G_objService)
        objStock.SetService(G_objService)
		objDisVslvoyage.SetService(G_objService)
		objHBill.SetService(G_objService)
		objTruck.SetService(G_objService)
	End Sub
	
	Private Sub AfterSaveNew()
	End Sub
	
	''' <summary>
	''' Each section is marked New before ClearData(True), so the next SaveToDB takes the insert
	''' path for the order bill.
	''' </summary>
	Private Sub CopyNewOrderBill()
		objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
		objOrderBill.ClearData(True)
		
        objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
		objCargoName.ClearData(True)
        objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objCustom.ClearData(True)
        objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objCustomer.ClearData(True)
        objQuantity.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objQuantity.ClearData(True)
        objSubQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objSubQty.ClearData(True)
        objProfit.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objProfit.ClearData(True)
        objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objShipper.ClearData(True)
        objAir.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objAir.ClearData(True)
        objSea.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objSea.ClearData(True)
        objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objPort.ClearData(True)
        objDanger.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objDanger.ClearData(True)
        objStock.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objStock.ClearData(True)
        objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objDisVslvoyage.ClearData(True)
        objHBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objHBill.ClearData(True)
        objTruck.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objTruck.ClearData(True)
	End Sub
	
	Private Function CopyLoadOrderBill(ByVal lFromOBLID As Integer) As Boolean
		Dim lTempKey As Integer
        ' The copy needs the current bill's existing section IDs, so a New bill is refused.
        If objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew Then
            strErrorMsg = "当前状态不能为新增状态!"
            CopyLoadOrderBill = False
            Exit Function
        End If

        ' The source is read into a separate order bill object so the current order bill keeps its
        ' own ID and any fields not copied below.
        Dim objBill As New SvcOrderBill
        objBill.SetService(G_objService)
        If objBill.LoadFromDB(lFromOBLID) Then
            objOrderBill.AgentNo = objBill.AgentNo
            objOrderBill.CarrierNo = objBill.CarrierNo
            objOrderBill.DepartmentNo = objBill.DepartmentNo
            objOrderBill.DRCode = objBill.DRCode
            objOrderBill.LinerNo = objBill.LinerNo
            objOrderBill.OpNo = objBill.OpNo
            objOrderBill.OrderAgentNo = objBill.OrderAgentNo
            objOrderBill.SalesNo = objBill.SalesNo
            objOrderBill.SubPayModeType = objBill.SubPayModeType
            objOrderBill.TransModeType = objBill.TransModeType

            ' Each section is copied from the source's row, then its own ID is put back and the
            ' section is marked Modify, so it keeps pointing at the current bill's row.
            lTempKey = objCargoName.OrderCargoNameID
            objCargoName.CopyFromDB(objBill.OrderCargoNameID)
            objCargoName.OrderCargoNameID = lTempKey
            objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify

            lTempKey = objCustom.OrderCustomID
            objCustom.CopyFromDB(objBill.OrderCustomID)
            objCustom.OrderCustomID = lTempKey
            objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify

            lTempKey = objCustomer.OrderCustomerID
            objCustomer.CopyFromDB(objBill.OrderCustomerID)
            objCustomer.OrderCustomerID = lTempKey
            objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify

            lTempKey = objShipper.OrderShipperID
            objShipper.CopyFromDB(objBill.OrderShipperID)
            objShipper.OrderShipperID = lTempKey
            objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify

            lTempKey = objPort.OrderPortID
            objPort.CopyFromDB(objBill.OrderPortID)
            objPort.OrderPortID = lTempKey
            objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify

            lTempKey = objDanger.OrderDangerID
            objDanger.CopyFromDB(objBill.OrderDangerID)
            objDanger.OrderDangerID = lTempKey
            objDanger.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify

            lTempKey = objDisVslvoyage.OrderDisVslvoyageID
            objDisVslvoyage.CopyFromDB(objBill.OrderDisVslvoyageID)
            objDisVslvoyage.OrderDisVslvoyageID = lTempKey
            objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify

            ' Quantity, sub quantity, profit, air, sea, stock, house bill and truck sections are
            ' not copied and keep their current values.
            CopyLoadOrderBill = True
        Else
            strErrorMsg = "未找到对应拷贝内容!"
            CopyLoadOrderBill = False
        End If
	End Function
	
	''' <summary>
	''' Runs an exact port search and returns whatever the search leaves in strTemp, which stays an
	''' empty string if nothing is written to it.
	''' </summary>
	Private Function GetPortNameE(ByVal strPortNo As String) As String
		Dim strTemp As String
		Dim strTemp2 As String
		Dim strOther As String
		strTemp = ""
        strTemp2 = ""
        strOther = ""
        G_objService.MT_ExactSearch(SysConst.MaintainTypeConstants.SysMtPort, strPortNo, strOther, strTemp, strTemp2)
		GetPortNameE = strTemp
	End Function
	
	''' <summary>
	''' A chargeable weight under 0.001 counts as unset and is computed from weight and volume;
	''' AirSeaType 1 uses the air rule and any other value the sea rule.
	''' </summary>
	Private Sub CheckFeeWT()
		If objOrderBill.AirSeaType = 1 Then
            ' For example, FeeWeightCount "0" on an air bill is replaced by the air calculation,
            ' while an existing 2.5 is kept unchanged.
            If CDbl(objQuantity.FeeWeightCount) < 0.001 Then
                objQuantity.FeeWeightCount = G_objService.SV_GetAirFeeWeightCount(CDbl(objQuantity.WeightCount), CDbl(objQuantity.VolumnCount))
            End If
		Else
            If CDbl(objQuantity.FeeWeightCount) < 0.001 Then
                objQuantity.FeeWeightCount = G_objService.SV_GetSeaFeeWeightCount(CDbl(objQuantity.WeightCount), CDbl(objQuantity.VolumnCount))
            End If
		End If
	End Sub
	
    ''' <summary>
    ''' Makes a new order bill from lOrderBillID together with copies of all its house bills;
    ''' returns the new OrderBillID, or -1 if the load or save fails.
    ''' </summary>
    Public Function CopyMBLAll(ByVal lOrderBillID As Integer) As Integer

        Dim strPackage As String
        Dim strCargoNameC As String

        If LoadFromDB(lOrderBillID) Then
            ' With the order bill New, SaveToDB inserts a new row; codes, vessel, voyage, close,
            ' finish and lock fields are reset and dates set to 1900-01-01, and the maker,
            ' department and operator come from login parameters 101 and 100.
            objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objOrderBill.MakingDate = Now
            objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
            objOrderBill.OpNo = G_objService.LG_GetParaStr(101)
            objOrderBill.HBillID = -1
            objOrderBill.DRCode = ""
            objOrderBill.OrderBillCode = ""
            objOrderBill.VessleName = ""
            objOrderBill.Voyage = ""
            objOrderBill.MBLCloseFlag = 0
            objOrderBill.MBLClosePersonNo = ""
            objOrderBill.MBLCloseDate = "1900-01-01"
            objOrderBill.OverFlag = 0
            objOrderBill.OverPersonNo = ""
            objOrderBill.OverDate = "1900-01-01"
            objOrderBill.StatusOrderBillType = 0
            objOrderBill.SubOrderBillCode = ""
            objOrderBill.ShippingDate = "1900-01-01"
            objOrderBill.ArriveDate = "1900-01-01"
            objOrderBill.LockFeeFlag = 0
            objOrderBill.LockFeePersonNo = ""
            objOrderBill.LockFeeDate = "1900-01-01"


            objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew

            ' Package and Chinese cargo name are saved before the quantity section is cleared and
            ' then put back, so only those two quantity fields carry over.
            objQuantity.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            strPackage = objQuantity.Package
            strCargoNameC = objQuantity.CargoNameC
            objQuantity.ClearData()
            objQuantity.Package = strPackage
            objQuantity.CargoNameC = strCargoNameC

            objSubQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objSubQty.ClearData()
            objProfit.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objProfit.ClearData()
            objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objAir.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objSea.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objSea.ClearData()
            objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objDanger.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objStock.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objStock.StockCode = ""
            objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew

            Dim objCBPartBill As New SvcCBPartBill
            objCBPartBill.SetService(G_objService)
            ' This local objHBill hides the field of the same name, so the Delete below goes
            ' through this separately serviced instance.
            Dim objHBill As New SvcHBill
            objHBill.SetService(G_objService)

            If SaveToDB() Then
                If objOrderBill.HBillID > 0 Then
                    objHBill.Delete(objOrderBill.HBillID)
                End If

                Dim rsHBL As Recordset
                ' House bills are looked up by the source ID, not the new one, and each is copied
                ' onto the new order bill through CopyHBLAll.
                rsHBL = G_objService.DB_ExecSelectSQL("Select HBillID From SvcHBill Where OrderBillID=" & lOrderBillID.ToString, False)

                While Not rsHBL.EOF
                    objCBPartBill.CopyHBLAll(CInt(rsHBL("HBillID").Value), objOrderBill.OrderBillID)
                    rsHBL.MoveNext()
                End While

                CopyMBLAll = objOrderBill.OrderBillID
                Exit Function
            End If
        End If
        CopyMBLAll = -1
    End Function

    ''' <summary>
    ''' Like CopyMBLAll but keeps more of the source's order bill and quantity data, then also
    ''' copies the source's container rows; returns the new OrderBillID or -1.
    ''' </summary>
    Public Function CopyOBLAllCon(ByVal lOrderBillID As Integer) As Integer
        If LoadFromDB(lOrderBillID) Then
            objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objOrderBill.MakingDate = Now
            objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
            objOrderBill.OpNo = G_objService.LG_GetParaStr(101)
            objOrderBill.HBillID = -1
            objOrderBill.StatusOrderBillType = 0
            objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objQuantity.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objSubQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objProfit.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objProfit.ClearData()
            objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objAir.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objSea.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objSea.ClearData()
            objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objDanger.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objStock.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objStock.StockCode = ""
            objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew


            Dim objCBPartBill As New SvcCBPartBill
            objCBPartBill.SetService(G_objService)
            Dim objHBill As New SvcHBill
            objHBill.SetService(G_objService)
            Dim objConBill As New SvcConBill
            objConBill.SetService(G_objService)

            If SaveToDB() Then
                If objOrderBill.HBillID > 0 Then
                    objHBill.Delete(objOrderBill.HBillID)
                End If

                Dim rsHBL As Recordset
                ' The new bill's code becomes the source code with "-1" appended, with apostrophes
                ' doubled for the SQL literal; for example, source "SH001" gives "SH001-1".
                rsHBL = G_objService.DB_ExecSelectSQL("Select OrderBillCode From SvcOrderBill Where OrderBillID=" & lOrderBillID.ToString, False)

                G_objService.DB_ExecUpdateSQL("Update SvcOrderBill Set OrderBillCode='" & Replace(G_objService.SB_MyTrim(rsHBL("OrderBillCode").Value), "'", "''") & "-1' Where OrderBillID=" & objOrderBill.OrderBillID.ToString, False)

                rsHBL = G_objService.DB_ExecSelectSQL("Select HBillID From SvcHBill Where OrderBillID=" & lOrderBillID.ToString, False)

                While Not rsHBL.EOF
                    ' Unlike CopyMBLAll, the HBillID is passed through SB_MyVal before CInt.
                    objCBPartBill.CopyHBLAll(CInt(G_objService.SB_MyVal(rsHBL("HBillID").Value)), objOrderBill.OrderBillID)
                    rsHBL.MoveNext()
                End While

                Dim rsCon As Recordset
                rsCon = G_objService.DB_ExecSelectSQL("Select * From SvcConBill Where OrderBillID=" & lOrderBillID.ToString, False)
                ' Each container row of the source is copied field by field onto the new
                ' OrderBillID; PackingDate is set only when the column is not null, and HBillID
                ' and TruckBillID are copied as they are.
                While Not rsCon.EOF
                    objConBill.OrderBillID = objOrderBill.OrderBillID
                    objConBill.ContainerTypeNo = G_objService.SB_MyTrim(rsCon("ContainerTypeNo").Value)
                    objConBill.ContainerCode = G_objService.SB_MyTrim(rsCon("ContainerCode").Value)
                    objConBill.SealCode = G_objService.SB_MyTrim(rsCon("SealCode").Value)
                    If Not IsDBNull(rsCon("PackingDate").Value) Then objConBill.PackingDate = CDate(rsCon("PackingDate").Value)
                    objConBill.TruckCode = G_objService.SB_MyTrim(rsCon("TruckCode").Value)
                    objConBill.TotalQty = CInt(G_objService.SB_MyVal(rsCon("TotalQty").Value))
                    objConBill.TotalWt = CDec(G_objService.SB_MyVal(rsCon("TotalWt").Value))
                    objConBill.TotalVol = CDec(G_objService.SB_MyVal(rsCon("TotalVol").Value))
                    objConBill.ConWt = CDec(G_objService.SB_MyVal(rsCon("ConWt").Value))
                    objConBill.ConBillNote = G_objService.SB_MyTrim(rsCon("ConBillNote").Value)
                    objConBill.HBillID = CInt(G_objService.SB_MyVal(rsCon("HBillID").Value))
                    objConBill.VessleCode = G_objService.SB_MyTrim(rsCon("VessleCode").Value)
                    objConBill.CustomCode = G_objService.SB_MyTrim(rsCon("CustomCode").Value)
                    objConBill.FullEmptyFlag = CInt(G_objService.SB_MyVal(rsCon("FullEmptyFlag").Value))
                    objConBill.ConObjNo = G_objService.SB_MyTrim(rsCon("ConObjNo").Value)
                    objConBill.EIRCode = G_objService.SB_MyTrim(rsCon("EIRCode").Value)
                    objConBill.ConTruckType = CInt(G_objService.SB_MyVal(rsCon("ConTruckType").Value))
                    objConBill.TruckBillID = CInt(G_objService.SB_MyVal(rsCon("TruckBillID").Value))
                    objConBill.LoadingAddress = G_objService.SB_MyTrim(rsCon("LoadingAddress").Value)
                    objConBill.ConLinkMan = G_objService.SB_MyTrim(rsCon("ConLinkMan").Value)
                    objConBill.ConTel = G_objService.SB_MyTrim(rsCon("ConTel").Value)
                    objConBill.ConFax = G_objService.SB_MyTrim(rsCon("ConFax").Value)

                    objConBill.SaveToDB(False)
                    ' The container object is cleared after each save so the next row starts
                    ' empty.
                    objConBill.ClearData(False)
                    rsCon.MoveNext()
                End While

                CopyOBLAllCon = objOrderBill.OrderBillID
                Exit Function
            End If
        End If
        CopyOBLAllCon = -1
    End Function

    ''' <summary>
    ''' Copies the order bill and its sections as a new bill, also resetting TruckBillID to -1; the
    ''' result of SaveToDB is not checked, and the function returns -1 in every case.
    ''' </summary>
    Public Function CopyTMSOBLAll(ByVal lOrderBillID As Integer) As Integer
        If LoadFromDB(lOrderBillID) Then
            objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objOrderBill.MakingDate = Now
            objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
            objOrderBill.OpNo = G_objService.LG_GetParaStr(101)

            objOrderBill.HBillID = -1
            objOrderBill.TruckBillID = -1
            objOrderBill.StatusOrderBillType = 0


            objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew

            objQuantity.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objSubQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objProfit.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objProfit.ClearData()
            objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objAir.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objSea.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objSea.ClearData()
            objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objDanger.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objStock.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objStock.StockCode = ""
            objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew

            SaveToDB()
        End If
        CopyTMSOBLAll = -1
    End Function
End Class
