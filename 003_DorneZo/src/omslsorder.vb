' Converts a loaded logistics order (OMSLSOrder) into a house bill (SvcCBPartBill) and keeps the
' order's item totals, PO list and checks in step with its items. Most methods first call the
' inherited LoadFromDB, which fills the order fields that later lines read, so they overwrite
' whatever this instance held before. Each bill-creating method refuses to run when a non-deleted
' SvcHBill row already points at the order, copies order fields onto a new bill, resolves port and
' package names, saves, and reports any failure through strErrorMsg. MakeCusItemToLS adds items
' and then calls MakeLSTotal, and item counts and SvcHBill rows are the guards that DelOMSLSOrder,
' ChkLSOrderItem and ISJOBOK check before edits.
Imports CalvoBex.SysConst
Imports CalvoBex.EnumType
Imports CalvoBex.SysBaseCargo
Imports CalvoBex.SvcFlowNo
Imports LanleTec.FMSMainConst
Imports LanleTec
Public Class OMSLSOrder
    Inherits LanleTec.OMSLSOrder

    ''' <summary>
    ''' Holds the message of the most recent failure; methods set it just before returning False and
    ''' never clear it on success, so callers should read ErrorMessage only after a False result.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Exposes strErrorMsg, while MyBase.ErrorMessage still reaches the inherited message, which
    ''' several methods copy here when a base load, save or delete fails.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' 生成物流订单
    ''' </summary>
    Public Function MakeHBLByLsOrderFMS(lMyLSOrderID As Integer) As Boolean

        ' Builds a bill with AirSeaType and ImExType forced to -1, fixed trade and cut mode codes
        ' and the package name filled in, but no amount and no item rows; returns False on a
        ' failed load, an existing bill or a failed save.
        If LoadFromDB(lMyLSOrderID) = False Then
            strErrorMsg = "物流订单的信息加载出错!"
            Return False
        End If

        ' Only rows with DeleteFlag 0 count, so a bill marked deleted does not block creating a
        ' new one; a Nothing table is treated as no bill.
        Dim strSql As String = "select SvcHBill.HBillID from SvcHBill where SvcHBill.OMSLSOrderID=" & lMyLSOrderID & " And DeleteFlag=0"
        Dim ds As DataTable = G_objService.DB_ExecSelectSQLTable(strSql)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                strErrorMsg = "物流订单已生成相应的JOB单"
                Return False
            End If
        End If

        ' ClearData empties the new object and the emObjAdd status marks it as new for SaveToDB.
        Dim objHbl As New SvcCBPartBill
        objHbl.SetService(G_objService)
        objHbl.ClearData()
        objHbl.ObjStatus = SysObjStatusConstants.emObjAdd
        ''17单号 需要转换为F17单号
        objHbl.Obj_HBill.MasterCode = MakeHBLFlowNo(ImExType, AirSeaType, G_objService)
        ' MasterCode above was built from the order's real ImExType and AirSeaType loaded by
        ' LoadFromDB, while the bill itself stores -1 for both.
        objHbl.Obj_HBill.AirSeaType = -1
        objHbl.Obj_HBill.ImExType = -1
        ' These two flags are replaced later by the order's own isTruck and isCon values, so the
        ' later assignments decide what is saved.
        objHbl.Obj_HBill.isCon = 1
        objHbl.Obj_HBill.isTruck = 1
        objHbl.Obj_Customer.CustomerNo = CustomerNo  '客户代码
        objHbl.Obj_Customer.Contactor = Contactor
        objHbl.Obj_Customer.Tel = Tel
        objHbl.Obj_Customer.Fax = Fax
        objHbl.Obj_Customer.Mail = Mail
        objHbl.Obj_OrderBill.AgentNo = AgentNO
        objHbl.Obj_Customer.Contactor1 = Contactor1
        objHbl.Obj_Customer.Tel1 = Tel1
        objHbl.Obj_Customer.Fax1 = Fax1
        objHbl.Obj_Customer.Mail1 = Mail1
        objHbl.Obj_Customer.Contactor2 = Contactor2
        objHbl.Obj_Customer.Tel2 = Tel2
        objHbl.Obj_Customer.Fax2 = Fax2
        objHbl.Obj_Customer.Mail2 = Mail2

        objHbl.Obj_HBill.LineFlag = LineFlag
        objHbl.Obj_HBill.SuperFlag = SuperFlag
        objHbl.Obj_HBill.SupplyType = SupplyType
        objHbl.Obj_Quantity.CargoType = CargoType
        objHbl.Obj_HBill.ETADate = ETADate
        objHbl.Obj_HBill.ETDDate = ETDDate
        objHbl.Obj_HBill.OPSessionNo = OPSessionNo
        objHbl.Obj_HBill.DeliveryDate = DeliveryDate '预计到货日期
        objHbl.Obj_Port.LoadingPortNo = LodportNo '起运港
        objHbl.Obj_Port.MiddlePortNo = MiddlePortNo '中转港
        objHbl.Obj_Port.DeliveryPortNo = DevportNo '目的港
        objHbl.Obj_HBill.HTradeModeNo = "0110" '贸易方式
        objHbl.Obj_HBill.HCutModeNo = "101" '关封
        objHbl.Obj_CusQty.QuantityCount = QuantityCount  '件数
        objHbl.Obj_CusQty.VolumnCount = VolumnCount  '体积
        ' NewWtCount takes the order's WeightCount while WeightCount takes ReachQuantity; the same
        ' mapping is used in MakeHBLByLsOrder.
        objHbl.Obj_Quantity.NewWtCount = WeightCount
        objHbl.Obj_Quantity.WeightCount = ReachQuantity     '重量
        objHbl.Obj_HBill.HBLSalesNo = SalesNo
        objHbl.Obj_HBill.DepartmentNo = DepartmentNo
        objHbl.Obj_HBill.OPDepNo = OPDepNo
        objHbl.Obj_HBill.OPDep1No = OPDep1No
        objHbl.Obj_HBill.HBLPayType = HBLPayType
        objHbl.Obj_HBill.TradeModeType = TradeModeType
        objHbl.Obj_HBill.HMstPayModeType = HMstPayModeType
        objHbl.Obj_HBill.TepNote = TepNote
        objHbl.Obj_HBill.RadomFile = RadomFile

        objHbl.Obj_Custom.CustomType = CustomType '报关状况

        objHbl.Obj_CusQty.PackageNo = PackageNo
        objHbl.Obj_HBill.LineFlag = LineFlag

        objHbl.Obj_HBill.ArrCargoType = ArrCargoType
        objHbl.Obj_HBill.Insurance = Insurance
        objHbl.Obj_HBill.SmallNum = SmallNum
        objHbl.Obj_HBill.OverType = OverType '超长
        objHbl.Obj_Shipper.ActShipperNo = ActShipperNo '发货方

        objHbl.Obj_OrderBill.AgentNo = AgentNO
        objHbl.Obj_HBill.DepartmentNo = DepartmentNo '业务部门
        objHbl.Obj_HBill.OPDepNo = OPDepNo '操作部门

        objHbl.Obj_HBill.CustomsNote = CustomsNote
        objHbl.Obj_HBill.TrkNote = TrkNote
        ' The slash is always inserted, so two empty notes give "/" and a booking note "A" with an
        ' empty WMS note gives "A/".
        objHbl.Obj_HBill.BookingNote = BookingNote & "/" & WMSNote '入仓通知 带wms入库通知
        objHbl.Obj_Custom.CustomRequire = CustomsNote '报关要求
        objHbl.Obj_HBill.HBLNote = OPNote '操作要求  带入物流操作要求

        objHbl.Obj_HBill.CusPerNo = LSOPNo '客户业务员

        ' Convert.ToInt32 rounds a fractional count to the nearest integer, with halves going to
        ' the even neighbour, so 2.5 becomes 2 and 3.5 becomes 4.
        objHbl.Obj_Quantity.QuantityCount = Convert.ToInt32(QtyCount)        '总件数       '子母件
        objHbl.Obj_Quantity.VolumnCount = VolCount    ''总体积
        objHbl.Obj_Quantity.PackageNo = PackageNo
        ' With the default lType of 0 this reads PackageNameC; an unknown package code yields an
        ' empty name.
        objHbl.Obj_Quantity.Package = GetPackageName(PackageNo)

        objHbl.Obj_HBill.HOPNo = HOPNo
        objHbl.Obj_Shipper.AsignType = AsignType
        objHbl.Obj_HBill.ContractNo = POSONo 'PO
        objHbl.Obj_HBill.HBLObjIdx = chkObjTypeIdx '海铁
        objHbl.Obj_HBill.RadomFileFlag = RadomFileFlag '主机随机文件

        ' The current user's ID is read here as maker and again below as the person who placed the
        ' order.
        objHbl.Obj_HBill.MakingPersonNo = G_objService.LG_GetParaStr(ParaStr.emGetUserIDNo)
        objHbl.Obj_HBill.MakingDate = Now
        objHbl.Obj_HBill.isTruck = isTruck
        objHbl.Obj_HBill.isAbroadTruck = isAbroadTruck
        objHbl.Obj_HBill.isStock = isStock
        objHbl.Obj_HBill.isCustom = isCustom
        objHbl.Obj_HBill.isDanger = isDanger

        objHbl.Obj_HBill.isCon = isCon

        objHbl.Obj_Customer.CustomerCode = CustomerCode   '	客户编号

        objHbl.Obj_Shipper.ConsigneeNo = ConsigneeNo 'OMS Code
        objHbl.Obj_Shipper.ActConsigneeNo = ShipperAddress

        objHbl.Obj_Shipper.Consignee = Consignee 'OMS 名
        objHbl.Obj_Shipper.ActShipperAddress = ActShipperAddress
        objHbl.Obj_Shipper.ShipperNo = ShipperNo
        objHbl.Obj_Shipper.ActShipperNo = ActShipperNo
        objHbl.Obj_Shipper.Shipper = ConsigneeAddress
        objHbl.Obj_Shipper.ActConsigneeAddress = ActConsigneeAddress
        objHbl.Obj_Shipper.NotifierNo = Notifier
        objHbl.Obj_Shipper.ActNotifierNo = ActNotifierNo
        objHbl.Obj_Shipper.Notifier = NotifierAddress
        objHbl.Obj_Shipper.ActNotifierAddress = ActNotifierAddress


        objHbl.Obj_HBill.OrderFlag = 1
        objHbl.Obj_HBill.OrderPerNo = G_objService.LG_GetParaStr(ParaStr.emGetUserIDNo)            '下令人
        objHbl.Obj_HBill.OrderDate = Now '下令时间
        objHbl.Obj_HBill.ShiprevotionNo = ShiprevotionNo


        ' Each lookup writes a name only when the port code is found in mtport, so an unknown or
        ' empty code leaves that name as ClearData left it.
        Dim LoadPort As String = ""
        If PortName(LodportNo, LoadPort) = True Then
            objHbl.Obj_Port.LoadingPortName = LoadPort
        End If
        Dim MiddlePort As String = ""
        If PortName(MiddlePortNo, MiddlePort) = True Then
            objHbl.Obj_Port.MiddlePortName = MiddlePort
        End If
        Dim DevPort As String = ""
        If PortName(DevportNo, DevPort) = True Then
            objHbl.Obj_Port.DeliveryPortName = DevPort
        End If

        objHbl.Obj_HBill.HTransModeType = OMSTransModeType
        ' This link back to the order is what the duplicate check above and ChkJOBVisiable,
        ' DelOMSLSOrder and ISJOBOK query on.
        objHbl.Obj_HBill.OMSLSOrderID = lMyLSOrderID

        ' The bill's own error message is passed through so the caller sees why the save failed.
        If objHbl.SaveToDB() = False Then
            strErrorMsg = objHbl.ErrorMessage
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' 生成物流订单
    ''' </summary>
    Public Function MakeHBLByLsOrder(lMyLSOrderID As Integer, Optional ByRef lHbillid As Integer = 0) As Boolean

        ' Same load and duplicate guard as MakeHBLByLsOrderFMS, but this version keeps the order's
        ' AirSeaType and ImExType, returns the new bill ID through lHbillid, copies each order
        ' item into a WMSInPreItem and, when AirSeaType and ImExType are both 1, writes
        ' pre-quantities and a fee weight onto the bill.
        If LoadFromDB(lMyLSOrderID) = False Then
            strErrorMsg = "物流订单的信息加载出错!"
            Return False
        End If

        Dim strSql As String = "select SvcHBill.HBillID from SvcHBill where SvcHBill.OMSLSOrderID=" & lMyLSOrderID & " And DeleteFlag=0"
        Dim ds As DataTable = G_objService.DB_ExecSelectSQLTable(strSql)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                strErrorMsg = "物流订单已生成相应的JOB单"
                Return False
            End If
        End If

        Dim objHbl As New SvcCBPartBill
        objHbl.SetService(G_objService)
        objHbl.ClearData()
        objHbl.ObjStatus = SysObjStatusConstants.emObjAdd
        ''17单号 需要转换为F17单号
        objHbl.Obj_HBill.MasterCode = MakeHBLFlowNo(ImExType, AirSeaType, G_objService)
        objHbl.Obj_HBill.AirSeaType = AirSeaType
        objHbl.Obj_HBill.ImExType = ImExType
        objHbl.Obj_Customer.CustomerNo = CustomerNo  '客户代码
        ' The customer code also fills the trade and owner company fields, which the FMS variant
        ' leaves unset.
        objHbl.Obj_HBill.HTradeCorpNo = CustomerNo
        objHbl.Obj_HBill.HOwnCorpNo = CustomerNo
        objHbl.Obj_Customer.Contactor = Contactor
        objHbl.Obj_Customer.Tel = Tel
        objHbl.Obj_Customer.Fax = Fax
        objHbl.Obj_Customer.Mail = Mail
        objHbl.Obj_OrderBill.AgentNo = AgentNO
        objHbl.Obj_Customer.Contactor1 = Contactor1
        objHbl.Obj_Customer.Tel1 = Tel1
        objHbl.Obj_Customer.Fax1 = Fax1
        objHbl.Obj_Customer.Mail1 = Mail1
        objHbl.Obj_Customer.Contactor2 = Contactor2
        objHbl.Obj_Customer.Tel2 = Tel2
        objHbl.Obj_Customer.Fax2 = Fax2
        objHbl.Obj_Customer.Mail2 = Mail2

        objHbl.Obj_HBill.LineFlag = LineFlag
        objHbl.Obj_HBill.SuperFlag = SuperFlag
        objHbl.Obj_HBill.SupplyType = SupplyType
        objHbl.Obj_Quantity.CargoType = CargoType
        objHbl.Obj_HBill.ETADate = ETADate
        objHbl.Obj_HBill.ETDDate = ETDDate
        objHbl.Obj_HBill.OPSessionNo = OPSessionNo
        objHbl.Obj_HBill.TransType = TransType '以物流订单为准
        objHbl.Obj_HBill.DeliveryDate = DeliveryDate '预计到货日期
        objHbl.Obj_Port.LoadingPortNo = LodportNo '起运港
        objHbl.Obj_Port.MiddlePortNo = MiddlePortNo '中转港
        objHbl.Obj_Port.DeliveryPortNo = DevportNo '目的港
        objHbl.Obj_CusQty.QuantityCount = QuantityCount  '件数
        objHbl.Obj_Quantity.NewWtCount = WeightCount
        objHbl.Obj_Quantity.WeightCount = ReachQuantity     '重量
        objHbl.Obj_CusQty.VolumnCount = VolumnCount  '体积
        ' Currency is fixed to 1 for the quantity record regardless of the items' own currencies.
        objHbl.Obj_Quantity.CurrencyType = 1
        Dim dt As ADODB.Recordset
        ' SUM over no rows gives NULL and isnull turns it into 0, so an order without items still
        ' returns one row with Amount 0.
        Dim strImpString1 As String = "select isnull(sum(Amount),0) as Amount from OMSLSOrderItem where OMSLSOrderID=" & lMyLSOrderID
        dt = G_objService.DB_ExecSelectSQL(strImpString1)
        If Not dt.EOF Then
            objHbl.Obj_Quantity.AmountOf = G_objService.SB_MyVal(dt.Fields("Amount").Value)
        Else
            objHbl.Obj_Quantity.AmountOf = 0
        End If
        objHbl.Obj_HBill.HBLSalesNo = SalesNo
        objHbl.Obj_HBill.DepartmentNo = DepartmentNo
        objHbl.Obj_HBill.OPDepNo = OPDepNo
        objHbl.Obj_HBill.OPDep1No = OPDep1No
        objHbl.Obj_HBill.HBLPayType = HBLPayType
        objHbl.Obj_HBill.TradeModeType = TradeModeType
        objHbl.Obj_HBill.HMstPayModeType = HMstPayModeType
        objHbl.Obj_HBill.TepNote = TepNote
        objHbl.Obj_HBill.RadomFile = RadomFile

        objHbl.Obj_Custom.CustomType = CustomType '报关状况

        ' Here PackageNo goes onto the bill record and no package name is looked up, unlike the
        ' FMS variant, which fills the quantity record.
        objHbl.Obj_HBill.PackageNo = PackageNo
        objHbl.Obj_HBill.LineFlag = LineFlag

        objHbl.Obj_HBill.ArrCargoType = ArrCargoType
        objHbl.Obj_HBill.Insurance = Insurance
        objHbl.Obj_HBill.SmallNum = SmallNum
        objHbl.Obj_HBill.OverType = OverType '超长
        objHbl.Obj_Shipper.ActShipperNo = ActShipperNo '发货方

        objHbl.Obj_OrderBill.AgentNo = AgentNO
        objHbl.Obj_HBill.DepartmentNo = DepartmentNo '业务部门
        objHbl.Obj_HBill.OPDepNo = OPDepNo '操作部门

        objHbl.Obj_HBill.CustomsNote = CustomsNote
        objHbl.Obj_HBill.TrkNote = TrkNote
        objHbl.Obj_HBill.BookingNote = BookingNote & "/" & WMSNote '入仓通知 带wms入库通知
        objHbl.Obj_Custom.CustomRequire = CustomsNote '报关要求
        objHbl.Obj_HBill.HBLNote = OPNote '操作要求  带入物流操作要求

        objHbl.Obj_HBill.CusPerNo = LSOPNo '客户业务员

        objHbl.Obj_Quantity.QuantityCount = Convert.ToInt32(QtyCount)        '总件数       '子母件
        objHbl.Obj_Quantity.VolumnCount = VolCount    ''总体积

        objHbl.Obj_HBill.HOPNo = HOPNo
        objHbl.Obj_Shipper.AsignType = AsignType
        objHbl.Obj_HBill.ContractNo = POSONo 'PO
        objHbl.Obj_HBill.HBLObjIdx = chkObjTypeIdx '海铁
        objHbl.Obj_HBill.RadomFileFlag = RadomFileFlag '主机随机文件

        objHbl.Obj_HBill.MakingPersonNo = G_objService.LG_GetParaStr(ParaStr.emGetUserIDNo)
        objHbl.Obj_HBill.MakingDate = Now
        objHbl.Obj_HBill.isTruck = isTruck
        objHbl.Obj_HBill.isAbroadTruck = isAbroadTruck
        objHbl.Obj_HBill.isStock = isStock
        objHbl.Obj_HBill.isCustom = isCustom
        objHbl.Obj_HBill.isDanger = isDanger

        objHbl.Obj_HBill.isCon = isCon

        objHbl.Obj_Customer.CustomerCode = CustomerCode   '	客户编号

        objHbl.Obj_Shipper.ConsigneeNo = ConsigneeNo 'OMS Code
        objHbl.Obj_Shipper.ActConsigneeNo = ShipperAddress

        objHbl.Obj_Shipper.Consignee = Consignee 'OMS 名
        objHbl.Obj_Shipper.ActShipperAddress = ActShipperAddress
        objHbl.Obj_Shipper.ShipperNo = ShipperNo
        objHbl.Obj_Shipper.ActShipperNo = ActShipperNo
        objHbl.Obj_Shipper.Shipper = ConsigneeAddress
        objHbl.Obj_Shipper.ActConsigneeAddress = ActConsigneeAddress
        objHbl.Obj_Shipper.NotifierNo = Notifier
        objHbl.Obj_Shipper.ActNotifierNo = ActNotifierNo
        objHbl.Obj_Shipper.Notifier = NotifierAddress
        objHbl.Obj_Shipper.ActNotifierAddress = ActNotifierAddress


        objHbl.Obj_HBill.OrderFlag = 1
        objHbl.Obj_HBill.OrderPerNo = G_objService.LG_GetParaStr(ParaStr.emGetUserIDNo)            '下令人
        objHbl.Obj_HBill.OrderDate = Now '下令时间
        objHbl.Obj_HBill.ShiprevotionNo = ShiprevotionNo


        Dim LoadPort As String = ""
        If PortName(LodportNo, LoadPort) = True Then
            objHbl.Obj_Port.LoadingPortName = LoadPort
        End If
        Dim MiddlePort As String = ""
        If PortName(MiddlePortNo, MiddlePort) = True Then
            objHbl.Obj_Port.MiddlePortName = MiddlePort
        End If
        Dim DevPort As String = ""
        If PortName(DevportNo, DevPort) = True Then
            objHbl.Obj_Port.DeliveryPortName = DevPort
        End If

        objHbl.Obj_HBill.HTransModeType = OMSTransModeType
        objHbl.Obj_HBill.OMSLSOrderID = lMyLSOrderID


        If objHbl.SaveToDB() = False Then
            strErrorMsg = objHbl.ErrorMessage
            Return False
        End If
        ' The ID is read only after a successful save; if a later step fails, lHbillid already
        ' holds the saved bill's ID even though False is returned.
        lHbillid = objHbl.Obj_HBill.HBillID
        '生成物料明细 OMSLSOrderItem
        Dim strLSItem As String = "select OMSLSOrderItemID from OMSLSOrderItem where OMSLSOrderID=" & objHbl.Obj_HBill.OMSLSOrderID
        Dim rdo2 As ADODB.Recordset
        rdo2 = G_objService.DB_ExecSelectSQL(strLSItem)
        Dim i As Integer
        If Not rdo2.EOF Then
            i = 0
            ' One item object and one pre-receipt object are reused for all rows; ClearData(False)
            ' at the top of each pass keeps values from one row leaking into the next.
            Dim objLSItem As New OMSLSOrderItem
            Dim objInPreItem As New WMSInPreItem
            objLSItem.SetService(G_objService)
            objInPreItem.SetService(G_objService)

            For i = 0 To rdo2.RecordCount - 1
                objLSItem.ClearData(False)
                ' An item that fails to load is skipped without error, and the cursor still
                ' advances at the bottom of the loop.
                If objLSItem.LoadFromDB(G_objService.SB_MyVal(rdo2.Fields("OMSLSOrderItemID").Value)) = True Then
                    objInPreItem.ClearData(False)
                    objInPreItem.ItemCode = objLSItem.ItemNo
                    objInPreItem.InPreItemCargoNo = objLSItem.MatnrNo
                    objInPreItem.InPreItemCodeNo = objLSItem.CargoNo
                    ' The ordered count is taken from the item's net weight field, and UNMark and
                    ' UNo feed the style and mark fields.
                    objInPreItem.OrderCount = objLSItem.OrderNetWT
                    objInPreItem.UnitType = objLSItem.UnitType
                    objInPreItem.InPreItemTolVol = objLSItem.OrderVol
                    objInPreItem.InPreItemPri = objLSItem.UnitPrice
                    objInPreItem.InPreItemAmount = objLSItem.Amount
                    objInPreItem.CurrencyType = objLSItem.CurrencyType

                    objInPreItem.OrgCountryNo = objLSItem.OrgCountryNo
                    objInPreItem.DestCountryNo = objLSItem.DestCountryNo
                    objInPreItem.Destination = objLSItem.Destination
                    objInPreItem.DutyMode = objLSItem.DutyModeNo
                    objInPreItem.InPreItemStyleNo = objLSItem.UNMark
                    objInPreItem.HSCode = objLSItem.HSCODE
                    objInPreItem.CargoNameC = objLSItem.CargoName
                    objInPreItem.CargoNameE = objLSItem.CargoNameE
                    objInPreItem.OrderMark = objLSItem.UNo
                    objInPreItem.InPreItemNote = objLSItem.GRemarks
                    ' OrderBillID is read from the bill after SaveToDB, tying each pre-receipt row
                    ' to the bill that was just saved.
                    objInPreItem.OrderBillID = objHbl.Obj_HBill.OrderBillID
                    ' A failed item save stops the loop and returns False, leaving the bill and
                    ' any earlier pre-receipt rows saved.
                    If objInPreItem.SaveToDB() = False Then
                        strErrorMsg = "预收货明细保存失败"
                        Return False
                    End If

                End If
                rdo2.MoveNext()
            Next
        End If
        ' The fee weight is the larger of actual weight and volume weight, with volume weight
        ' being VolCount divided by 0.006.
        If objHbl.Obj_HBill.HBillID > 0 Then
            If AirSeaType = 1 Then
                Dim OrderCount As Integer = Convert.ToInt32(QtyCount)
                Dim mypreWt As Decimal = WeightCount
                Dim myTmpPVOL As Decimal = VolCount
                Dim preFeeWeightCount As Decimal = 0
                Dim myPrePVOL As Decimal = 0
                ' With weight and volume both 0 the volume weight is 0, not above 0, so the else
                ' branch below also ends with a fee weight of 0.
                If mypreWt = 0 And myTmpPVOL = 0 Then
                    preFeeWeightCount = 0
                End If
                myPrePVOL = myTmpPVOL / 0.006
                ' Rounding example: VolCount 0.5 gives 83.33, whose fraction is between 0.05 and
                ' 0.5, so 83.5; VolCount 0.1 gives 16.67, rounded up to 17; VolCount 1.5 gives
                ' exactly 250, kept as is. With WeightCount 100 and VolCount 0.5, the weight 100
                ' wins.
                If myPrePVOL > mypreWt Then
                    ' The 0.00001 added to the fraction lets values a hair below 0.05 or 0.5 from
                    ' division error reach the next step.
                    If (myPrePVOL - Math.Floor(myPrePVOL)) + 0.00001 >= 0.05 Then
                        If (myPrePVOL - Math.Floor(myPrePVOL)) + 0.00001 >= 0.5 Then
                            preFeeWeightCount = Math.Floor(myPrePVOL) + 1
                        Else
                            preFeeWeightCount = Math.Floor(myPrePVOL) + 0.5
                        End If
                    Else
                        preFeeWeightCount = myPrePVOL
                    End If
                Else
                    preFeeWeightCount = mypreWt
                End If
                ' The update runs only when ImExType is 1, and its WHERE clause repeats that
                ' condition on the stored row.
                If ImExType = 1 Then
                    Dim SqlExport As String = " Update svchbill set PreQty =" & QtyCount & ",PreWT=" & WeightCount & ",PreVol=" & VolCount & ",preFeeWeightCount=" & preFeeWeightCount & ", PreFlag =1  Where Imextype=1 And  HBillID=" & objHbl.Obj_HBill.HBillID
                    If G_objService.DB_ExecUpdateSQL(SqlExport) = False Then
                        strErrorMsg = "件重体保存失败"
                        Return False
                    Else
                        ' A log entry is written on the bill only after the update succeeds.
                        SvcHBill.HBillLog(G_objService, objHbl.Obj_HBill.HBillID, "分单件重体从物流预定单带值！")
                    End If
                End If
            End If
        End If

        Return True
    End Function

    ''客户自营转物流明细
    Function MakeCusItemToLS(ByVal strMyKeyIDs As String, ByVal lMyLSOrderID As Integer) As Boolean
        ' A blank or whitespace-only ID list and a non-positive order ID are rejected before any
        ' database work.
        If strMyKeyIDs.Trim().Length = 0 Then
            strErrorMsg = "无效的明细ID"
            Return False
        End If
        If lMyLSOrderID <= 0 Then
            strErrorMsg = "无效的物流订单ID"
            Return False
        End If
        Dim blnAllSaved As Boolean = True
        ' Empty entries are dropped by the split, so "5,,7," processes IDs 5 and 7; each ID gets
        ' fresh objects, and an ID whose customer item fails to load is skipped without marking a
        ' failure.
        strMyKeyIDs.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).ToList().ForEach(Sub(x)
                                                    Dim obj As New OMSCusOrderItem
                                                    Dim objLS As New OMSLSOrderItem
                                                    obj.SetService(G_objService)
                                                    objLS.SetService(G_objService)
                                                    If obj.LoadFromDB(G_objService.SB_MyVal(x)) = True Then
                                                        objLS.ClearData(False)
                                                        objLS.ObjStatus = SysObjStatusConstants.emObjAdd
                                                        objLS.OMSLSOrderID = lMyLSOrderID
                                                        objLS.OMSOrderItemID = obj.OMSOrderItemID
                                                        objLS.Amount = obj.Amount
                                                        objLS.Batch = obj.Batch
                                                        objLS.CargoName = obj.CargoName
                                                        objLS.CargoNameE = obj.CargoNameE
                                                        objLS.CargoNo = obj.CargoNo
                                                        objLS.CurrencyType = obj.CurrencyType
                                                        objLS.DNSNNo = obj.DNSNNo
                                                        objLS.ExpiryDate = obj.ExpiryDate
                                                        objLS.GRemarks = obj.GRemarks
                                                        objLS.HSCODE = obj.HSCODE
                                                        objLS.MakingDate = Now
                                                        objLS.MakingPersonNo = G_objService.LG_GetParaStr(ParaStr.emGetUserIDNo)
                                                        objLS.MatnrNo = obj.MatnrNo
                                                        objLS.NoTransQty = obj.NoTransQty
                                                        objLS.OrderNetWT = obj.OrderNetWT
                                                        ' OrderQty starts from the customer item's
                                                        ' not-yet-transferred quantity rather than its
                                                        ' original order quantity.
                                                        objLS.OrderQty = obj.NoTransQty
                                                        objLS.OrderVol = obj.OrderVol
                                                        objLS.OrgCountryNo = obj.OrgCountryNo
                                                        objLS.OrderWT = obj.OrderWT
                                                        objLS.OutQty = obj.OutQty
                                                        objLS.OutVol = obj.OutVol
                                                        objLS.PerTotalAmount = obj.PerTotalAmount
                                                        objLS.PerUnitPrice = obj.PerUnitPrice
                                                        objLS.POSONo = obj.POSONo
                                                        objLS.ProductionDate = obj.ProductionDate
                                                        objLS.RalQty = obj.RalQty
                                                        objLS.RalUnitPrice = obj.RalUnitPrice
                                                        objLS.ShippedQty = obj.ShippedQty
                                                        objLS.UnitPrice = obj.UnitPrice
                                                        objLS.UnitType = obj.UnitType
                                                        objLS.UNMark = obj.UNMark
                                                        objLS.UNo = obj.UNo
                                                        objLS.PackageNo = obj.PackageNo
                                                        objLS.classNo = obj.classNo
                                                        ' ChkShippedQty runs only for a row that saved and
                                                        ' uses the ID assigned by that save; a failed save
                                                        ' only records the failure and the remaining IDs are
                                                        ' still processed.
                                                        If objLS.SaveToDB() = True Then
                                                            objLS.ChkShippedQty(objLS.OMSLSOrderItemID)
                                                        Else
                                                            blnAllSaved = False
                                                        End If
                                                    End If
                                                End Sub)
        ' Totals are recalculated even when some rows failed, so they match the rows actually
        ' saved; a totals failure is reported in place of the item failure message.
        If MakeLSTotal(lMyLSOrderID) = False Then
            Return False
        End If
        If blnAllSaved = False Then
            strErrorMsg = "物流明细保存失败"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sums item quantity, net weight and volume, with NULLs counted as 0, then reloads the order
    ''' and saves the sums as QtyCount, WeightCount and VolCount.
    ''' </summary>
    Function MakeLSTotal(lMyLSOrderID As Integer) As Boolean
        Dim strSql As String = "select SUM(isnull(OrderQty,0)) as Qty,SUM(isnull(OrderNetWT,0)) as Wt,SUM(isnull(OrderVol,0)) as Vol " & _
                                " from OMSLSOrderItem where OMSLSOrderItem.OMSLSOrderID =" & lMyLSOrderID
        Dim mydt As DataTable = G_objService.DB_ExecSelectSQLTable(strSql)
        Dim mycounts As Integer = 0
        Dim myweight As Decimal = 0
        Dim myvlo As Decimal = 0
        If Not mydt Is Nothing Then
            If mydt.Rows.Count > 0 Then
                mycounts = G_objService.SB_MyVal(mydt.Rows(0)("Qty"))
                myweight = G_objService.SB_MyVal(mydt.Rows(0)("Wt"))
                myvlo = G_objService.SB_MyVal(mydt.Rows(0)("Vol"))
            End If
        End If
        ' Loading comes after the query and before the assignments, because LoadFromDB would
        ' replace any totals set before it.
        If LoadFromDB(lMyLSOrderID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        ' When AirSeaType is 1 the stored totals are left untouched and True is returned without
        ' saving.
        If AirSeaType = 1 Then
            G_objService.Sys_WriteDebug("MakeLSTotal", "空运不更新件毛体预")
            Return True
        End If
        QtyCount = mycounts
        WeightCount = myweight
        VolCount = myvlo
        If SaveToDB() = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False when a bill not flagged DeleteFlag 1 references the order, and True otherwise,
    ''' including when the query returns Nothing.
    ''' </summary>
    Function ChkJOBVisiable(lKey As Integer) As Boolean
        Dim strSql As String = "select OMSLSOrderID  from SvcHBill where OMSLSOrderID=" & lKey & " And DeleteFlag<>1 "
        Dim dt As DataTable = G_objService.DB_ExecSelectSQLTable(strSql)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' The checks run in order: any item row blocks deletion, then any bill not flagged DeleteFlag
    ''' 1, and only then is the base Delete called.
    ''' </summary>
    Function DelOMSLSOrder(lKEY As Integer) As Boolean
        Dim strSql As String = "select OMSLSOrderID from OMSLSOrderItem where OMSLSOrderID =" & lKEY
        Dim ds As DataTable = G_objService.DB_ExecSelectSQLTable(strSql)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                strErrorMsg = "请先删除该单下的物料明细！"
                Return False
            End If
        End If
        strSql = "select OMSLSOrderID  from SvcHBill where OMSLSOrderID=" & lKEY & " And DeleteFlag<>1 "
        ds = G_objService.DB_ExecSelectSQLTable(strSql)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                strErrorMsg = "请先删除该单下的JOB单！"
                Return False
            End If
        End If
        If Delete(lKEY) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Loads the order first, then blocks mixing item sources: with lType 0 it refuses when any
    ''' item came from a customer order item (ID above 0), otherwise it refuses when any item has ID
    ''' -1.
    ''' </summary>
    Function ChkLSOrderItem(lKey As Integer, lType As Integer) As Boolean
        If LoadFromDB(lKey) = False Then
            strErrorMsg = "物料明细信息加载出错!"
            Return False
        End If
        ' A NULL OMSOrderItemID becomes 0, which matches neither check, so such rows never block;
        ' an order without items returns True.
        Dim strSql As String = "select isnull(OMSOrderItemID,0) as ItemID  from OMSLSOrderItem where OMSLSOrderID =" & lKey
        Dim ds As DataTable = G_objService.DB_ExecSelectSQLTable(strSql)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                If lType = 0 Then
                    If ds.AsEnumerable().Where(Function(r) r("ItemID") > 0).Count > 0 Then
                        strErrorMsg = "PO已添加，不允许混装!"
                        Return False
                    End If
                Else
                    If ds.AsEnumerable().Where(Function(r) r("ItemID") = -1).Count > 0 Then
                        strErrorMsg = "已新增，不允许混装!"
                        Return False
                    End If
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Doubling single quotes keeps a code containing an apostrophe inside the SQL literal; lType 0
    ''' returns the PackageNameC column, any other value PackageNameE, and a missing code returns an
    ''' empty string.
    ''' </summary>
    Private Function GetPackageName(ByVal strNo As String, Optional ByVal lType As Integer = 0) As String
        Dim strName As String = ""
        Dim strSQL As String = "Select PackageNameC ,PackageNameE  From MTPackage Where PackageNo='" & Replace(strNo, "'", "''") & "'"
        Dim rdoCurr As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If Not rdoCurr Is Nothing Then
            If rdoCurr.Rows.Count > 0 Then
                If lType = 0 Then
                    strName = G_objService.SB_MyTrim(rdoCurr.Rows(0)("PackageNameC"))
                Else
                    strName = G_objService.SB_MyTrim(rdoCurr.Rows(0)("PackageNameE"))
                End If
            End If
        End If
        Return strName
    End Function

    ''' <summary>
    ''' Collects the distinct PO numbers of the order's items, with NULL treated as an empty value,
    ''' joins them with "/" and saves the result as the order's POSONo.
    ''' </summary>
    Function UpdatePO(lMyLSOrderID As Integer) As Boolean
        Dim strSql As String = "select isnull(POSONo,'') from OMSLSOrderItem where OMSLSOrderItem.OMSLSOrderID =" & lMyLSOrderID _
                                & " group by isnull(POSONo,'') "
        Dim mydt As DataTable = G_objService.DB_ExecSelectSQLTable(strSql)
        Dim mystr As String = ""
        Dim i As Integer = 0
        If Not mydt Is Nothing Then
            If mydt.Rows.Count > 0 Then
                ' For grouped values "PO1" and "PO2" the result is "PO1/PO2" or "PO2/PO1", since
                ' the query sets no order; an empty value among them adds an empty segment beside
                ' a slash.
                For i = 0 To mydt.Rows.Count - 1
                    If i = 0 Then
                        mystr = mystr & mydt.Rows(i).Item(0).ToString
                    Else
                        mystr = mystr & "/" & mydt.Rows(i).Item(0).ToString
                    End If
                Next
            Else
                mystr = ""
            End If
        Else
            mystr = ""
        End If
        ' The order is loaded after the query so that the new POSONo is applied to freshly read
        ' data; with no items the saved POSONo is an empty string.
        If LoadFromDB(lMyLSOrderID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        POSONo = mystr
        If SaveToDB() = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False with a message when a bill with DeleteFlag 0 is joined to the order, meaning
    ''' items may no longer be added.
    ''' </summary>
    Function ISJOBOK(ByVal lMyLSOrderID As Integer) As Boolean
        Dim strSql As String = "select HBillID,OMSLSOrder.OMSLSOrderID ,SvcHBill.OverFlag from OMSLSOrder,SvcHBill WHERE	SvcHBill.OMSLSOrderID=OMSLSOrder.OMSLSOrderID And SvcHBill.DeleteFlag=0 and OMSLSOrder.OMSLSOrderID =" & lMyLSOrderID
        Dim mydt As DataTable = G_objService.DB_ExecSelectSQLTable(strSql)
        If Not mydt Is Nothing Then
            If mydt.Rows.Count > 0 Then
                strErrorMsg = "已生成JOB单，不能对物料进行添加"
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets lMyNameC to the port's PortNameC and returns True when the code exists; otherwise
    ''' returns False and leaves lMyNameC as the caller passed it.
    ''' </summary>
    Function PortName(ByVal lMyGD As String, ByRef lMyNameC As String) As Boolean
        Dim strSql As String = "select PortNameC from mtport where mtport.PortNO = '" & Replace(lMyGD, "'", "''") & "' "
        Dim mydt As DataTable = G_objService.DB_ExecSelectSQLTable(strSql)
        If Not mydt Is Nothing Then
            If mydt.Rows.Count > 0 Then
                lMyNameC = mydt.Rows(0).Item("PortNameC").ToString
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns False and fills boxNote with AllContainerChar from the first row when a non-deleted
    ''' bill of the order is joined to a sea order, and returns True with boxNote untouched when
    ''' there is none.
    ''' </summary>
    Function Getbox(ByVal lmyOMSLSID As Integer, ByRef boxNote As String) As Boolean
        Dim strsql As String
        strsql = " select * from svcordersea, svchbill where svcordersea.orderseaID =svchbill.orderseaID  and DeleteFlag<>1 and svchbill.omslsorderID=" & lmyOMSLSID
        Dim mydt As DataTable = G_objService.DB_ExecSelectSQLTable(strsql)
        If Not mydt Is Nothing Then
            If mydt.Rows.Count > 0 Then
                boxNote = mydt.Rows(0).Item("AllContainerChar").ToString()
                Return False
            End If
        End If
        Return True
    End Function

End Class
