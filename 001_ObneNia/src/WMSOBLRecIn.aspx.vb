Imports CalvoBex
Imports AWSvcMain

Partial Public Class WMSOBLRecIn
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Shared by all the methods below: DoSave loads or clears it and then saves it, SaveToObj
    ''' copies the page controls into its sub-objects, ShowFrObj copies them back out, and PrvCheck
    ''' reads its order status.
    ''' </summary>
    Public oOBL As SvcCBWholeBill = New SvcCBWholeBill
    Public lOrderBillID As Int32
    ''' <summary>
    ''' DoSave compares this key with zero to choose the path: above zero means load and update the
    ''' stored order, otherwise a new order is built.
    ''' </summary>
    Public lMainKey As String
    Public strDepartmentNo As String
    Public lOpType As Int32
    Public lOrderType As Int32

    ''' <summary>
    ''' Subscribes Page_Load to the page's Load event when the page object is created.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the order to the service and takes MainKey from the request; the first request shows the
    ''' stored order or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOBL.SetService(G_objService)
        lMainKey = CStr(G_objService.SB_MyVal(Request("MainKey")))
        If Not IsPostBack Then
            If CDbl(lMainKey) > 0 Then
                If oOBL.LoadFromDB(CInt(lMainKey)) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oOBL.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    ''' <summary>
    ''' DoSave's Boolean result is not used here; failures show up only through m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean
        ' Runs before anything is loaded or saved. For example, a stock-in date of the 10th with a
        ' cut-off of the 8th sets the error and returns, so nothing is saved. Equal dates pass.
        If dtStockDate.Value > dtStockCutDate.Value Then
            m_strErrorMsg = "进仓日期不可大于截仓日期"
            Return False
        End If

        If lMainKey > 0 Then
            ' The stored order is loaded first so that fields the page does not edit keep their
            ' database values, and SaveToObj then writes the page values over it.
            If oOBL.LoadFromDB(lMainKey) = True Then
                SaveToObj()
                If oOBL.SaveToDB() = True Then
                    ' After a successful save, the page is set up again with the stored
                    ' OrderBillID as its key.
                    PageAfterSaveInit(CStr(oOBL.Obj_OrderBill.OrderBillID), "", 0)
                Else
                    m_strErrorMsg = "Save Data But Load Error!" & oOBL.ErrorMessage & "Key=" & CStr(lMainKey)
                End If
            Else
                ' A failed load never reaches SaveToObj or SaveToDB, so the page values are not
                ' written.
                m_strErrorMsg = "Save Data But Load Error!" & oOBL.ErrorMessage & "Key=" & lMainKey
            End If
        Else
            ' The new-order path starts from cleared data and then fills in fixed type codes.
            ' SaveToObj does not set AirSeaType, ImExType, WholePartType or OBLInnerType, so these
            ' values are the ones saved. It does set DepartmentNo, MakingPersonNo and MakingDate
            ' from mtHDepNo, mtMakingPersonNo and dtMakingDate, which replace the defaults set
            ' here.
            oOBL.ClearData()
            oOBL.Obj_OrderBill.AirSeaType = 30
            oOBL.Obj_OrderBill.ImExType = 0
            oOBL.Obj_OrderBill.WholePartType = 1101
            oOBL.Obj_OrderBill.OBLInnerType = 200
            oOBL.Obj_OrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
            oOBL.Obj_OrderBill.MakingDate = Now
            oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oOBL.Obj_OrderBill.SysInitTruckBill = True
            ' The generated code is written into txtOrderBillCode before SaveToObj runs. SaveToObj
            ' copies OrderBillCode back from that control, so without this step the control's old
            ' value would replace the generated code.
            oOBL.Obj_OrderBill.OrderBillCode = G_objService.FL_GenerateFlowNo(1020, "")
            txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
            SaveToObj()
            If oOBL.SaveToDB() = True Then
                PageAfterSaveInit(CStr(oOBL.Obj_OrderBill.OrderBillID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills the controls from oOBL and is only meaningful after oOBL has been loaded. It displays
    ''' more than SaveToObj writes back: QuantityCount, WeightCount, VolumnCount, the warehouse
    ''' sub-quantities and MBarCode are shown here, but a save leaves them at their loaded or
    ''' cleared values.
    ''' </summary>
    Private Sub ShowFrObj()
        '当前公司以外的数据显示到页面上
        txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        txtCustomerCode.Value = oOBL.Obj_Customer.CustomerCode
        txtDRCode.Value = oOBL.Obj_OrderBill.DRCode
        ctStkGetType.Value = oOBL.Obj_Stock.StkGetType
        mtCustomerNo.Value = oOBL.Obj_Customer.CustomerNo
        mtStockCompanyNo.Value = oOBL.Obj_Stock.StockCompanyNo

        '联系人信息 2019-12-01
        mtContactorNo.Value = oOBL.Obj_Customer.ContactorNo
        txtTel.Value = oOBL.Obj_Customer.Tel
        txtFax.Value = oOBL.Obj_Customer.Fax

        mtTo1.Value = oOBL.Obj_Air.To1
        '运输公司 20160530
        mtTruckCompanyNo.Value = oOBL.Obj_Truck.TruckCompanyNo
        txtTruckCompanyEmail.Value = oOBL.Obj_Truck.TruckCompanyEmail
        ctTranSportType.Value = oOBL.Obj_Truck.TransportType
        ctTruckCarType.Value = oOBL.Obj_Truck.TruckCarType
        txtTruckCode.Value = oOBL.Obj_Truck.TruckCode
        txtTruckDriverName.Value = oOBL.Obj_Truck.TruckDriverName
        txtTruckCompanyTel.Value = oOBL.Obj_Truck.TruckCompanyTel
        '总数量 20161030
        nmQuantityCount.Value = oOBL.Obj_Quantity.QuantityCount
        nmWeightCount.Value = oOBL.Obj_Quantity.WeightCount
        nmVolumnCount.Value = oOBL.Obj_Quantity.VolumnCount
        '20180411
        nmNewWtCount.Value = oOBL.Obj_Quantity.NewWtCount
        '20180411
        nmFeeWeightCount.Value = oOBL.Obj_Quantity.FeeWeightCount

        dtStockDate.Value = oOBL.Obj_Stock.StockDate '20170308 

        '仓库分数量
        nmSubQtyQuantityCount.Value = oOBL.Obj_SubQty.QuantityCount
        nmSubQtyWeightCount.Value = oOBL.Obj_SubQty.WeightCount
        nmSubQtyVolumnCount.Value = oOBL.Obj_SubQty.VolumnCount

        '20170511 添加截仓日期
        dtStockCutDate.Value = oOBL.Obj_Stock.StockCutDate

        txtSubOrderbillCode.Value = oOBL.Obj_OrderBill.SubOrderBillCode
        txtVessleCode.Value = oOBL.Obj_OrderBill.VessleCode
        txtInvoHead.Value = oOBL.Obj_Customer.InvoHead
        mtHDepNo.Value = oOBL.Obj_OrderBill.DepartmentNo
        '20161016
        mtShipperNo.Value = oOBL.Obj_Shipper.ShipperNo
        mtConsigneeNo.Value = oOBL.Obj_Shipper.ConsigneeNo
        txtShipper.Value = oOBL.Obj_Shipper.Shipper
        txtConsignee.Value = oOBL.Obj_Shipper.Consignee
        txtMBLNote.Value = oOBL.Obj_OrderBill.MBLNote
        '经办人和单证日期
        mtMakingPersonNo.Value = oOBL.Obj_OrderBill.MakingPersonNo
        dtMakingDate.Value = oOBL.Obj_OrderBill.MakingDate


        '付费方式
        ctFreightPayType.Value = oOBL.Obj_Air.FreightPayType
        mtTo2.Value = oOBL.Obj_Air.To2

        '主提单唛头
        txtMBarCode.Value = oOBL.Obj_OrderBill.MBarCode


        '预配送港口
        txtPreCarriage.Value = oOBL.Obj_Port.PreCarriage

        '船名
        txtVessleName.Value = oOBL.Obj_OrderBill.VessleName

        dtShippingDate.Value = oOBL.Obj_OrderBill.ShippingDate

        '20161117
        mtPortRegionNo.Value = oOBL.Obj_Port.PortRegionNo
        txtAllContainerChar.Value = oOBL.Obj_Sea.AllContainerChar

        '20170107 报关
        ctCustomDestType.Value = oOBL.Obj_Custom.CustomDestType '20170106 报关类型
        dtOverPortDate.Value = oOBL.Obj_Custom.OverPortDate '20170106-过港日期
        txtDocGetContactor.Value = oOBL.Obj_Custom.DocGetContactor '20170106-取单人
        mtCustomAgentNo.Value = oOBL.Obj_Custom.CustomAgentNo '20170106-关员报关员
        ctCustomResultType.Value = oOBL.Obj_Custom.CustomResultType
    End Sub



    ''' <summary>
    ''' Overwrites every oOBL field listed from its control, including empty values. On the update
    ''' path, any field not listed keeps what LoadFromDB read.
    ''' </summary>
    Private Sub SaveToObj()
        '要保存的数据保存到Obj中
        oOBL.Obj_OrderBill.OrderBillCode = txtOrderBillCode.Value
        oOBL.Obj_Customer.CustomerCode = txtCustomerCode.Value
        oOBL.Obj_OrderBill.DRCode = txtDRCode.Value
        oOBL.Obj_Stock.StkGetType = ctStkGetType.Value
        oOBL.Obj_Customer.CustomerNo = mtCustomerNo.Value
        oOBL.Obj_Stock.StockCompanyNo = mtStockCompanyNo.Value

        '联系人信息 2019-12-01
        oOBL.Obj_Customer.ContactorNo = mtContactorNo.Value
        oOBL.Obj_Customer.Tel = txtTel.Value
        oOBL.Obj_Customer.Fax = txtFax.Value

        oOBL.Obj_Air.To1 = mtTo1.Value
        '运输公司 20160530
        oOBL.Obj_Truck.TruckCompanyNo = mtTruckCompanyNo.Value
        oOBL.Obj_Truck.TruckCompanyEmail = txtTruckCompanyEmail.Value
        oOBL.Obj_Truck.TransportType = ctTranSportType.Value
        oOBL.Obj_Truck.TruckCarType = ctTruckCarType.Value
        oOBL.Obj_Truck.TruckCode = txtTruckCode.Value
        oOBL.Obj_Truck.TruckDriverName = txtTruckDriverName.Value
        oOBL.Obj_Truck.TruckCompanyTel = txtTruckCompanyTel.Value

        oOBL.Obj_Stock.StockDate = dtStockDate.Value '20170308 新增进仓日期

        '20170511 添加截仓日期
        oOBL.Obj_Stock.StockCutDate = dtStockCutDate.Value

        oOBL.Obj_OrderBill.SubOrderBillCode = txtSubOrderbillCode.Value
        oOBL.Obj_OrderBill.VessleCode = txtVessleCode.Value
        oOBL.Obj_Customer.InvoHead = txtInvoHead.Value
        oOBL.Obj_OrderBill.DepartmentNo = mtHDepNo.Value
        '20161016
        oOBL.Obj_Shipper.ShipperNo = mtShipperNo.Value
        oOBL.Obj_Shipper.ConsigneeNo = mtConsigneeNo.Value
        oOBL.Obj_Shipper.Shipper = txtShipper.Value
        oOBL.Obj_Shipper.Consignee = txtConsignee.Value
        oOBL.Obj_OrderBill.MBLNote = txtMBLNote.Value
        '经办人和单证日期
        oOBL.Obj_OrderBill.MakingPersonNo = mtMakingPersonNo.Value
        oOBL.Obj_OrderBill.MakingDate = dtMakingDate.Value


        '付费方式
        oOBL.Obj_Air.FreightPayType = ctFreightPayType.Value
        oOBL.Obj_Air.To2 = mtTo2.Value


        '预配送港口
        oOBL.Obj_Port.PreCarriage = txtPreCarriage.Value

        '船名
        oOBL.Obj_OrderBill.VessleName = txtVessleName.Value

        oOBL.Obj_OrderBill.ShippingDate = dtShippingDate.Value

        '20161117
        oOBL.Obj_Port.PortRegionNo = mtPortRegionNo.Value
        oOBL.Obj_Sea.AllContainerChar = txtAllContainerChar.Value

        '20170107 报关
        oOBL.Obj_Custom.CustomDestType = ctCustomDestType.Value '20170106 报关类型
        oOBL.Obj_Custom.OverPortDate = dtOverPortDate.Value '20170106-过港日期
        oOBL.Obj_Custom.DocGetContactor = txtDocGetContactor.Value '20170106-取单人
        oOBL.Obj_Custom.CustomAgentNo = mtCustomAgentNo.Value '20170106-关员报关员
        oOBL.Obj_Custom.CustomResultType = ctCustomResultType.Value

        '20180411
        oOBL.Obj_Quantity.NewWtCount = nmNewWtCount.Value
        '20180411
        oOBL.Obj_Quantity.FeeWeightCount = nmFeeWeightCount.Value

    End Sub

    ''' <summary>
    ''' Applies both the object-level and the form-level permission check for 1000102 against the
    ''' current order. It then locks only the order code control. The lock applies when system value
    ''' 3, read through SB_MyVal, is zero or less and the order's ObjStatus is not zero. For
    ''' example, a value of 0 with ObjStatus 1 locks the field, while ObjStatus 0 leaves it
    ''' editable.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(1000102, oOBL.Obj_OrderBill)
        PageChkPrvForm(1000102) '20190409 重新判断大权限
        ' Because "And" is used rather than "AndAlso", both conditions are always evaluated, so
        ' the system value is read even when ObjStatus is 0.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(3)) <= 0 And oOBL.Obj_OrderBill.ObjStatus <> 0 Then
            PageLockCtrl(txtOrderBillCode)
        End If
    End Sub


End Class
