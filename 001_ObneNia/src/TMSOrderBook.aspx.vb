Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst

Partial Public Class TMSOrderBook
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Holds the order bill that ShowFrObj reads from and SaveToObj writes into, through its
    ''' Obj_OrderBill, Obj_Customer, Obj_Shipper, Obj_Stock, Obj_Port and Obj_Quantity parts. A new
    ''' one is built with each page instance, so it only carries data within a single request.
    ''' </summary>
    Public oOBL As New Fennoza.AWTruckMain.TrkOrderBill

    ''' <summary>
    ''' Load is wired to Page_Load here with AddHandler, not with a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oOBL to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOBL.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oOBL.LoadFromDB(m_lKeyID) Then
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
    End Sub

#Region "保存"

    ''' <summary>
    ''' A positive m_lKeyID means an existing order is being edited; zero or less means a new order.
    ''' Failures on either path only set m_strErrorMsg and never throw from here.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If Me.m_lKeyID > 0 Then
            ' The stored record is loaded before the form values are applied. The reverse order
            ' would let the load overwrite the user's edits. Properties that SaveToObj never sets
            ' keep their stored values.
            If oOBL.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If oOBL.SaveToDB Then
                    ' The DIRTY status is kept in view state, so it lasts across later postbacks
                    ' of this page.
                    Me.ViewState("VS_ObjStatus") = SysObjStatusConstants.DIRTY
                Else
                    ' The message includes the object's ObjStatus and its own ErrorMessage, which
                    ' helps tell a failed save apart from a failed load.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oOBL.ObjStatus) & "Save Data Error!" & oOBL.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oOBL.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' For a new order, SaveToObj runs first. The fixed type codes and the generated code
            ' set after it therefore override whatever the form supplied for those fields.
            SaveToObj()
            oOBL.Obj_OrderBill.OBLInnerType = 182
            oOBL.Obj_OrderBill.WholePartType = 1101
            oOBL.Obj_OrderBill.AirSeaType = 40
            ' This replaces the OrderBillCode that SaveToObj copied from txtOrderBillCode, so a
            ' typed code is ignored for new orders.
            oOBL.Obj_OrderBill.OrderBillCode = G_objService.FL_GenerateFlowNo(1300, "")  '订单号
            If oOBL.SaveToDB Then
                ' The ID passed on is read from the object after SaveToDB returns.
                PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
            End If

        End If

    End Sub



