Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CalvoBex
Imports AlleVel
Imports AWSvcMain
Imports BelneTo
Imports WelraVio
Imports DorneZo
Imports AWTruckMain
Imports AWSysPrevlige
Imports AWSysCOde
Imports AWSysSp
Imports Fennoza.SysInterface.SysBillCode
Partial Public Class WMSOBLRecTrans
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtOrderBillCode As WelraVio.CustomControls.CtlText
    Protected WithEvents txtCustomerCode As WelraVio.CustomControls.CtlText
    Protected WithEvents txtDRCode As WelraVio.CustomControls.CtlText
    Protected WithEvents ctStatusTruckFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents mtCustomerNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtBLSalesNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtOpNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtContactorNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtTel As WelraVio.CustomControls.CtlText
    Protected WithEvents txtFax As WelraVio.CustomControls.CtlText
    Protected WithEvents mtMakingPersonNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctAirSeaType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctVANtype As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctMstPayModeType As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtMakingDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents nmQuantityCount As WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmWeightCount As WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmVolumnCount As WelraVio.CustomControls.CtlNumber
    Protected WithEvents chkOperateType As WelraVio.CustomControls.CtlCheckList
    Protected WithEvents mtPackageNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtPackage As WelraVio.CustomControls.CtlText
    Protected WithEvents nmFeeWeightCount As WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctOBLVANtype As WelraVio.CustomControls.CtlConst
    Protected WithEvents mtSectionNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctOperateResult As WelraVio.CustomControls.CtlConst
    Protected WithEvents mtConsigneeNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtConsignee As WelraVio.CustomControls.CtlText
    Protected WithEvents mtConsigneePerson As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtConsigneeTel As WelraVio.CustomControls.CtlText
    Protected WithEvents txtConsigneeTax As WelraVio.CustomControls.CtlText
    Protected WithEvents nmNewWtCount As WelraVio.CustomControls.CtlNumber
    Protected WithEvents txtCargoNameC As WelraVio.CustomControls.CtlText
    Protected WithEvents mtStockCompanyNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtLoadingProvinceNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtDeliveryProvinceNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtLoadingCityNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtLoadingAreaNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtDeliveryCityNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtDeliveryAreaNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtLoadingDestination As WelraVio.CustomControls.CtlText
    Protected WithEvents txtDeliveryDestination As WelraVio.CustomControls.CtlText
    Protected WithEvents mtTruckCompanyNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtLinerNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents nmDistantCount As WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctTruckCarType As WelraVio.CustomControls.CtlConst
    Protected WithEvents txtTruckCode As WelraVio.CustomControls.CtlText
    Protected WithEvents txtTruckDriverName As WelraVio.CustomControls.CtlText
    Protected WithEvents txtTruckCompanyFax As WelraVio.CustomControls.CtlText
    Protected WithEvents mtTruckCompanyContactNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtTruckCompanyTel As WelraVio.CustomControls.CtlText
    Protected WithEvents txtTruckCompanyEmail As WelraVio.CustomControls.CtlText
    Protected WithEvents dtShippingDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents dtArriveDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents ctTransferResult As WelraVio.CustomControls.CtlConst
    Protected WithEvents mtTrkResultPerSon As WelraVio.CustomControls.CtlMT
    Protected WithEvents dtOverDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents dtTrkResultDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents txtTrkResultNote As WelraVio.CustomControls.CtlText
    Protected WithEvents mtSendCompanyNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents dtSendBegDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents txtSendContactor As WelraVio.CustomControls.CtlText
    Protected WithEvents txtSendingAddress As WelraVio.CustomControls.CtlText
    Protected WithEvents txtSendTel As WelraVio.CustomControls.CtlText
    Protected WithEvents txtSendFax As WelraVio.CustomControls.CtlText
    Protected WithEvents mtCarrierNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtOrderAgentNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtAirAccCode As WelraVio.CustomControls.CtlText
    Protected WithEvents txtVoyage As WelraVio.CustomControls.CtlText
    Protected WithEvents dtOverPortDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents dtOverCustomDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents txtMBLNote As WelraVio.CustomControls.CtlText
    Protected WithEvents txtTrcMBadNote As WelraVio.CustomControls.CtlText
    Protected WithEvents txtOrderBillNote As WelraVio.CustomControls.CtlText
    Protected WithEvents CtlTabExt1 As WelraVio.CustomControls.CtlTabExt
    Protected WithEvents ctImExType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctStatusOrderBillType As WelraVio.CustomControls.CtlConst
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Holds the whole bill being edited, with the sub-objects the page reads and writes
    ''' (Obj_OrderBill, Obj_Quantity, Obj_Shipper, Obj_Customer, Obj_Port, Obj_Truck, Obj_Stock);
    ''' DoSave loads or clears it, SaveToObj fills it from the controls and ShowFrObj copies it
    ''' back.
    ''' </summary>
    Public oOBL As New AWSvcMain.SvcCBWholeBill
    ''' <summary>
    ''' Separate port record, loaded by the port ID found on oOBL.Obj_Port and saved after the bill,
    ''' so both saves in DoSave must run in that order.
    ''' </summary>
    Public oPort As New AWSvcMain.SvcOrderPort

    Public lOrderBillID As Integer
    
    ''' <summary>
    ''' Holds the MainKey request value in DoSave; a value above zero selects the edit path,
    ''' anything else the create path.
    ''' </summary>
    Public lMainKey As String
    Public lOBLInnerType As Integer
    Public strDepartmentNo As String
    Public lOpType As Integer
    
    ''' <summary>
    ''' These three are filled from the request at the start of every DoSave call, so they carry the
    ''' values of the current postback only.
    ''' </summary>
    Public lTrkCarBillID As String
    Public lType As Integer
    Public lTruckBillID As Integer

    ''' <summary>
    ''' Page_Load is attached here with AddHandler rather than through a Handles clause, so it runs
    ''' for every request on this page.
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
        oPort.SetService(G_objService)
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
    ''' The save button posts back and runs DoSave; the Boolean it returns is not looked at here.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean
        ' Request(...) searches the query string, form, cookies and server variables, and SB_MyVal
        ' turns each result into a number before it is stored.
        lType = G_objService.SB_MyVal(Request("Type"))
        lTrkCarBillID = G_objService.SB_MyVal(Request("TrkCarBillID"))
        lTruckBillID = G_objService.SB_MyVal(Request("TruckBillID"))
        ' DoCopy sets this ViewState marker to 1; it is reset to 0 here, so it is consumed by the
        ' first save after a copy.
        Dim lTempCopyFlag As Integer = G_objService.SB_MyVal(Me.ViewState("CopyFlag"))
        If lTempCopyFlag > 0 Then
            lMainKey = -1
            Me.ViewState("CopyFlag") = 0
        End If
        ' Unless a copy is pending, this value picks the branch: MainKey=25 loads bill 25 and
        ' updates it, while 0 or a missing key creates a new bill.
        If lTempCopyFlag <= 0 Then lMainKey = G_objService.SB_MyVal(Request("MainKey"))
        If lMainKey > 0 Then
            ' If the bill or its port fails to load, nothing is saved and a load error message
            ' is set.
            If oOBL.LoadFromDB(lMainKey) Then
                ' The port is loaded by the ID stored on the bill just loaded, so edits go to the
                ' port row already linked to this bill.
                If oPort.LoadFromDB(oOBL.Obj_Port.OrderPortID) Then
                    ' SaveToObj runs after both loads so that page values overwrite the stored
                    ' ones while fields the page does not touch keep their database values.
                    SaveToObj()
                    If oOBL.SaveToDB() = True Then
                        ' The port is saved only after the bill save returns True, so a failed
                        ' bill save leaves the port row unchanged.
                        If oPort.SaveToDB(-1, -1) Then
                            ' Only the edit path records Modified in ViewState here; the create
                            ' path below relies on PageAfterSaveInit alone.
                            Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.Objstatus_Modified
                            ' PageAfterSaveInit receives the bill ID, the port ID and 0, taken
                            ' from the objects after a successful save.
                            Call PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, oPort.OrderPortID, 0)
                        Else
                            m_strErrorMsg = "Save Data Error!" & oPort.ErrorMessage
                        End If
                    Else
                        m_strErrorMsg = "Save Data But Load Error!" & oOBL.ErrorMessage
                        ' The bill's error text goes to m_strErrorMsg and is also written straight
                        ' into the response.
                        Response.Write(oOBL.ErrorMessage)

                    End If
                Else
                    m_strErrorMsg = "Load Data Error!" & oPort.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Load Data Error!" & oOBL.ErrorMessage
            End If
        Else

            ' Both objects are reset before the defaults below are applied, so no values remain
            ' from an earlier load on the same instance.
            oOBL.ClearData()
            oPort.ClearData(False)
            ' ShippingDate, MakingDate, MakingPersonNo and Voyage set here are overwritten by
            ' SaveToObj with the page values. OBLInnerType, WholePartType, SysFlowAtt and
            ' DepartmentNo are not overwritten.
            oOBL.Obj_OrderBill.ShippingDate = Now
            oOBL.Obj_OrderBill.AirSeaType = 1
            oOBL.Obj_OrderBill.ImExType = 0
            ' A request value of 0 is replaced by 1100 below; any other value, e.g. 1200, is kept
            ' as sent.
            oOBL.Obj_OrderBill.WholePartType = G_objService.SB_MyVal(Request("WholePartType"))
            oOBL.Obj_OrderBill.SysInitTruckBill = False
            If oOBL.Obj_OrderBill.WholePartType = 0 Then
                oOBL.Obj_OrderBill.WholePartType = 1100
            End If
            ' SysFlowAtt is computed from the defaults AirSeaType 1 and ImExType 0 set just above,
            ' before SaveToObj replaces AirSeaType with the page value, so the page selection does
            ' not change it here.
            oOBL.Obj_OrderBill.SysFlowAtt = modGlobal.GetImExHead(oOBL.Obj_OrderBill.AirSeaType, oOBL.Obj_OrderBill.ImExType)
            ' Parameter 101 is the same value DoCopy puts into the operator and maker controls.
            oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oOBL.Obj_OrderBill.MakingDate = Now()
            ' DepartmentNo must be set before SaveToObj, because SaveToObj copies it onto
            ' Obj_Truck.
            oOBL.Obj_OrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
            ' A new bill code is generated on every create; the empty second argument is passed as
            ' is.
            oOBL.Obj_OrderBill.OrderBillCode = G_objService.FL_GenerateFlowNo(70, "")
            ' The generated code must go into the textbox, because SaveToObj reads OrderBillCode
            ' back from txtOrderBillCode; without this line the code would be replaced by whatever
            ' the box held.
            txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
            oOBL.Obj_OrderBill.Voyage = ""
            oOBL.Obj_OrderBill.OBLInnerType = 182
            ' SysInitTruckBill is set to False above and to True here, so the bill is saved with
            ' True.
            oOBL.Obj_OrderBill.SysInitTruckBill = True
            SaveToObj()

            ' Only a failed bill save sets an error message on this path; a failed reload or port
            ' save leaves m_strErrorMsg unchanged.
            If oOBL.SaveToDB() = True Then
                ' Reloads by the ID that SaveToDB left on Obj_OrderBill, so Obj_Port carries the
                ' port ID stored with the new bill and oPort can be loaded from it.
                If oOBL.LoadFromDB(oOBL.Obj_OrderBill.OrderBillID) Then
                    If oPort.LoadFromDB(oOBL.Obj_Port.OrderPortID) Then
                        oPort.SaveToDB(-1, -1)
                    End If
                    If oPort.SaveToDB(-1, -1) = True Then
                        ' Writes the port ID back onto the SvcOrderBill row so the new bill points
                        ' at its port record; it runs only when this port save returns True.
                        G_objService.DB_ExecUpdateSQL("Update SvcOrderBill Set OrderPortID=" & oPort.OrderPortID & " Where OrderBillID=" & oOBL.Obj_OrderBill.OrderBillID, False)
                    End If
                End If
                ' Runs whenever the bill save succeeds, even if the reload fails, using whatever
                ' IDs the objects hold at that point.
                PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, oPort.OrderPortID, 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
            End If
        End If
    End Function
    ''' <summary>
    ''' Copies the bill's sub-objects into the controls, the reverse of SaveToObj. The load and
    ''' delivery places are read only from Obj_Port, although SaveToObj also writes them to
    ''' Obj_Truck.
    ''' </summary>
    Private Sub ShowFrObj()
        txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        txtDRCode.Value = oOBL.Obj_OrderBill.DRCode
        mtOpNo.Value = oOBL.Obj_OrderBill.OPNo
        mtSectionNo.Value = oOBL.Obj_OrderBill.SectionNo
        dtShippingDate.Value = oOBL.Obj_OrderBill.ShippingDate
        dtArriveDate.Value = oOBL.Obj_OrderBill.ArriveDate
        mtLinerNo.Value = oOBL.Obj_OrderBill.LinerNo
        mtOrderAgentNo.Value = oOBL.Obj_OrderBill.OrderAgentNo
        txtMBLNote.Value = oOBL.Obj_OrderBill.MBLNote
        nmQuantityCount.Value = oOBL.Obj_Quantity.QuantityCount
        nmWeightCount.Value = oOBL.Obj_Quantity.WeightCount
        nmVolumnCount.Value = oOBL.Obj_Quantity.VolumnCount
        ctMstPayModeType.Value = oOBL.Obj_OrderBill.MstPayModeType
        ctAirSeaType.Value = oOBL.Obj_OrderBill.AirSeaType
        ctOBLVANtype.Value = oOBL.Obj_OrderBill.VANType
        ctVANtype.Value = oOBL.Obj_OrderBill.MBLDeliveryType
        txtTrcMBadNote.Value = oOBL.Obj_OrderBill.TrcMBadNote
        mtConsigneePerson.Value = oOBL.Obj_Shipper.ConsigneePerson
        txtConsigneeTel.Value = oOBL.Obj_Shipper.ConsigneeTel
        txtConsigneeTax.Value = oOBL.Obj_Shipper.ConsigneeTax
        mtConsigneeNo.Value = oOBL.Obj_Shipper.ConsigneeNo
        txtConsignee.Value = oOBL.Obj_Shipper.Consignee
        nmNewWtCount.Value = oOBL.Obj_Quantity.NewWtCount

        mtCustomerNo.Value = oOBL.Obj_Customer.CustomerNo
        txtTel.Value = oOBL.Obj_Customer.Tel
        txtFax.Value = oOBL.Obj_Customer.Fax
        txtCustomerCode.Value = oOBL.Obj_Customer.CustomerCode
        mtContactorNo.Value = oOBL.Obj_Customer.ContactorNo
        dtMakingDate.Value = oOBL.Obj_OrderBill.MakingDate
        mtMakingPersonNo.Value = oOBL.Obj_OrderBill.MakingPersonNo

        mtCarrierNo.Value = oOBL.Obj_OrderBill.CarrierNo

        txtVoyage.Value = oOBL.Obj_OrderBill.Voyage
        mtBLSalesNo.Value = oOBL.Obj_OrderBill.SalesNo

        chkOperateType.Value = oOBL.Obj_OrderBill.OperateType
        ctOperateResult.Value = oOBL.Obj_OrderBill.OperateResult
        txtPackage.Value = oOBL.Obj_Quantity.Package
        txtCargoNameC.Value = oOBL.Obj_Quantity.CargoNameC
        nmFeeWeightCount.Value = oOBL.Obj_Quantity.FeeWeightCount

        'Port
        mtLoadingProvinceNo.Value = oOBL.Obj_Port.LoadProvinceNo
        mtLoadingCityNo.Value = oOBL.Obj_Port.LoadCityNo
        mtLoadingAreaNo.Value = oOBL.Obj_Port.LoadAreaNo
        ' The loading textbox shows the port's CargoSource; SaveToObj writes it back to
        ' CargoSource and to the truck's LoadingDestination.
        txtLoadingDestination.Value = oOBL.Obj_Port.CargoSource

        mtDeliveryProvinceNo.Value = oOBL.Obj_Port.DestProvinceNo
        mtDeliveryCityNo.Value = oOBL.Obj_Port.DestCityNo
        mtDeliveryAreaNo.Value = oOBL.Obj_Port.DestAreaNo
        txtDeliveryDestination.Value = oOBL.Obj_Port.Destination

        'Truck
        ctStatusTruckFlag.Value = oOBL.Obj_Truck.StatusTruckFlag
        txtOrderBillNote.Value = oOBL.Obj_OrderBill.OrderBillNote
        mtPackageNo.Value = oOBL.Obj_Quantity.PackageNo

        mtTruckCompanyNo.Value = oOBL.Obj_Truck.TruckCompanyNo
        mtTruckCompanyContactNo.Value = oOBL.Obj_Truck.TruckCompanyContactNo
        txtTruckCompanyTel.Value = oOBL.Obj_Truck.TruckCompanyTel
        txtTruckCompanyFax.Value = oOBL.Obj_Truck.TruckCompanyFax
        txtTruckCompanyEmail.Value = oOBL.Obj_Truck.TruckCompanyEmail
        nmDistantCount.Value = oOBL.Obj_Truck.DistantCount

        ctTransferResult.Value = oOBL.Obj_Truck.TransferResult
        mtTrkResultPerSon.Value = oOBL.Obj_Truck.TrkResultPerSon
        txtTrkResultNote.Value = oOBL.Obj_Truck.TrkResultNote
        dtTrkResultDate.Value = oOBL.Obj_Truck.TrkResultDate
        dtOverDate.Value = oOBL.Obj_Truck.OverDate
        mtSendCompanyNo.Value = oOBL.Obj_Truck.SendCompanyNo
        dtSendBegDate.Value = oOBL.Obj_Truck.SendBegDate
        txtSendContactor.Value = oOBL.Obj_Truck.SendContactor
        txtSendingAddress.Value = oOBL.Obj_Truck.SendingAddress
        txtSendTel.Value = oOBL.Obj_Truck.SendTel
        txtSendFax.Value = oOBL.Obj_Truck.SendFax
        ' Stock company comes from Obj_Stock, the only field here from that sub-object.
        mtStockCompanyNo.Value = oOBL.Obj_Stock.StockCompanyNo
        ctTruckCarType.Value = oOBL.Obj_Truck.TruckCarType
        txtTruckCode.Value = oOBL.Obj_Truck.TruckCode
    End Sub
    ''' <summary>
    ''' Copies every control into oOBL before a save. DoSave calls it after a load or after the
    ''' create defaults, so any object field set by both is decided by the page.
    ''' </summary>
    Private Sub SaveToObj()
        ' The bill code is taken from the textbox, so an existing bill's code follows the box
        ' unless PrvCheck has locked it.
        oOBL.Obj_OrderBill.OrderBillCode = txtOrderBillCode.Value
        oOBL.Obj_OrderBill.DRCode = txtDRCode.Value
        oOBL.Obj_OrderBill.OPNo = mtOpNo.Value
        oOBL.Obj_OrderBill.ShippingDate = dtShippingDate.Value
        oOBL.Obj_OrderBill.ArriveDate = dtArriveDate.Value
        oOBL.Obj_OrderBill.OperateResult = ctOperateResult.Value
        oOBL.Obj_OrderBill.LinerNo = mtLinerNo.Value
        oOBL.Obj_OrderBill.OrderAgentNo = mtOrderAgentNo.Value
        oOBL.Obj_OrderBill.MBLNote = txtMBLNote.Value
        oOBL.Obj_OrderBill.SalesNo = mtBLSalesNo.Value

        oOBL.Obj_Quantity.Package = txtPackage.Value
        oOBL.Obj_OrderBill.MstPayModeType = ctMstPayModeType.Value
        oOBL.Obj_OrderBill.AirSeaType = ctAirSeaType.Value
        oOBL.Obj_OrderBill.VANType = ctOBLVANtype.Value
        oOBL.Obj_OrderBill.MBLDeliveryType = ctVANtype.Value
        oOBL.Obj_OrderBill.TrcMBadNote = txtTrcMBadNote.Value
        oOBL.Obj_Quantity.NewWtCount = nmNewWtCount.Value
        oOBL.Obj_Shipper.ConsigneePerson = mtConsigneePerson.Value
        oOBL.Obj_Shipper.ConsigneeTel = txtConsigneeTel.Value
        oOBL.Obj_Shipper.ConsigneeTax = txtConsigneeTax.Value
        oOBL.Obj_Shipper.ConsigneeNo = mtConsigneeNo.Value
        oOBL.Obj_Shipper.Consignee = txtConsignee.Value
        oOBL.Obj_OrderBill.MakingDate = dtMakingDate.Value
        oOBL.Obj_OrderBill.MakingPersonNo = mtMakingPersonNo.Value
        oOBL.Obj_OrderBill.SectionNo = mtSectionNo.Value

        oOBL.Obj_Customer.CustomerNo = mtCustomerNo.Value
        oOBL.Obj_Customer.ContactorNo = mtContactorNo.Value
        oOBL.Obj_Customer.Tel = txtTel.Value
        oOBL.Obj_Customer.Fax = txtFax.Value
        oOBL.Obj_Customer.CustomerCode = txtCustomerCode.Value

        oOBL.Obj_Quantity.CargoNameC = txtCargoNameC.Value
        ' FeeWeightCount is written here on the quantity and again on the truck below, both from
        ' nmFeeWeightCount.
        oOBL.Obj_Quantity.FeeWeightCount = nmFeeWeightCount.Value

        'Port
        oOBL.Obj_Port.LoadProvinceNo = mtLoadingProvinceNo.Value
        oOBL.Obj_Port.LoadCityNo = mtLoadingCityNo.Value
        oOBL.Obj_Port.LoadAreaNo = mtLoadingAreaNo.Value
        ' The loading destination textbox feeds the port's CargoSource, not a field named like the
        ' control.
        oOBL.Obj_Port.CargoSource = txtLoadingDestination.Value

        oOBL.Obj_Port.DestProvinceNo = mtDeliveryProvinceNo.Value
        oOBL.Obj_Port.DestCityNo = mtDeliveryCityNo.Value
        oOBL.Obj_Port.DestAreaNo = mtDeliveryAreaNo.Value
        oOBL.Obj_Port.Destination = txtDeliveryDestination.Value

        'Truck
        oOBL.Obj_Truck.StatusTruckFlag = ctStatusTruckFlag.Value
        oOBL.Obj_OrderBill.OrderBillNote = txtOrderBillNote.Value
        oOBL.Obj_Quantity.PackageNo = mtPackageNo.Value
        oOBL.Obj_OrderBill.OperateType = chkOperateType.Value
        oOBL.Obj_OrderBill.CarrierNo = mtCarrierNo.Value
        oOBL.Obj_OrderBill.Voyage = txtVoyage.Value


        oOBL.Obj_Truck.TruckCompanyNo = mtTruckCompanyNo.Value
        oOBL.Obj_Truck.TruckCompanyContactNo = mtTruckCompanyContactNo.Value
        oOBL.Obj_Truck.TruckCompanyTel = txtTruckCompanyTel.Value
        oOBL.Obj_Truck.TruckCompanyFax = txtTruckCompanyFax.Value
        oOBL.Obj_Truck.TruckCompanyEmail = txtTruckCompanyEmail.Value
        oOBL.Obj_Truck.DistantCount = nmDistantCount.Value
        oOBL.Obj_Truck.TransferResult = ctTransferResult.Value
        oOBL.Obj_Truck.TrkResultPerSon = mtTrkResultPerSon.Value
        oOBL.Obj_Truck.TrkResultNote = txtTrkResultNote.Value
        oOBL.Obj_Truck.TrkResultDate = dtTrkResultDate.Value
        oOBL.Obj_Truck.OverDate = dtOverDate.Value
        oOBL.Obj_Truck.TruckCarType = ctTruckCarType.Value
        oOBL.Obj_Truck.TruckCode = txtTruckCode.Value
        ' The truck takes the bill's DepartmentNo, so it must already be set: by the loaded record
        ' when editing, or by the create defaults in DoSave.
        oOBL.Obj_Truck.DepartmentNo = oOBL.Obj_OrderBill.DepartmentNo
        ' The truck's maker and making date mirror the same controls used for the order bill.
        oOBL.Obj_Truck.MakingDate = dtMakingDate.Value
        oOBL.Obj_Truck.MakingPersonNo = mtMakingPersonNo.Value
        oOBL.Obj_Truck.StatusTruckFlag = ctStatusTruckFlag.Value
        oOBL.Obj_Truck.SendingAddress = txtSendingAddress.Value
        oOBL.Obj_Truck.SendCompanyNo = mtSendCompanyNo.Value
        oOBL.Obj_Truck.SendContactor = txtSendContactor.Value
        oOBL.Obj_Truck.SendTel = txtSendTel.Value
        oOBL.Obj_Truck.SendFax = txtSendFax.Value
        oOBL.Obj_Truck.SendBegDate = dtSendBegDate.Value

        ' The same load and delivery controls are written to both Obj_Port and Obj_Truck, so the
        ' two copies match after every save.
        oOBL.Obj_Truck.LoadingProvinceNo = mtLoadingProvinceNo.Value
        oOBL.Obj_Truck.LoadingCityNo = mtLoadingCityNo.Value
        oOBL.Obj_Truck.LoadingAreaNo = mtLoadingAreaNo.Value
        oOBL.Obj_Truck.LoadingDestination = txtLoadingDestination.Value

        oOBL.Obj_Truck.DeliveryProvinceNo = mtDeliveryProvinceNo.Value
        oOBL.Obj_Truck.DeliveryCityNo = mtDeliveryCityNo.Value
        oOBL.Obj_Truck.DeliveryAreaNo = mtDeliveryAreaNo.Value
        oOBL.Obj_Truck.DeliveryDestination = txtDeliveryDestination.Value

        ' The truck's weight, volume, quantity and fee weight mirror the cargo totals entered for
        ' the bill.
        oOBL.Obj_Truck.TrkWeightCount = nmWeightCount.Value
        oOBL.Obj_Truck.TrkVolumnCount = nmVolumnCount.Value
        oOBL.Obj_Truck.TrkQtyCount = nmQuantityCount.Value
        oOBL.Obj_Quantity.WeightCount = nmWeightCount.Value
        oOBL.Obj_Quantity.VolumnCount = nmVolumnCount.Value
        oOBL.Obj_Quantity.QuantityCount = nmQuantityCount.Value
        oOBL.Obj_Truck.FeeWeightCount = nmFeeWeightCount.Value
        oOBL.Obj_Stock.StockCompanyNo = mtStockCompanyNo.Value
    End Sub

    ''' <summary>
    ''' Prepares the shown bill to be saved as a copy. The codes are cleared, the operator and maker
    ''' are set from parameter 101 with the date set to now, the save button is unlocked and every
    ''' other control keeps its value.
    ''' </summary>
    Private Function DoCopy() As Boolean
        txtOrderBillCode.Value = ""
        txtDRCode.Value = ""
        mtOpNo.Value = G_objService.LG_GetParaStr(101)
        dtMakingDate.Value = Now
        mtMakingPersonNo.Value = G_objService.LG_GetParaStr(101)
        ' The marker is read and cleared by the next DoSave.
        Me.ViewState("CopyFlag") = 1
        Call UnLockControl(BtnSave)
    End Function

    ''' <summary>
    ''' Runs the object-level and form-level checks with the same ID 1000102, then decides whether
    ''' the bill code can be edited.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(1000102, oOBL.Obj_OrderBill)   '对象级权限检查函数
        PageChkPrvForm(1000102)
        ' The code box is locked only for a bill that is not empty when system value 3 is zero or
        ' less. For example, with value "0" and a loaded bill it is locked; with "1", or for a new
        ' empty bill, it stays editable. This matters because SaveToObj writes the box into
        ' OrderBillCode.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(3)) <= 0 And oOBL.Obj_OrderBill.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.Objstatus_Empty Then
            PageLockCtrl(txtOrderBillCode)
        End If
    End Sub
End Class
