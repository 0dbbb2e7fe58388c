Imports AWSvcMain

Partial Public Class WMSOBLBizRec
    Inherits WelraVio.SysPageBase

    Public oHBL As New SvcCBPartBill
    Public oOBL As New SvcCBWholeBill

    ''' <summary>
    ''' DoSave declares its own local lHBLID, so this field is not set by the save path shown here.
    ''' </summary>
    Public lHBLID As Integer
    Public lOrderBillID As Integer

    ''' <summary>
    ''' DoSave treats a value above zero as an edit of an existing order bill; zero or -1 sends it
    ''' down the add branch.
    ''' </summary>
    Public lMainKey As String  'Used in Edit Page , Save the Key Value
    Public lOBLInnerType As Integer
    Public strDepartmentNo As String
    Public lOpType As Integer
    Public lQty As Integer
    Public lOrderType As Integer

    ''' <summary>
    ''' Load is wired with AddHandler rather than a Handles clause, so Page_Load is attached once
    ''' for each instance of the page.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the order to the service and takes MainKey from the request; the first request shows the
    ''' stored order or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOBL.SetService(G_objService)
        oHBL.SetService(G_objService)
        lMainKey = CStr(G_objService.SB_MyVal(Request("MainKey")))
        If Not IsPostBack Then
            If CDbl(lMainKey) > 0 Then
                If oOBL.LoadFromDB(CInt(lMainKey)) Then
                    lHBLID = GetHBLIDFromMBL(G_objService, oOBL)
                    oHBL.LoadFromDB(lHBLID)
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

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' An edit loads the order bill, finds its house bill through GetHBLIDFromMBL, lays the form
    ''' values over both, and saves the order before the house bill. An add clears both objects,
    ''' sets defaults, issues a new order number, saves the order, and then links the house bill to
    ''' the new OrderBillID. Failures are reported through m_strErrorMsg.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim lCopyFlag As Integer
        Dim iResult As Boolean
        Dim lHBLID As Integer

        '检查是否复制增加
        lCopyFlag = CInt(G_objService.SB_MyVal(ViewState("CopyFlag")))
        ' DoCopy sets CopyFlag. Forcing lMainKey to -1 sends the copied form into the add branch,
        ' so it becomes a new record. The flag is reset so that only the first save after a copy
        ' is forced to add.
        If lCopyFlag > 0 Then
            lMainKey = CStr(-1)
            ViewState("CopyFlag") = 0   '恢复正常
        End If

        ' For example, a key of "25" loads and updates order 25, while "-1" from a copy creates a
        ' new one.
        If CDbl(lMainKey) > 0 Then
            iResult = oOBL.LoadFromDB(CInt(lMainKey))
            If iResult = True Then
                ' The house bill ID comes from the order just loaded, so the pair is always
                ' resolved from the database rather than from page state.
                lHBLID = GetHBLIDFromMBL(G_objService, oOBL)
                iResult = oHBL.LoadFromDB(lHBLID)
                If iResult = True Then
                    ' SaveToObj runs only after both loads, so the form values overlay the stored
                    ' records instead of being erased by LoadFromDB.
                    Call SaveToObj()
                    ' The order is written first, so if the house bill save then fails, the order
                    ' changes are already stored and only the message reports it.
                    iResult = oOBL.SaveToDB()
                    If iResult = True Then
                        iResult = oHBL.SaveToDB()
                        If iResult = True Then
                            Call PageAfterSaveInit(CStr(oOBL.Obj_OrderBill.OrderBillID), "", 0)
                        Else
                            m_strErrorMsg = "Save Data Error!" + oHBL.ErrorMessage
                        End If
                    Else
                        m_strErrorMsg = "Save Data But Load Error!" & oOBL.ErrorMessage & "Key=" & lMainKey
                    End If
                Else
                    m_strErrorMsg = "Load Data Error!" & oHBL.ErrorMessage
                    Response.Write(oHBL.ErrorMessage)
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oOBL.ErrorMessage & "Key=" & lMainKey
            End If
        Else    '增加
            ' Clearing both objects ensures nothing from an earlier load on this page instance
            ' carries into the new record.
            oOBL.ClearData()
            oHBL.ClearData()
            oOBL.Obj_OrderBill.AirSeaType = 1
            oOBL.Obj_OrderBill.ImExType = 0
            ' When the request gives no usable WholePartType and the result is 0, the order falls
            ' back to 1100.
            oOBL.Obj_OrderBill.WholePartType = CInt(G_objService.SB_MyVal(Request.Item("WholePartType")))
            If oOBL.Obj_OrderBill.WholePartType = 0 Then
                oOBL.Obj_OrderBill.WholePartType = 1100
            End If

            ' SysFlowAtt is derived from AirSeaType and ImExType, so it must come after both are
            ' set above. The house bill's voyage gets the same pair just below, so the two records
            ' agree.
            oOBL.Obj_OrderBill.SysFlowAtt = GetImExHead(oOBL.Obj_OrderBill.AirSeaType, oOBL.Obj_OrderBill.ImExType)

            oHBL.Obj_Vslvoyage.AirSeaType = 1
            oHBL.Obj_Vslvoyage.ImExType = 0
            oHBL.Obj_HBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oHBL.Obj_HBill.MakingDate = Now()
            ' HDepNo comes from login parameter 100 and is not touched by SaveToObj, so a new
            ' house bill always keeps the user's department.
            oHBL.Obj_HBill.HDepNo = G_objService.LG_GetParaStr(100)

            ' The new number is pushed into txtOrderBillCode because SaveToObj reads the order
            ' code back from that control. Without this line, the blank code left by DoCopy would
            ' overwrite the generated number.
            oOBL.Obj_OrderBill.OrderBillCode = G_objService.FL_GenerateFlowNo(1020, "")
            txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
            oOBL.Obj_OrderBill.Voyage = " V."
            oOBL.Obj_OrderBill.OBLInnerType = CInt(G_objService.SB_MyVal(Request.Item("OBLInnerType")))
            ' SaveToObj runs after the defaults, so any field it also writes takes the control's
            ' value rather than the default.
            Call SaveToObj()
            iResult = oOBL.SaveToDB()
            If iResult = True Then
                ' OrderBillID exists only after oOBL.SaveToDB succeeds, which is why the house
                ' bill is saved second.
                oHBL.Obj_HBill.OrderBillID = oOBL.Obj_OrderBill.OrderBillID
                iResult = oHBL.SaveToDB()
                If iResult = True Then
                    '更新Order的Link主要内容为正式的ID
                    G_objService.DB_ExecUpdateSQL("Update SvcOrderBill Set HBillID=" & CStr(oHBL.Obj_HBill.HBillID) & " Where OrderBillID=" & CStr(oOBL.Obj_OrderBill.OrderBillID), False)
                    Call PageAfterSaveInit(CStr(oOBL.Obj_OrderBill.OrderBillID), "", 0)
                Else
                    m_strErrorMsg = "Save Data Error!" + oHBL.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data Error!" + oOBL.ErrorMessage
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies both business objects back into the controls, roughly mirroring SaveToObj. Values
    ''' that SaveToObj writes to both objects are shown from one of them here, either the order bill
    ''' or the house bill depending on the field.
    ''' </summary>
    Private Sub ShowFrObj()
        mtOP1No.Value = oOBL.Obj_OrderBill.OP1No
        txtOP2No.Value = oOBL.Obj_OrderBill.OP2No
        mtOP3No.Value = oOBL.Obj_OrderBill.OP3No
        txtOP4No.Value = oOBL.Obj_OrderBill.OP4No
        txtOP5No.Value = oOBL.Obj_OrderBill.OP5No
        txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        mtDepartmentNo.Value = oOBL.Obj_OrderBill.DepartmentNo
        txtVoyage.Value = oOBL.Obj_OrderBill.Voyage
        dtShippingDate.Value = oOBL.Obj_OrderBill.ShippingDate
        mtCarrierNo.Value = oOBL.Obj_OrderBill.CarrierNo
        nmUSDExchangeRate.Value() = CDbl(oOBL.Obj_Profit.USDExchangeRate)


        txtMBLNote.Value = oOBL.Obj_OrderBill.MBLNote
        txtSubOrderBillCode.Value = oOBL.Obj_OrderBill.SubOrderBillCode
        mtVessleNo.Value = oOBL.Obj_OrderBill.VessleNo
        txtVessleName.Value = oOBL.Obj_OrderBill.VessleName
        ' The numeric controls take Double, so the stored counts are converted with CDbl.
        nmContainerCount.Value = CDbl(oOBL.Obj_Sea.ContainerCount)
        nmQuantityCount.Value() = CDbl(oOBL.Obj_Quantity.QuantityCount)
        nmWeightCount.Value() = CDbl(oOBL.Obj_Quantity.WeightCount)
        nmVolumnCount.Value() = CDbl(oOBL.Obj_Quantity.VolumnCount)

        txtBLCode.Value = oHBL.Obj_HBill.BLCode
        mtMakingPersonNo.Value = oHBL.Obj_HBill.MakingPersonNo
        ' This assignment comes after the house bill's value, so the order bill's MakingPersonNo
        ' is the one displayed.
        mtMakingPersonNo.Value = oOBL.Obj_OrderBill.MakingPersonNo
        txtReferenceCode.Value = oHBL.Obj_HBill.ReferenceCode
        txtMBLCode.Value = oHBL.Obj_HBill.MBLCode
        mtLoadingPortNo.Value = oHBL.Obj_Port.LoadingPortNo
        mtDeliveryPortNo.Value = oHBL.Obj_Port.DeliveryPortNo
        mtPortRegionNo.Value = oOBL.Obj_Port.PortRegionNo
        txtDisChargePortName.Value = oOBL.Obj_DisVslvoyage.DischargePortName
        txtCargoName.Value = oHBL.Obj_CargoName.CargoName
        txtMark.Value = oHBL.Obj_CargoName.Mark
        '客户
        mtCustomerNo.Value = oHBL.Obj_Customer.CustomerNo
        mtSubCustomerNo.Value = oHBL.Obj_Customer.SubCustomerNo
        mtContactorNo.Value = oHBL.Obj_Customer.ContactorNo
        txtTel.Value = oHBL.Obj_Customer.Tel
        txtFax.Value = oHBL.Obj_Customer.Fax
        txtCustomerCode.Value = oHBL.Obj_Customer.CustomerCode
        txtAddress.Value = oHBL.Obj_Customer.Address

        txtPackage.Value = oHBL.Obj_Quantity.Package
        txtCargoNameC.Value = oHBL.Obj_Quantity.CargoNameC
        nmFeeWeightCount.Value() = CDbl(oHBL.Obj_Quantity.FeeWeightCount)

        '其他
        ctAsignType.Value = oHBL.Obj_Shipper.AsignType
        txtStockCode.Value = oHBL.Obj_Stock.StockCode

        txtClassNo.Value = oOBL.Obj_OrderBill.ClassNo
        mtStockCompanyNo.Value = oHBL.Obj_Stock.StockCompanyNo
        dtMakingDate.Value = oHBL.Obj_HBill.MakingDate
        mtSectionNo.Value = oOBL.Obj_OrderBill.SectionNo

        mtSalesNo.Value = oOBL.Obj_OrderBill.SalesNo
        dtShippingDate.Value = oOBL.Obj_OrderBill.ShippingDate
        mtOpNo.Value = oOBL.Obj_OrderBill.OPNo
        ctMBLDeliveryType.Value = oOBL.Obj_OrderBill.MBLDeliveryType

    End Sub

    ''' <summary>
    ''' Fields that exist on both records, such as ports, cargo name and mark, customer details,
    ''' CargoNameC, StockCompanyNo and the maker, are written to both objects so they stay in step.
    ''' BLCode, MBLCode and BLSalesNo go only to the house bill.
    ''' </summary>
    Private Sub SaveToObj()
        oHBL.Obj_Stock.StockCompanyNo = mtStockCompanyNo.Value

        ' The number control is converted to Decimal for the quantity field.
        oOBL.Obj_Quantity.QuantityCount = CDec(nmQuantityCount.Value())
        oOBL.Obj_OrderBill.OP1No = mtOP1No.Value
        oOBL.Obj_OrderBill.OP2No = txtOP2No.Value
        oOBL.Obj_OrderBill.OP3No = mtOP3No.Value
        oOBL.Obj_OrderBill.OP4No = txtOP4No.Value
        oOBL.Obj_OrderBill.OP5No = txtOP5No.Value
        oOBL.Obj_OrderBill.OrderBillCode = txtOrderBillCode.Value
        oOBL.Obj_OrderBill.OPNo = mtOpNo.Value
        oOBL.Obj_OrderBill.CarrierNo = mtCarrierNo.Value
        oOBL.Obj_OrderBill.Voyage = txtVoyage.Value
        oOBL.Obj_OrderBill.ShippingDate = dtShippingDate.Value

        oOBL.Obj_OrderBill.MBLNote = txtMBLNote.Value
        oOBL.Obj_OrderBill.SubOrderBillCode = txtSubOrderBillCode.Value
        oOBL.Obj_OrderBill.VessleNo = mtVessleNo.Value
        oOBL.Obj_OrderBill.VessleName = txtVessleName.Value
        oOBL.Obj_Port.PortRegionNo = mtPortRegionNo.Value

        oHBL.Obj_HBill.BLCode = txtBLCode.Value
        oHBL.Obj_HBill.MakingDate = dtMakingDate.Value
        oHBL.Obj_HBill.MakingPersonNo = mtMakingPersonNo.Value
        oOBL.Obj_OrderBill.MakingPersonNo = mtMakingPersonNo.Value

        oHBL.Obj_HBill.MBLCode = txtMBLCode.Value
        oHBL.Obj_HBill.BLSalesNo = mtSalesNo.Value
        oHBL.Obj_Port.LoadingPortNo = mtLoadingPortNo.Value
        oHBL.Obj_Port.DeliveryPortNo = mtDeliveryPortNo.Value
        oOBL.Obj_Port.LoadingPortNo = mtLoadingPortNo.Value
        oOBL.Obj_Port.DeliveryPortNo = mtDeliveryPortNo.Value

        oHBL.Obj_CargoName.CargoName = txtCargoName.Value
        oHBL.Obj_CargoName.Mark = txtMark.Value
        oOBL.Obj_CargoName.CargoName = txtCargoName.Value
        oOBL.Obj_CargoName.Mark = txtMark.Value

        oHBL.Obj_Customer.CustomerNo = mtCustomerNo.Value
        oHBL.Obj_Customer.ContactorNo = mtContactorNo.Value
        oHBL.Obj_Customer.Tel = txtTel.Value
        oHBL.Obj_Customer.Fax = txtFax.Value
        oHBL.Obj_Customer.CustomerCode = txtCustomerCode.Value

        oOBL.Obj_Customer.CustomerNo = mtCustomerNo.Value
        oOBL.Obj_Customer.ContactorNo = mtContactorNo.Value
        oOBL.Obj_Customer.Tel = txtTel.Value
        oOBL.Obj_Customer.Fax = txtFax.Value
        oOBL.Obj_Customer.CustomerCode = txtCustomerCode.Value

        oHBL.Obj_Quantity.CargoNameC = txtCargoNameC.Value
        oOBL.Obj_Quantity.CargoNameC() = txtCargoNameC.Value

        oOBL.Obj_Stock.StockCompanyNo = mtStockCompanyNo.Value
        oOBL.Obj_OrderBill.ClassNo = txtClassNo.Value
        oOBL.Obj_OrderBill.SectionNo = mtSectionNo.Value
        oOBL.Obj_OrderBill.SalesNo = mtSalesNo.Value
        oOBL.Obj_OrderBill.ShippingDate = dtShippingDate.Value
        oOBL.Obj_OrderBill.OPNo = mtOpNo.Value
        oOBL.Obj_OrderBill.MBLDeliveryType = ctMBLDeliveryType.Value
    End Sub

    ''' <summary>
    ''' Leaves every other control value in place as the template for a new order. It blanks the
    ''' order code, stamps operator and maker with login parameter 101 and the current time, and
    ''' sets CopyFlag so the next DoSave takes the add branch and issues a fresh number.
    ''' </summary>
    Private Function DoCopy() As Boolean
        '增加一张订单
        txtOrderBillCode.Value = ""
        mtOpNo.Value = G_objService.LG_GetParaStr(101)
        dtMakingDate.Value = Now()
        mtMakingPersonNo.Value = G_objService.LG_GetParaStr(101)
        ViewState("CopyFlag") = 1
        ' The save button is unlocked so the copy can be saved even when the source order had it
        ' locked.
        Call UnLockControl(BtnSave)
    End Function

    ''' <summary>
    ''' Both checks use privilege 1000102, one against the loaded order bill and one against the
    ''' form.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(1000102, oOBL.Obj_OrderBill)
        PageChkPrvForm(1000102)
        ' For example, with system value 3 at 0 and an order whose ObjStatus is 1, the code field
        ' is locked. With ObjStatus 0 it stays editable.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(3)) <= 0 And oOBL.Obj_OrderBill.ObjStatus <> 0 Then
            PageLockCtrl(txtOrderBillCode)
        End If
    End Sub

End Class