#End Region
#Region "装入让客户看的东西，客户自己写的东西不写入"
    ''' <summary>
    ''' This mirrors SaveToObj and copies the object's values into the controls. Decimal amounts are
    ''' turned into Double for the number controls. ConsigneeTax feeds the consignee fax box.
    ''' </summary>
    Private Sub ShowFrObj()
        Me.txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        Me.txtSubOderBillCode.Value = oOBL.Obj_OrderBill.SubOrderBillCode
        Me.txtCustomerCode.Value = oOBL.Obj_Customer.CustomerCode
        Me.ctOrderBillStatusType.Value = oOBL.Obj_OrderBill.StatusOrderBillType
        Me.mtClassNo.Value = oOBL.Obj_OrderBill.ClassNo
        Me.mtSubDepNo.Value = oOBL.Obj_OrderBill.SubDepNo
        Me.mtDepartmentNo.Value = oOBL.Obj_OrderBill.DepartmentNo
        Me.ctVANtype.Value = oOBL.Obj_OrderBill.VANType
        Me.mtCustomerNo.Value = oOBL.Obj_Customer.CustomerNo
        Me.mtSubCustomerNo.Value = oOBL.Obj_Customer.SubCustomerNo
        Me.mtContactor.Value = oOBL.Obj_Customer.ContactorNo
        Me.txtTel.Value = oOBL.Obj_Customer.Tel
        Me.txtFax.Value = oOBL.Obj_Customer.Fax
        Me.mtOpNo.Value = oOBL.Obj_OrderBill.OPNo
        Me.mtShipperNo.Value = oOBL.Obj_Shipper.ShipperNo
        Me.ctFixDocType.Value = oOBL.Obj_Customer.FixDocType
        Me.dtFixShippingDate.Value = oOBL.Obj_Customer.FixShippingDate
        Me.txtShipperPersonNo.Value = oOBL.Obj_Shipper.ShipperPersonNo
        Me.txtShipperTel.Value = oOBL.Obj_Shipper.Shippertel
        Me.txtShipperFax.Value = oOBL.Obj_Shipper.ShipperFax
        Me.dtStockDate.Value = oOBL.Obj_Stock.StockDate
        Me.mtLoadProvinceNo.Value = oOBL.Obj_Port.LoadProvinceNo
        Me.mtLoadCityNo.Value = oOBL.Obj_Port.LoadCityNo
        Me.mtLoadAreaNo.Value = oOBL.Obj_Port.LoadAreaNo
        Me.dtShippingDate.Value = oOBL.Obj_OrderBill.ShippingDate
        Me.txtShipper.Value = oOBL.Obj_Shipper.Shipper
        Me.txtStockNote.Value = oOBL.Obj_Stock.StockNote
        Me.mtConsigneeNo.Value = oOBL.Obj_Shipper.ConsigneeNo
        Me.ctFixDocIndex.Value = oOBL.Obj_Customer.FixDocIndex
        Me.dtFixArriveDate.Value = oOBL.Obj_Customer.FixArriveDate
        Me.txtConsigneePerson.Value = oOBL.Obj_Shipper.ConsigneePerson
        Me.txtConsigneeTel.Value = oOBL.Obj_Shipper.ConsigneeTel
        Me.txtConsigneeFax.Value = oOBL.Obj_Shipper.ConsigneeTax
        Me.dtStockOutDate.Value = oOBL.Obj_Stock.StockOutDate
        Me.mtDestProvinceNo.Value = oOBL.Obj_Port.DestProvinceNo
        Me.mtDestCityNo.Value = oOBL.Obj_Port.DestCityNo
        Me.mtDestAreaNo.Value = oOBL.Obj_Port.DestAreaNo
        Me.nmDebitCount.Value = Convert.ToDouble(oOBL.Obj_Customer.DebitCount)
        Me.txtConsignee.Value = oOBL.Obj_Shipper.Consignee
        Me.txtMBLNote.Value = oOBL.Obj_OrderBill.MBLNote
        ' Of these four quantity values, SaveToObj writes back only NewWtCount. Edits to quantity,
        ' weight and volume on the form do not reach the object.
        Me.nmQuantityCount.Value = Convert.ToDouble(oOBL.Obj_Quantity.QuantityCount)
        Me.nmWeightCount.Value = Convert.ToDouble(oOBL.Obj_Quantity.WeightCount)
        Me.nmVolumnCount.Value = Convert.ToDouble(oOBL.Obj_Quantity.VolumnCount)
        Me.nmNewWtCount.Value = Convert.ToDouble(oOBL.Obj_Quantity.NewWtCount)
        Me.txtOrderBillNote.Value = oOBL.Obj_OrderBill.OrderBillNote
        Me.txtMBarCode.Value = oOBL.Obj_OrderBill.MBarCode
        Me.mtSalesNo.Value = oOBL.Obj_OrderBill.SalesNo
    End Sub
    ''' <summary>
    ''' This copies the controls into the order's sub-objects. Option Strict Off lets each
    ''' assignment convert between the control's value type and the property's type at run time.
    ''' </summary>
    Private Sub SaveToObj()
        oOBL.Obj_OrderBill.OrderBillCode = Me.txtOrderBillCode.Value
        oOBL.Obj_OrderBill.SubOrderBillCode = Me.txtSubOderBillCode.Value
        oOBL.Obj_Customer.CustomerCode = Me.txtCustomerCode.Value
        oOBL.Obj_OrderBill.StatusOrderBillType = Me.ctOrderBillStatusType.Value
        oOBL.Obj_OrderBill.ClassNo = Me.mtClassNo.Value
        oOBL.Obj_OrderBill.SubDepNo = Me.mtSubDepNo.Value
        oOBL.Obj_OrderBill.DepartmentNo = Me.mtDepartmentNo.Value
        oOBL.Obj_OrderBill.VANType = Me.ctVANtype.Value
        oOBL.Obj_Customer.CustomerNo = Me.mtCustomerNo.Value
        oOBL.Obj_Customer.SubCustomerNo = Me.mtSubCustomerNo.Value
        oOBL.Obj_Customer.ContactorNo = Me.mtContactor.Value
        oOBL.Obj_Customer.Tel = Me.txtTel.Value
        oOBL.Obj_Customer.Fax = Me.txtFax.Value
        oOBL.Obj_OrderBill.OPNo = Me.mtOpNo.Value
        oOBL.Obj_Shipper.ShipperNo = Me.mtShipperNo.Value
        oOBL.Obj_Customer.FixDocType = Me.ctFixDocType.Value
        oOBL.Obj_Customer.FixShippingDate = Me.dtFixShippingDate.Value
        oOBL.Obj_Shipper.ShipperPersonNo = Me.txtShipperPersonNo.Value
        oOBL.Obj_Shipper.Shippertel = Me.txtShipperTel.Value
        oOBL.Obj_Shipper.ShipperFax = Me.txtShipperFax.Value
        oOBL.Obj_Stock.StockDate = Me.dtStockDate.Value
        oOBL.Obj_Port.LoadProvinceNo = Me.mtLoadProvinceNo.Value
        oOBL.Obj_Port.LoadCityNo = Me.mtLoadCityNo.Value
        oOBL.Obj_Port.LoadAreaNo = Me.mtLoadAreaNo.Value
        oOBL.Obj_OrderBill.ShippingDate = Me.dtShippingDate.Value
        oOBL.Obj_Shipper.Shipper = Me.txtShipper.Value
        oOBL.Obj_Stock.StockNote = Me.txtStockNote.Value
        oOBL.Obj_Shipper.ConsigneeNo = Me.mtConsigneeNo.Value
        oOBL.Obj_Customer.FixDocIndex = Me.ctFixDocIndex.Value
        oOBL.Obj_Customer.FixArriveDate = Me.dtFixArriveDate.Value
        oOBL.Obj_Shipper.ConsigneePerson = Me.txtConsigneePerson.Value
        oOBL.Obj_Shipper.ConsigneeTel = Me.txtConsigneeTel.Value
        oOBL.Obj_Shipper.ConsigneeTax = Me.txtConsigneeFax.Value
        oOBL.Obj_Stock.StockOutDate = Me.dtStockOutDate.Value
        oOBL.Obj_Port.DestProvinceNo = Me.mtDestProvinceNo.Value
        oOBL.Obj_Port.DestCityNo = Me.mtDestCityNo.Value
        oOBL.Obj_Port.DestAreaNo = Me.mtDestAreaNo.Value
        ' New Decimal from a Double throws OverflowException when the value is NaN, infinite or
        ' beyond Decimal's range.
        oOBL.Obj_Customer.DebitCount = New Decimal(Me.nmDebitCount.Value)
        oOBL.Obj_Shipper.Consignee = Me.txtConsignee.Value
        oOBL.Obj_OrderBill.MBLNote = Me.txtMBLNote.Value
        oOBL.Obj_Quantity.NewWtCount = New Decimal(Me.nmNewWtCount.Value)
        oOBL.Obj_OrderBill.OrderBillNote = Me.txtOrderBillNote.Value
        oOBL.Obj_OrderBill.MBarCode = Me.txtMBarCode.Value
        oOBL.Obj_OrderBill.SalesNo = Me.mtSalesNo.Value
        ' This depends on OPNo having just been set from mtOpNo a few lines above, so it must stay
        ' after that assignment.
        oOBL.Obj_OrderBill.MakingPersonNo = oOBL.Obj_OrderBill.OPNo
    End Sub
#End Region


End Class
