Imports CalvoBex.SysConst
Imports AWSvcMain
Imports CalvoBex.DBConst.FieldMaxLen

Partial Public Class WMSOBLRecOut
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Controls are grouped by prefix: txt for CtlText, mt for CtlMT, ct for CtlConst, dt for
    ''' CtlDate and nm for CtlNumber. ShowFrObj and SaveToObj move values between most of these
    ''' controls and oOBL's sub-objects, so a new field needs a line in both.
    ''' </summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtOrderBillCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtCustomerCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents ctImExType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents txtDRCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents ctStkGetType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents mtCustomerNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtStockCompanyNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtContactorNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtFax As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents ctTranSportType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents dtStockDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents dtStockCutDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtTo1 As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtTruckCompanyNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtTruckCompanyEmail As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtTruckCompanyFax As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents ctTruckCarType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents txtTruckCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtTruckDriverName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtTruckCompanyTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents nmQuantityCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmWeightCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmVolumnCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents nmSubQtyQuantityCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmSubQtyWeightCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmSubQtyVolumnCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents txtInvoHead As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtVessleCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents ctFreightPayType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents mtShipperNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtConsigneeNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtShipper As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtConsignee As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtMBBarCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtMBLNote As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtPreCarriage As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtVessleName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents dtShippingDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtPortRegionNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtAllContainerChar As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents ctCustomDestType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents dtOverPortDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents txtDocGetContactor As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents nmNewWtCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmFeeWeightCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' ASP.NET builds a new page instance for every request, so this object starts empty on each
    ''' postback. Between requests the order's data lives in the controls, and DoSave reloads it
    ''' from the database before an update.
    ''' </summary>
    Public oOBL As SvcCBWholeBill = New AWSvcMain.SvcCBWholeBill()
    Public lOrderBillID As Integer
    ''' <summary>
    ''' Held as a String but used as a number: DoSave assigns -1 to it and compares it with 0
    ''' through Visual Basic's implicit conversion. A value that does not convert to a number makes
    ''' that comparison throw.
    ''' </summary>
    Public lMainKey As String
    Public strDepartmentNo As String
    Public lOpType As Integer
    Public lOrderType As Integer

    ''' <summary>
    ''' Page_Load is attached here by AddHandler rather than by a Handles clause, so it runs on
    ''' every Load of this page.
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
    ''' Saving is started only from this button. The result is reported through m_strErrorMsg or
    ''' PageAfterSaveInit rather than a return value.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' A key above 0 reloads that order and overlays the form on it; any other key starts a cleared
    ''' bill with defaults and a generated code. Both paths then run SaveToObj and SaveToDB, and on
    ''' success call PageAfterSaveInit with the bill's OrderBillID.
    ''' </summary>
    Private Function DoSave() As Boolean
        ' A positive CopyFlag forces this save down the insert path even when a key is loaded,
        ' because lMainKey becomes -1. The flag is reset to 0, so only one save is forced this
        ' way; for example CopyFlag 1 with lMainKey "57" stores a new order and leaves order 57
        ' unchanged.
        If (CInt(G_objService.SB_MyVal(ViewState("CopyFlag"))) > 0) Then
            lMainKey = -1
            ViewState("CopyFlag") = 0
        End If
        If lMainKey > 0 Then
            '修改
            If oOBL.LoadFromDB(lMainKey) Then
                ' Loading first keeps the stored values of fields the form does not carry, since
                ' SaveToObj overwrites only the fields it copies.
                SaveToObj()
                If oOBL.SaveToDB() Then
                    PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "", 0)
                Else
                    ' The failure text goes into m_strErrorMsg and is also written straight into
                    ' the response.
                    m_strErrorMsg = "Load Data Error!" & oOBL.ErrorMessage
                    Response.Write(oOBL.ErrorMessage)
                End If
            Else
                ' When the stored order cannot be loaded, nothing is written, and the key is
                ' appended to the message.
                m_strErrorMsg = "Save Data But Load Error!" & oOBL.ErrorMessage & "Key=" & lMainKey
            End If
        Else
            '新增
            oOBL.ClearData()
            ' The bill is filled with defaults from here on. SaveToObj runs afterwards and
            ' replaces ImExType, MakingPersonNo and MakingDate with the form's values, so those
            ' defaults are not what gets stored.
            oOBL.Obj_OrderBill.AirSeaType = 1
            oOBL.Obj_OrderBill.ImExType = 0
            ' If the request value comes out as 0, the bill falls back to 1100; a value of 1200,
            ' for example, is kept as it is.
            oOBL.Obj_OrderBill.WholePartType = G_objService.SB_MyVal(Request("WholePartType"))
            If oOBL.Obj_OrderBill.WholePartType = 0 Then
                oOBL.Obj_OrderBill.WholePartType = 1100
            End If
            oOBL.Obj_OrderBill.SysInitTruckBill = True
            oOBL.Obj_OrderBill.SysInitTruckWithOBLID = True
            ' GetImExHead reads AirSeaType and ImExType, so the two assignments above must stay
            ' before this call.
            oOBL.Obj_OrderBill.SysFlowAtt = GetImExHead(oOBL.Obj_OrderBill.AirSeaType, oOBL.Obj_OrderBill.ImExType)
            oOBL.Obj_OrderBill.OBLInnerType = 250
            oOBL.Obj_OrderBill.AirSeaType = 1
            oOBL.Obj_OrderBill.ImExType = 0
            oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oOBL.Obj_OrderBill.MakingDate = Now()
            ' SaveToObj never writes DepartmentNo, so a new order is saved with this value from
            ' LG_GetParaStr(100).
            oOBL.Obj_OrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
            ' The generated code is pushed into txtOrderBillCode on the next line because
            ' SaveToObj copies that box back into OrderBillCode. Without that step, the generated
            ' code would be replaced by whatever the box held.
            oOBL.Obj_OrderBill.OrderBillCode = G_objService.FL_GenerateFlowNo(1020, "")
            txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
            ' SaveToObj does not touch Voyage, so a new order leaves this page with Voyage empty.
            oOBL.Obj_OrderBill.Voyage = ""
            SaveToObj()
            ' SaveToObj has replaced ImExType, so the flow attribute is worked out again from it.
            oOBL.Obj_OrderBill.SysFlowAtt = GetImExHead(oOBL.Obj_OrderBill.AirSeaType, oOBL.Obj_OrderBill.ImExType)
            If oOBL.SaveToDB() Then
                PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "", 0)
            Else
                ' On a failed insert, PageAfterSaveInit is skipped and only m_strErrorMsg carries
                ' the reason.
                m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
            End If
        End If
    End Function

    ''' <summary>
    ''' Reverses SaveToObj by filling the controls from the loaded bill. It also fills fields that
    ''' SaveToObj never writes back: DepartmentNo, the quantity, weight and volume counts, and the
    ''' three sub-quantity figures.
    ''' </summary>
    Private Sub ShowFrObj()
        txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        txtDRCode.Value = oOBL.Obj_OrderBill.DRCode
        mtDepartmentNo.Value = oOBL.Obj_OrderBill.DepartmentNo
        txtMBLNote.Value = oOBL.Obj_OrderBill.MBLNote
        txtVessleCode.Value = oOBL.Obj_OrderBill.VessleCode
        ' Of the quantity figures, only NewWtCount and FeeWeightCount are copied back on save.
        nmQuantityCount.Value = oOBL.Obj_Quantity.QuantityCount
        nmWeightCount.Value = oOBL.Obj_Quantity.WeightCount
        nmVolumnCount.Value = oOBL.Obj_Quantity.VolumnCount
        nmSubQtyQuantityCount.Value = oOBL.Obj_SubQty.QuantityCount
        nmSubQtyWeightCount.Value = oOBL.Obj_SubQty.WeightCount
        nmSubQtyVolumnCount.Value = oOBL.Obj_SubQty.VolumnCount
        nmNewWtCount.Value = oOBL.Obj_Quantity.NewWtCount
        nmFeeWeightCount.Value = oOBL.Obj_Quantity.FeeWeightCount
        txtInvoHead.Value = oOBL.Obj_Customer.InvoHead
        dtMakingDate.Value = oOBL.Obj_OrderBill.MakingDate
        mtMakingPersonNo.Value = oOBL.Obj_OrderBill.MakingPersonNo
        mtCustomerNo.Value = oOBL.Obj_Customer.CustomerNo
        mtContactorNo.Value = oOBL.Obj_Customer.ContactorNo
        txtTel.Value = oOBL.Obj_Customer.Tel
        txtFax.Value = oOBL.Obj_Customer.Fax
        txtCustomerCode.Value = oOBL.Obj_Customer.CustomerCode
        txtShipper.Value = oOBL.Obj_Shipper.Shipper
        txtConsignee.Value = oOBL.Obj_Shipper.Consignee
        mtShipperNo.Value = oOBL.Obj_Shipper.ShipperNo
        mtConsigneeNo.Value = oOBL.Obj_Shipper.ConsigneeNo
        mtStockCompanyNo.Value = oOBL.Obj_Stock.StockCompanyNo
        dtStockDate.Value = oOBL.Obj_Stock.StockDate
        ctStkGetType.Value = oOBL.Obj_Stock.StkGetType
        dtStockCutDate.Value = oOBL.Obj_Stock.StockCutDate
        mtTo1.Value = oOBL.Obj_Air.To1
        ctFreightPayType.Value = oOBL.Obj_Air.FreightPayType
        ctImExType.Value = oOBL.Obj_OrderBill.ImExType
        ctTranSportType.Value = oOBL.Obj_Truck.TransportType
        mtTruckCompanyNo.Value = oOBL.Obj_Truck.TruckCompanyNo
        ctTranSportType.Value = oOBL.Obj_Truck.TransportType
        txtTruckCompanyEmail.Value = oOBL.Obj_Truck.TruckCompanyEmail
        txtTruckCompanyFax.Value = oOBL.Obj_Truck.TruckCompanyFax
        txtTruckCompanyTel.Value = oOBL.Obj_Truck.TruckCompanyTel
        txtTruckDriverName.Value = oOBL.Obj_Truck.TruckDriverName
        ctTruckCarType.Value = oOBL.Obj_Truck.TruckCarType
        txtTruckCode.Value = oOBL.Obj_Truck.TruckCode
        txtPreCarriage.Value = oOBL.Obj_Port.PreCarriage
        txtVessleName.Value = oOBL.Obj_OrderBill.VessleName
        dtShippingDate.Value = oOBL.Obj_OrderBill.ShippingDate
        mtPortRegionNo.Value = oOBL.Obj_Port.PortRegionNo
        txtAllContainerChar.Value = oOBL.Obj_Sea.AllContainerChar
        ctCustomDestType.Value = oOBL.Obj_Custom.CustomDestType
        dtOverPortDate.Value = oOBL.Obj_Custom.OverPortDate
        txtDocGetContactor.Value = oOBL.Obj_Custom.DocGetContactor
    End Sub

    ''' <summary>
    ''' Must run after LoadFromDB or after the insert defaults, because it overwrites every field it
    ''' copies and leaves all others as they were.
    ''' </summary>
    Private Sub SaveToObj()
        oOBL.Obj_OrderBill.OrderBillCode = txtOrderBillCode.Value
        oOBL.Obj_OrderBill.DRCode = txtDRCode.Value
        oOBL.Obj_OrderBill.MBLNote = txtMBLNote.Value
        oOBL.Obj_OrderBill.ImExType = ctImExType.Value
        oOBL.Obj_OrderBill.VessleCode = txtVessleCode.Value
        oOBL.Obj_OrderBill.MakingDate = dtMakingDate.Value
        oOBL.Obj_OrderBill.MakingPersonNo = mtMakingPersonNo.Value
        oOBL.Obj_OrderBill.MakingPersonNo = mtMakingPersonNo.Value
        oOBL.Obj_Customer.CustomerNo = mtCustomerNo.Value
        oOBL.Obj_Customer.ContactorNo = mtContactorNo.Value
        oOBL.Obj_Customer.Tel = txtTel.Value
        oOBL.Obj_Customer.Fax = txtFax.Value
        oOBL.Obj_Customer.CustomerCode = txtCustomerCode.Value
        oOBL.Obj_Customer.InvoHead = txtInvoHead.Value
        oOBL.Obj_Shipper.Shipper = txtShipper.Value
        oOBL.Obj_Shipper.Consignee = txtConsignee.Value
        oOBL.Obj_Shipper.ShipperNo = mtShipperNo.Value
        oOBL.Obj_Shipper.ConsigneeNo = mtConsigneeNo.Value

        oOBL.Obj_Shipper.Shipper = txtShipper.Value
        oOBL.Obj_Shipper.Consignee = txtConsignee.Value
        oOBL.Obj_Shipper.ShipperNo = mtShipperNo.Value
        oOBL.Obj_Shipper.ConsigneeNo = mtConsigneeNo.Value

        oOBL.Obj_Air.To1 = mtTo1.Value
        oOBL.Obj_Air.FreightPayType = ctFreightPayType.Value

        oOBL.Obj_Stock.StockCompanyNo = mtStockCompanyNo.Value
        oOBL.Obj_Stock.StkGetType = ctStkGetType.Value
        oOBL.Obj_Stock.StockDate = dtStockDate.Value
        oOBL.Obj_Stock.StockCutDate = dtStockCutDate.Value

        oOBL.Obj_Stock.StkGetType = ctStkGetType.Value
        oOBL.Obj_Stock.StockDate = dtStockDate.Value
        oOBL.Obj_Stock.StockCutDate = dtStockCutDate.Value

        oOBL.Obj_Truck.TransportType = ctTranSportType.Value
        oOBL.Obj_Truck.TruckCompanyNo = mtTruckCompanyNo.Value
        oOBL.Obj_Truck.TruckCompanyEmail = txtTruckCompanyEmail.Value
        oOBL.Obj_Truck.TruckCompanyFax = txtTruckCompanyFax.Value
        oOBL.Obj_Truck.TruckCompanyTel = txtTruckCompanyTel.Value
        oOBL.Obj_Truck.TruckDriverName = txtTruckDriverName.Value
        oOBL.Obj_Truck.TruckCarType = ctTruckCarType.Value
        oOBL.Obj_Truck.TruckCode = txtTruckCode.Value

        oOBL.Obj_Port.PreCarriage = txtPreCarriage.Value
        oOBL.Obj_OrderBill.VessleName = txtVessleName.Value
        oOBL.Obj_OrderBill.ShippingDate = dtShippingDate.Value
        oOBL.Obj_Port.PortRegionNo = mtPortRegionNo.Value
        oOBL.Obj_Sea.AllContainerChar = txtAllContainerChar.Value
        oOBL.Obj_Custom.CustomDestType = ctCustomDestType.Value
        oOBL.Obj_Custom.OverPortDate = dtOverPortDate.Value
        oOBL.Obj_Custom.DocGetContactor = txtDocGetContactor.Value
        oOBL.Obj_Quantity.NewWtCount = nmNewWtCount.Value
        oOBL.Obj_Quantity.FeeWeightCount = nmFeeWeightCount.Value
    End Sub

    ''' <summary>
    ''' Runs the object-level and form-level privilege checks for 1000102, then decides whether the
    ''' order code stays editable. It reads oOBL, so the bill should already be loaded.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(1000102, oOBL.Obj_OrderBill)
        PageChkPrvForm(1000102)
        ' And does not short-circuit, so both sides are evaluated. The code box is locked only
        ' when system value 3 is at most 0 and ObjStatus is not 0: system value 0 with ObjStatus 2
        ' locks it, while ObjStatus 0 or system value 1 leaves it editable.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(3)) <= 0 And oOBL.Obj_OrderBill.ObjStatus <> 0 Then
            PageLockCtrl(txtOrderBillCode)
        End If
    End Sub
End Class
