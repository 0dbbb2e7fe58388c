Imports CalvoBex
Imports WelraVio.CustomControls
Imports Fennoza.AWSysScript
Imports Fennoza.AWSysPrevlige
Imports Fennoza.AWTruckMain

Partial Public Class TMSOrderRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The order bill aggregate the page edits. ShowFrObj copies its parts (Obj_OrderBill,
    ''' Obj_Customer, Obj_Shipper, Obj_Stock, Obj_Port, Obj_Quantity) into the controls, and
    ''' SaveToObj copies the controls back. On the edit path it is loaded from the database first,
    ''' so fields with no control on the form keep their stored values.
    ''' </summary>
    Public oOBL As New TrkOrderBill '控制主操作单
    Public oTrkCargoItem As New TrkCargoItem
    ''' <summary>
    ''' Holds the ten milestone nodes. ShowFrObj reads their flag, person, planned date and actual
    ''' date from here, and the insert path calls MakeEachSave on it with the new order bill ID.
    ''' </summary>
    Private oOBLNode As New SvcOrderNode
    Private oTrkTrace As New TrkTrace
    ''' <summary>
    ''' When greater than zero after a successful edit save, an access log row is written and the
    ''' Svcapplication row whose ApplicationID equals this value is stamped as confirmed. The
    ''' default of -1 skips both steps.
    ''' </summary>
    Public lFieldType As Integer = -1
    ''' <summary>
    ''' Stored as OMSLSOrderID on newly created orders and passed on as the OMSLSID parameter after
    ''' the insert. It stays -1 unless set elsewhere.
    ''' </summary>
    Private lMyOMSLSID As Integer = -1
    Private strLGPara As String = ""
    Private strTabInvisible As String = ""

    ''' <summary>
    ''' Page_Load is attached to the Load event in the constructor rather than through a Handles
    ''' clause, so it runs on every request, postbacks included.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the order bill, its nodes and trace to the service, takes FieldType and OMSLSID from the
    ''' request; the first request shows the stored order (by MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOBL.SetService(G_objService)
        oOBLNode.SetService(G_objService)
        oTrkTrace.SetService(G_objService)
        lFieldType = Val(Request.Item("FieldType"))
        If Val(Request.Item("OMSLSID")) > 0 Then lMyOMSLSID = Val(Request.Item("OMSLSID"))
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oOBL.LoadFromDB(m_lKeyID) Then
                    Dim dt As DataTable = G_objService.DB_ExecSelectSQLTable("select OrderNodeID from SvcOrderNode where OrderBillID=" & m_lKeyID, False)
                    If dt.Rows.Count > 0 Then
                        oOBLNode.LoadFromDB(CInt(dt.Rows(0).Item("OrderNodeID")))
                    End If
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oOBL.ErrorMessage
                End If
            Else
                ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        PrvCheck()
    End Sub

    Private Sub BtnNew_ServerClick(sender As Object, e As EventArgs) Handles BtnNew.ServerClick
        ' Starts a new order by redirecting to the same page with FatherKey=-1 and MatchIndex=-1
        ' instead of clearing the controls, so the blank form comes from a fresh request.
        Response.Redirect("../TMS/TMSOrderRec.aspx?FatherKey=-1&MatchIndex=-1")
    End Sub

    ''' <summary>
    ''' A positive m_lKeyID selects the update path; zero or negative selects the insert path. Both
    ''' paths copy the controls with SaveToObj, resolve CusAgentNo with MakeFeetemplate, and only
    ''' then call SaveToDB, so the fee template is taken from the posted values.
    ''' </summary>
    '受理(提交):订单状态改为受理,并记录跟踪
    Private Sub BtnCommit_ServerClick(sender As Object, e As EventArgs) Handles BtnCommit.ServerClick
        oOBL.SetService(G_objService)
        oTrkTrace.SetService(G_objService)
        If oOBL.MakeStatusCommit(Me.m_lKeyID, oTrkTrace) Then
            Me.m_strErrorMsg = "受理成功"
        Else
            Me.m_strErrorMsg = oOBL.ErrorMessage
        End If
    End Sub

    '推送:按运单推送的做法经接口推送订单
    Private Sub BtnOrderPush_ServerClick(sender As Object, e As EventArgs) Handles BtnOrderPush.ServerClick
        Dim EDIIf As New Fennoza.SysInterface.EDIInterface
        Dim EDIReceiveMsg As New Fennoza.SysInterface.EDIReceive
        Dim EDIResultMsg As New Fennoza.SysInterface.EDIResult
        EDIIf.SetService(G_objService)
        EDIReceiveMsg.Method = "TMS.SetOrderbill"
        EDIReceiveMsg.KeyID = Me.m_lKeyID
        If EDIIf.EDIExecMethod(EDIReceiveMsg, EDIResultMsg) Then
            Me.m_strErrorMsg = "推送成功！"
        Else
            Me.m_strErrorMsg = "推送失败，" & EDIResultMsg.ErrorMessage
        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        ''保存的时候要区别主从字段！！
        If Me.m_lKeyID > 0 Then
            ' Loading before SaveToObj matters because SaveToObj overwrites only the mapped
            ' fields. If the load fails, nothing is saved and the error message carries the key.
            If oOBL.LoadFromDB(Me.m_lKeyID) Then
                SaveToObj()
                ' Only the latest-change stamps are set here. MakingDate and MakingPersonNo keep
                ' the values that were loaded.
                oOBL.Obj_OrderBill.LatestDate = Now()
                oOBL.Obj_OrderBill.LatestPersonNo = G_objService.LG_GetParaStr(101)

                '费用模板自动匹配
                MakeFeetemplate()

                If oOBL.SaveToDB() Then
                    ' Runs only after SaveToDB has succeeded, so a failed save never produces a
                    ' log row or a confirmation.
                    If Me.lFieldType > 0 Then
                        Dim oSysAccLog As New SysAccLog
                        oSysAccLog.SetService(G_objService)
                        oSysAccLog.OperateDate = Now()
                        oSysAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
                        ' Type 5000 is a fixed code, and OrderBillID ties the log row to this
                        ' order bill.
                        oSysAccLog.AccLogType = 5000
                        oSysAccLog.OperateNote = "货票提交修改操作"
                        oSysAccLog.OrderBillID = Me.m_lKeyID
                        If oSysAccLog.SaveToDB() Then

                            ' Runs only if the log row was saved. The person value has its single
                            ' quotes doubled so it fits inside the SQL literal, and confirmDate is
                            ' written as the string form of Now().
                            G_objService.DB_ExecUpdateSQL("Update Svcapplication set confirmPerSonNO='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "',confirmDate='" & Now() & "' where ApplicationID='" & Me.lFieldType & "'", False)

                        End If
                    End If
                    ' Records in ViewState that the object now matches the database. This is set
                    ' only on success.
                    Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.FromDB
                Else
                    ' ObjStatus is included in the message so it shows which save state the object
                    ' was in when the save failed.
                    Me.m_strErrorMsg = "objStatus=" & Convert.ToString(oOBL.ObjStatus) & "Save Data Error!" & oOBL.ErrorMessage
                End If
            Else
                Me.m_strErrorMsg = "Save Data But Load Error!" & oOBL.ErrorMessage & "Key=" & Me.m_lKeyID
            End If
        Else
            ' Insert path. SaveToObj fills the freshly constructed oOBL from the controls, and the
            ' creation-only fields are set afterwards so the form cannot supply them.
            SaveToObj()
            oOBL.Obj_OrderBill.MakingDate = Now()
            oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            ' These three classification values are fixed and assigned only at creation; the edit
            ' path never rewrites them.
            oOBL.Obj_OrderBill.OBLInnerType = 182
            oOBL.Obj_OrderBill.WholePartType = 1101
            oOBL.Obj_OrderBill.AirSeaType = 40
            ' The order code comes from the flow-number generator with key 1300. txtOrderBillCode
            ' is only displayed and is never read back by SaveToObj.
            oOBL.Obj_OrderBill.OrderBillCode = G_objService.FL_GenerateFlowNo(1300, "")
            oOBL.Obj_OrderBill.OMSLSOrderID = Me.lMyOMSLSID

            '费用模板自动匹配
            MakeFeetemplate()

            ' The follow-up calls read Obj_OrderBill.OrderBillID after SaveToDB, so they must stay
            ' after this call and inside its success branch.
            If oOBL.SaveToDB() Then
                ' Creates the milestone node record for the new order ID with the current time.
                oOBLNode.MakeEachSave(oOBL.Obj_OrderBill.OrderBillID, -1, 1, Now(), "")
                ' Creates the cargo item row for the new order ID.
                MakeTrkCargoItem(oOBL.Obj_OrderBill.OrderBillID)
                Me.m_strErrorMsg = "新增成功"
                ' The new ID and the OMSLSID parameter go to PageAfterSaveInit, so the page state
                ' after saving carries both.
                Me.PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "OMSLSID=" & Me.lMyOMSLSID, 0)
            Else
                Me.m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
            End If
        End If
    End Sub
    ''' <summary>
    ''' The mirror of SaveToObj: it fills every control from oOBL and oOBLNode. A new field needs a
    ''' line in both methods, or it will display without saving, or save from a blank control.
    ''' </summary>
    Private Sub ShowFrObj()
        ' Display only. The code is assigned once at creation, and SaveToObj never writes it back.
        txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        txtSubOderBillCode.Value = oOBL.Obj_OrderBill.SubOrderBillCode
        ' The customer code lives on Obj_Customer, not Obj_OrderBill.
        txtCustomerCode.Value = Me.oOBL.Obj_Customer.CustomerCode
        ctOrderBillStatusType.Value = oOBL.Obj_OrderBill.StatusOrderBillType
        mtClassNo.Value = Me.oOBL.Obj_OrderBill.ClassNo
        mtSubDepNo.Value = Me.oOBL.Obj_OrderBill.SubDepNo
        mtDepartmentNo.Value = Me.oOBL.Obj_OrderBill.DepartmentNo
        ctVANtype.Value = Me.oOBL.Obj_OrderBill.VANType
        mtCustomerNo.Value = Me.oOBL.Obj_Customer.CustomerNo
        mtSubCustomerNo.Value = Me.oOBL.Obj_Customer.SubCustomerNo
        mtContactor.Value = Me.oOBL.Obj_Customer.ContactorNo
        txtTel.Value = Me.oOBL.Obj_Customer.Tel
        txtFax.Value = Me.oOBL.Obj_Customer.Fax
        mtOpNo.Value = Me.oOBL.Obj_OrderBill.OPNo
        mtSectionNo.Value = Me.oOBL.Obj_OrderBill.SectionNo
        ctSubPayModeType.Value = Me.oOBL.Obj_OrderBill.SubPayModeType
        ctOperateType.Value = Me.oOBL.Obj_OrderBill.OperateType
        mtAgentNo.Value = Me.oOBL.Obj_OrderBill.AgentNo
        ctImExType.Value = Me.oOBL.Obj_OrderBill.ImExType
        CtlSingleType.Value = Me.oOBL.Obj_OrderBill.SingleType
        ' Shown here but not copied back by SaveToObj. CusAgentNo on the order is written only by
        ' the fee-template methods.
        mtCusAgentNo.Value = Me.oOBL.Obj_OrderBill.CusAgentNo


        txtVessleCode.Value = Me.oOBL.Obj_OrderBill.VessleCode
        mtOpWare.Value = Me.oOBL.Obj_OrderBill.OP1No
        clMBLDeliveryType.Value = Me.oOBL.Obj_OrderBill.MBLDeliveryType
        mtFixCarrierNo.Value = Me.oOBL.Obj_Customer.FixCarrierNo
        mtNotifier2.Value = Me.oOBL.Obj_Shipper.Notifier2
        dtArrivedate.Value = oOBL.Obj_OrderBill.ArriveDate
        dtTrcATDDate.Value = oOBL.Obj_OrderBill.TrcATDDate
        mtConsigneePNo.Value = oOBL.Obj_Customer.FixConsigneeNo
        mtShipperNo.Value = Me.oOBL.Obj_Shipper.ShipperNo
        ctFixDocType.Value = Me.oOBL.Obj_Customer.FixDocType
        dtFixShippingDate.Value = Me.oOBL.Obj_Customer.FixShippingDate
        txtShipperPersonNo.Value = oOBL.Obj_Shipper.ShipperPersonNo
        txtActShipperNo.Value = oOBL.Obj_Shipper.ActShipperNo
        txtShipperTel.Value = oOBL.Obj_Shipper.Shippertel
        txtShipperFax.Value = oOBL.Obj_Shipper.ShipperFax
        dtStockDate.Value = oOBL.Obj_Stock.StockDate
        mtLoadProvinceNo.Value = Me.oOBL.Obj_Port.LoadProvinceNo
        mtLoadCityNo.Value = Me.oOBL.Obj_Port.LoadCityNo
        mtLoadAreaNo.Value = Me.oOBL.Obj_Port.LoadAreaNo
        dtShippingDate.Value = Me.oOBL.Obj_OrderBill.ShippingDate
        txtShipper.Value = Me.oOBL.Obj_Shipper.Shipper
        txtStockNote.Value = Me.oOBL.Obj_Stock.StockNote
        dtArrivedate.Value = Me.oOBL.Obj_OrderBill.ArriveDate
        dtPortOverDate.Value = Me.oOBL.Obj_OrderBill.PortOverDate
        mtConsigneeNo.Value = Me.oOBL.Obj_Shipper.ConsigneeNo
        ctFixDocIndex.Value = Me.oOBL.Obj_Customer.FixDocIndex
        dtFixArriveDate.Value = Me.oOBL.Obj_Customer.FixArriveDate
        txtConsigneePerson.Value = Me.oOBL.Obj_Shipper.ConsigneePerson
        txtActConsigneeNo.Value = Me.oOBL.Obj_Shipper.ActConsigneeNo
        txtConsigneeTel.Value = Me.oOBL.Obj_Shipper.ConsigneeTel
        ' The consignee fax is kept in the ConsigneeTax property, and SaveToObj writes it back to
        ' the same property, so the pair stays consistent.
        txtConsigneeFax.Value = Me.oOBL.Obj_Shipper.ConsigneeTax
        dtStockOutDate.Value = Me.oOBL.Obj_Stock.StockOutDate
        mtDestProvinceNo.Value = Me.oOBL.Obj_Port.DestProvinceNo
        mtDestCityNo.Value = Me.oOBL.Obj_Port.DestCityNo
        mtDestAreaNo.Value = Me.oOBL.Obj_Port.DestAreaNo
        nmDebitCount.Value = Me.oOBL.Obj_Customer.DebitCount
        txtConsignee.Value = Me.oOBL.Obj_Shipper.Consignee
        txtMBLNote.Value = Me.oOBL.Obj_OrderBill.MBLNote
        mtCargoSource.Value = Me.oOBL.Obj_Port.CargoSource
        mtDestination.Value = Me.oOBL.Obj_Port.Destination
        nmCargoItemWT.Value = Me.oOBL.Obj_Quantity.WeightCount
        nmCargoItemQty.Value = Me.oOBL.Obj_Quantity.QuantityCount
        nmVolumnCount.Value = Me.oOBL.Obj_Quantity.VolumnCount
        nmNewWtCount.Value = Me.oOBL.Obj_Quantity.NewWtCount
        txtOrderBillNote.Value = Me.oOBL.Obj_OrderBill.OrderBillNote
        txtMBarCode.Value = Me.oOBL.Obj_OrderBill.MBarCode
        mtSalesNo.Value = Me.oOBL.Obj_OrderBill.SalesNo
        txtOrderAgentNo.Value = Me.oOBL.Obj_OrderBill.OrderAgentNo
        mtWebMBLPersonNo.Value = Me.oOBL.Obj_OrderBill.WebMBLPersonNo
        dtWebMBLDate.Value = Me.oOBL.Obj_OrderBill.WebMBLDate
        txtTrcMBadNote.Value = Me.oOBL.Obj_OrderBill.TrcMBadNote
        ctLockFeeFlag.Value = Me.oOBL.Obj_OrderBill.LockFeeFlag

        ' These node values come from oOBLNode, not oOBL. SaveToObj writes none of them back, so
        ' the save button does not persist node edits.
        ctOrderNode1Flag.Value = Me.oOBLNode.OrderNode1Flag
        mtOrderNode1PersonNo.Value = Me.oOBLNode.OrderNode1PersonNo
        dtOrderNode1Date.Value = Me.oOBLNode.OrderNode1Date
        ' Node 1's actual date uses OrderNodeActualDate, without the number that nodes 2 to 10
        ' carry.
        dtOrderNodeActualDate.Value = Me.oOBLNode.OrderNodeActualDate '转船实际日期

        ctOrderNode2Flag.Value = Me.oOBLNode.OrderNode2Flag
        mtOrderNode2PersonNo.Value = Me.oOBLNode.OrderNode2PersonNo
        dtOrderNode2Date.Value = Me.oOBLNode.OrderNode2Date
        dtOrderNode2ActualDate.Value = Me.oOBLNode.OrderNode2ActualDate

        ctOrderNode3Flag.Value = Me.oOBLNode.OrderNode3Flag
        mtOrderNode3PersonNo.Value = Me.oOBLNode.OrderNode3PersonNo
        dtOrderNode3Date.Value = Me.oOBLNode.OrderNode3Date
        dtOrderNode3ActualDate.Value = Me.oOBLNode.OrderNode3ActualDate

        ctOrderNode4Flag.Value = Me.oOBLNode.OrderNode4Flag
        mtOrderNode4PersonNo.Value = Me.oOBLNode.OrderNode4PersonNo
        dtOrderNode4Date.Value = Me.oOBLNode.OrderNode4Date
        dtOrderNode4ActualDate.Value = Me.oOBLNode.OrderNode4ActualDate

        ctOrderNode5Flag.Value = Me.oOBLNode.OrderNode5Flag
        mtOrderNode5PersonNo.Value = Me.oOBLNode.OrderNode5PersonNo
        dtOrderNode5Date.Value = Me.oOBLNode.OrderNode5Date
        dtOrderNode5ActualDate.Value = Me.oOBLNode.OrderNode5ActualDate

        ctOrderNode6Flag.Value = Me.oOBLNode.OrderNode6Flag
        mtOrderNode6PersonNo.Value = Me.oOBLNode.OrderNode6PersonNo
        dtOrderNode6Date.Value = Me.oOBLNode.OrderNode6Date
        dtOrderNode6ActualDate.Value = Me.oOBLNode.OrderNode6ActualDate

        ctOrderNode7Flag.Value = Me.oOBLNode.OrderNode7Flag
        mtOrderNode7PersonNo.Value = Me.oOBLNode.OrderNode7PersonNo
        dtOrderNode7Date.Value = Me.oOBLNode.OrderNode7Date
        dtOrderNode7ActualDate.Value = Me.oOBLNode.OrderNode7ActualDate

        ctOrderNode8Flag.Value = Me.oOBLNode.OrderNode8Flag
        mtOrderNode8PersonNo.Value = Me.oOBLNode.OrderNode8PersonNo
        dtOrderNode8Date.Value = Me.oOBLNode.OrderNode8Date
        dtOrderNode8ActualDate.Value = Me.oOBLNode.OrderNode8ActualDate

        ctOrderNode9Flag.Value = Me.oOBLNode.OrderNode9Flag
        mtOrderNode9PersonNo.Value = Me.oOBLNode.OrderNode9PersonNo
        dtOrderNode9Date.Value = Me.oOBLNode.OrderNode9Date
        dtOrderNode9ActualDate.Value = Me.oOBLNode.OrderNode9ActualDate

        ctOrderNode10Flag.Value = Me.oOBLNode.OrderNode10Flag
        mtOrderNode10PersonNo.Value = Me.oOBLNode.OrderNode10PersonNo
        dtOrderNode10Date.Value = Me.oOBLNode.OrderNode10Date
        dtOrderNode10ActualDate.Value = Me.oOBLNode.OrderNode10ActualDate
    End Sub
    ''' <summary>
    ''' Copies control values into the oOBL parts. It leaves OrderBillCode, CusAgentNo, the
    ''' creation-only fields and all node values untouched. On edit it must run after LoadFromDB,
    ''' and on insert before the creation fields are set.
    ''' </summary>
    Private Sub SaveToObj()
        ''创建或者进行单据的时候需要填入的一些客户的信息等,
        oOBL.Obj_Customer.FixConsigneeNo = mtConsigneePNo.Value
        oOBL.Obj_OrderBill.SectionNo = mtSectionNo.Value
        oOBL.Obj_OrderBill.SubOrderBillCode = Me.txtSubOderBillCode.Value
        Me.oOBL.Obj_Customer.CustomerCode = Me.txtCustomerCode.Value
        Me.oOBL.Obj_OrderBill.StatusOrderBillType = Me.ctOrderBillStatusType.Value
        oOBL.Obj_OrderBill.ClassNo = mtClassNo.Value
        oOBL.Obj_OrderBill.SubDepNo = mtSubDepNo.Value
        oOBL.Obj_OrderBill.DepartmentNo = mtDepartmentNo.Value
        oOBL.Obj_OrderBill.VANType = Me.ctVANtype.Value
        Me.oOBL.Obj_Customer.CustomerNo = Me.mtCustomerNo.Value
        Me.oOBL.Obj_Customer.SubCustomerNo = Me.mtSubCustomerNo.Value
        Me.oOBL.Obj_Customer.ContactorNo = Me.mtContactor.Value
        Me.oOBL.Obj_Customer.Tel = Me.txtTel.Value
        Me.oOBL.Obj_Customer.Fax = Me.txtFax.Value
        Me.oOBL.Obj_OrderBill.OPNo = Me.mtOpNo.Value
        Me.oOBL.Obj_OrderBill.SubPayModeType = Me.ctSubPayModeType.Value
        Me.oOBL.Obj_OrderBill.OperateType = Me.ctOperateType.Value
        Me.oOBL.Obj_OrderBill.AgentNo = Me.mtAgentNo.Value
        Me.oOBL.Obj_OrderBill.ImExType = Me.ctImExType.Value
        Me.oOBL.Obj_OrderBill.SingleType = Me.CtlSingleType.Value

        Me.oOBL.Obj_OrderBill.VessleCode = Me.txtVessleCode.Value
        Me.oOBL.Obj_OrderBill.OP1No = Me.mtOpWare.Value
        Me.oOBL.Obj_OrderBill.MBLDeliveryType = Me.clMBLDeliveryType.Value
        Me.oOBL.Obj_Customer.FixCarrierNo = Me.mtFixCarrierNo.Value
        Me.oOBL.Obj_Shipper.Notifier2 = Me.mtNotifier2.Value
        Me.oOBL.Obj_OrderBill.TrcATDDate = Me.dtTrcATDDate.Value
        oOBL.Obj_Shipper.ShipperNo = Me.mtShipperNo.Value
        Me.oOBL.Obj_Customer.FixDocType = Me.ctFixDocType.Value
        Me.oOBL.Obj_Customer.FixShippingDate = Me.dtFixShippingDate.Value
        Me.oOBL.Obj_Shipper.ShipperPersonNo = Me.txtShipperPersonNo.Value
        Me.oOBL.Obj_Shipper.ActShipperNo = Me.txtActShipperNo.Value
        Me.oOBL.Obj_Shipper.Shippertel = Me.txtShipperTel.Value
        Me.oOBL.Obj_Shipper.ShipperFax = Me.txtShipperFax.Value
        Me.oOBL.Obj_Stock.StockDate = Me.dtStockDate.Value
        Me.oOBL.Obj_Port.LoadProvinceNo = Me.mtLoadProvinceNo.Value
        Me.oOBL.Obj_Port.LoadCityNo = Me.mtLoadCityNo.Value
        Me.oOBL.Obj_Port.LoadAreaNo = Me.mtLoadAreaNo.Value
        Me.oOBL.Obj_OrderBill.ShippingDate = Me.dtShippingDate.Value
        Me.oOBL.Obj_Shipper.Shipper = Me.txtShipper.Value
        Me.oOBL.Obj_Stock.StockNote = Me.txtStockNote.Value
        Me.oOBL.Obj_OrderBill.ArriveDate = Me.dtArrivedate.Value
        Me.oOBL.Obj_OrderBill.PortOverDate = Me.dtPortOverDate.Value
        Me.oOBL.Obj_Shipper.ConsigneeNo = Me.mtConsigneeNo.Value
        Me.oOBL.Obj_Customer.FixDocIndex = Me.ctFixDocIndex.Value
        Me.oOBL.Obj_Customer.FixArriveDate = Me.dtFixArriveDate.Value
        Me.oOBL.Obj_Shipper.ConsigneePerson = Me.txtConsigneePerson.Value
        Me.oOBL.Obj_Shipper.ActConsigneeNo = Me.txtActConsigneeNo.Value
        Me.oOBL.Obj_Shipper.ConsigneeTel = Me.txtConsigneeTel.Value
        Me.oOBL.Obj_Shipper.ConsigneeTax = Me.txtConsigneeFax.Value
        Me.oOBL.Obj_Stock.StockOutDate = Me.dtStockOutDate.Value
        Me.oOBL.Obj_Port.DestProvinceNo = Me.mtDestProvinceNo.Value
        Me.oOBL.Obj_Port.DestCityNo = Me.mtDestCityNo.Value
        Me.oOBL.Obj_Port.DestAreaNo = Me.mtDestAreaNo.Value
        Me.oOBL.Obj_Customer.DebitCount = Me.nmDebitCount.Value
        Me.oOBL.Obj_Shipper.Consignee = Me.txtConsignee.Value
        Me.oOBL.Obj_OrderBill.MBLNote = Me.txtMBLNote.Value
        Me.oOBL.Obj_Port.CargoSource = Me.mtCargoSource.Value
        Me.oOBL.Obj_Port.Destination = Me.mtDestination.Value
        Me.oOBL.Obj_Quantity.WeightCount = Me.nmCargoItemWT.Value
        Me.oOBL.Obj_Quantity.QuantityCount = Me.nmCargoItemQty.Value
        Me.oOBL.Obj_Quantity.VolumnCount = Me.nmVolumnCount.Value
        Me.oOBL.Obj_Quantity.NewWtCount = Me.nmNewWtCount.Value
        Me.oOBL.Obj_OrderBill.OrderBillNote = Me.txtOrderBillNote.Value
        Me.oOBL.Obj_OrderBill.MBarCode = Me.txtMBarCode.Value
        Me.oOBL.Obj_OrderBill.SalesNo = Me.mtSalesNo.Value
        Me.oOBL.Obj_OrderBill.OrderAgentNo = Me.txtOrderAgentNo.Value
        Me.oOBL.Obj_OrderBill.WebMBLPersonNo = Me.mtWebMBLPersonNo.Value
        Me.oOBL.Obj_OrderBill.WebMBLDate = Me.dtWebMBLDate.Value
        Me.oOBL.Obj_OrderBill.TrcMBadNote = Me.txtTrcMBadNote.Value
        ' The lock-fee flag is taken from the form on every save, both insert and edit.
        Me.oOBL.Obj_OrderBill.LockFeeFlag = Me.ctLockFeeFlag.Value
    End Sub

    ''' <summary>
    ''' Looks up a fee group only when mtCusAgentNo is empty. It builds a route name from the
    ''' Chinese load-city name and the destination area or city name, then takes the FeeGroupNo for
    ''' this customer whose liner has that LinerNameC, ClassNo=2 and ValidFlag=1. The result,
    ''' possibly empty, is written to both the control and the order.
    ''' </summary>
    Private Sub getmtCusAgentNo()
        Dim strCusAgentNo As String
        strCusAgentNo = mtCusAgentNo.Value
        ' A value that is already filled in skips every query and passes unchanged to the final
        ' assignment.
        If strCusAgentNo.Length <= 0 Then
            Dim strSQL As String = "", dt As DataTable = Nothing, strLoadCityName As String = ""
            Dim strLoadAreaName As String = "", strDestCityName As String = "", strDestAreaName As String = ""
            Dim strCityName As String = "", nCityType As Integer = 0

            ''城市OR区县
            strSQL = "select CityNameC from MTCity where CityNo='" & Replace(Me.mtLoadCityNo.Value, "'", "''") & "'"
            dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            ' A code with no matching row leaves its name empty; only the first row is used.
            If dt.Rows.Count > 0 Then
                strLoadCityName = dt.Rows(0).Item("CityNameC")
            End If

            ''Area
            strSQL = "select AreaNameC from MTArea where AreaNo='" & Replace(Me.mtLoadAreaNo.Value, "'", "''") & "'"
            dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If dt.Rows.Count > 0 Then
                strLoadAreaName = dt.Rows(0).Item("AreaNameC")
            End If

            strSQL = "select CityNameC from MTCity where CityNo='" & Replace(Me.mtDestCityNo.Value, "'", "''") & "'"
            dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If dt.Rows.Count > 0 Then
                strDestCityName = dt.Rows(0).Item("CityNameC")
            End If
            strSQL = "select AreaNameC from MTArea where AreaNo='" & Replace(Me.mtDestAreaNo.Value, "'", "''") & "'"
            dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If dt.Rows.Count > 0 Then
                strDestAreaName = dt.Rows(0).Item("AreaNameC")
            End If

            ''这个是一个线路--->

            If strLoadCityName.Length > 0 Then
                ' Reached only when a load city name was found; otherwise the empty result is
                ' written back. A destination area is preferred over a destination city. For
                ' example, load city X with area Y gives route "X-Y" and type 1; without an area,
                ' destination city Z gives "X-Z" and type 2.
                If strDestAreaName.Length > 0 Then
                    strCityName = strLoadCityName & "-" & strDestAreaName
                    nCityType = 1 ''需要继续匹配一次的情况:兰州-鞍山 匹配兰州-鞍山市
                Else
                    strCityName = strLoadCityName & "-" & strDestCityName
                    nCityType = 2
                End If

                ' The subquery picks one LinerNo. If no liner matches, the comparison is with NULL
                ' and the outer query returns no rows, leaving the value empty.
                strSQL = "select FeeGroupNo from MTFeeGroup"
                strSQL += " where CustomerNo='" & Replace(Me.mtCustomerNo.Value, "'", "''") & "'"
                ''弄个线路ID
                strSQL += " and LinerNo=("
                strSQL += " select top 1 LinerNo from MTLiner where ClassNo=2 And ValidFlag=1 and LinerNameC ='" & Replace(strCityName, "'", "''") & "')"

                dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                If dt.Rows.Count > 0 Then
                    strCusAgentNo = dt.Rows(0).Item("FeeGroupNo")
                End If

                ' The retry happens only for type 1. It falls back from the area-based route to
                ' the load-city-to-destination-city route, while type 2 already used the city
                ' name.
                If strCusAgentNo.Length <= 0 Then
                    If nCityType = 1 Then
                        strSQL = "select FeeGroupNo from MTFeeGroup"
                        strSQL += " where CustomerNo='" & Replace(Me.mtCustomerNo.Value, "'", "''") & "'"
                        ''弄个线路ID
                        strSQL += " and LinerNo=("
                        ' Each name is escaped on its own, and the hyphen is joined outside the
                        ' escaping, which matches the route format built above.
                        strSQL += " select top 1 LinerNo from MTLiner where ClassNo=2 And ValidFlag=1 and LinerNameC ='" & Replace(strLoadCityName, "'", "''") & "-" & Replace(strDestCityName, "'", "''") & "')"

                        dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                        If dt.Rows.Count > 0 Then
                            strCusAgentNo = dt.Rows(0).Item("FeeGroupNo")
                        End If
                    End If

                End If

            End If


        End If
        ' Runs whether or not any lookup happened, so the control and the order always end up with
        ' the same value.
        mtCusAgentNo.Value = strCusAgentNo
        oOBL.Obj_OrderBill.CusAgentNo = strCusAgentNo
    End Sub

    ''这个函数是有费用的情况时候,禁止修正一些内容
    Private Sub PrvCheck()
        ' New orders (key ≤ 0) are never locked. For saved orders, any trktransbill row
        ' referencing this order bill locks the whole form.
        If Me.m_lKeyID > 0 Then
            Dim strSQL As String = " select * from trktransbill where orderbillid='" & Me.m_lKeyID & "'"
            Dim dt As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If dt.Rows.Count > 0 Then
                Me.PageLockForm()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Called on both save paths after SaveToObj. A non-empty mtCusAgentNo wins outright. Otherwise
    ''' it takes the first fee group with CreditDebitType 1 and FeeGroupType 3 whose non-empty
    ''' LinerNo equals the mtNotifier2 value, for the sub-customer.
    ''' </summary>
    '新订单生成一行货物(件数、重量取自订单)
    Private Sub MakeTrkCargoItem(ByVal lOrderBillID As Integer)
        oTrkCargoItem.SetService(G_objService)
        oTrkCargoItem.OrderBillID = lOrderBillID
        oTrkCargoItem.CargoItemQty = Me.nmCargoItemQty.Value
        oTrkCargoItem.CargoItemWT = Me.nmCargoItemWT.Value
        oTrkCargoItem.MakingDate = Now()
        oTrkCargoItem.MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Not oTrkCargoItem.SaveToDB() Then Me.m_strErrorMsg = oTrkCargoItem.ErrorMessage
    End Sub

    Private Sub MakeFeetemplate()

        '费用模板自动匹配
        Dim strCusAgentNo As String = mtCusAgentNo.Value
        If strCusAgentNo <> "" Then
            oOBL.Obj_OrderBill.CusAgentNo = strCusAgentNo
        Else
            ''就传统方式
            Dim strSQLT As String = "select  top 1 FeeGroupNo from  MTFeeGroup  where " & _
                                " CreditDebitType=1 and LinerNo<>''  and LinerNo='" & Replace(mtNotifier2.Value, "'", "''") & "' " & _
                         "and MTFeeGroup.FeeGroupType=3 And MTFeeGroup.CustomerNo='" & Replace(mtSubCustomerNo.Value, "'", "''") & "'"

            ' The new DataTable is simply replaced by the query result.
            Dim dtT As New DataTable()
            dtT = G_objService.DB_ExecSelectSQLTable(strSQLT, False)

            ' With no match, strCusAgentNo stays empty, so both the control and the order's
            ' CusAgentNo are set to an empty string.
            If dtT.Rows.Count > 0 Then
                ' Reads the first column by position and trims it.
                strCusAgentNo = Trim(dtT.Rows(0).Item(0).ToString)
            End If

            mtCusAgentNo.Value = strCusAgentNo
            oOBL.Obj_OrderBill.CusAgentNo = strCusAgentNo
        End If
    End Sub
    ''' <summary>
    ''' Fills CusAgentNo only when the order's value is empty. It mirrors the fallback in
    ''' MakeFeetemplate but matches on mtCustomerNo instead of the sub-customer and has no
    ''' LinerNo&lt;&gt;'' test. With no match, CusAgentNo is left as it was.
    ''' </summary>
    Private Sub MakeOrderLinerFee()
        '费用模板自动匹配
        Dim strSql As String = ""
        Dim dt As DataTable = Nothing
        If oOBL.Obj_OrderBill.CusAgentNo.Length <= 0 Then
            strSql = ""
            ' The vbCrLf and vbTab pieces only lay out the SQL text and do not change the query.
            strSql &= vbCrLf & "Select"
            strSql &= vbCrLf & vbTab & "Top 1 FeeGroupNo"
            strSql &= vbCrLf & "From "
            strSql &= vbCrLf & vbTab & "MTFeeGroup"
            strSql &= vbCrLf & "Where "
            strSql &= vbCrLf & "    CreditDebitType=1 and FeeGroupType=3 And "
            strSql &= vbCrLf & vbTab & "CustomerNo='" & Replace(Me.mtCustomerNo.Value, "'", "''") & "' "
            strSql &= vbCrLf & vbTab & "And LinerNo='" & Replace(Me.mtNotifier2.Value, "'", "''") & "'"


            dt = G_objService.DB_ExecSelectSQLTable(strSql, False)
            If dt.Rows.Count > 0 Then
                ' Only the first row is used, trimmed through SB_MyTrim before it is stored.
                oOBL.Obj_OrderBill.CusAgentNo = G_objService.SB_MyTrim(dt.Rows(0).Item("FeeGroupNo"))
            End If
        End If
    End Sub

End Class
