''' <summary>
''' Page code-behind for one logistics booking order. The order lives in oOMSLS: ShowFrObj copies
''' its fields into the form controls, SaveToObj copies them back, and PrvCheck runs the rights
''' check against it.
''' </summary>
Public Class LogisticsBookingRec
    Inherits WelraVio.SysPageBase
    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' The order behind the form, created fresh with each page instance. ShowFrObj reads from it,
    ''' SaveToObj writes to it, and PrvCheck hands it to the base page's rights check, so all three
    ''' must see the same object.
    ''' </summary>
    Protected oOMSLS As New DorneZo.OMSLSOrder
    Public oHBL As New DorneZo.SvcCBPartBill
    ''' <summary>
    ''' Key of the order shown on the page. The copy button acts only when this is greater than
    ''' zero; zero or a negative value counts as no saved order.
    ''' </summary>
    Public lMainKey As Integer
    Public lOldKey As Integer
    Public strCheckForm As String

    ''' <summary>
    ''' Page_Load is attached here with AddHandler rather than a Handles clause. Giving it a Handles
    ''' MyBase.Load clause as well would make it run twice per request.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOMSLS.SetService(G_objService)
        lMainKey = CInt(G_objService.SB_MyVal(Request("MainKey")))
        lOldKey = CInt(G_objService.SB_MyVal(Request("OldKey")))
        If Not IsPostBack Then
            If lMainKey > 0 Or lOldKey > 0 Then
                If oOMSLS.LoadFromDB(If(lMainKey > 0, lMainKey, lOldKey)) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oOMSLS.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        Call PrvCheck()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs at Init, before Load, and calls InitializeComponent, whose body is empty.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是 Web 窗体设计器所必需的。
        InitializeComponent()
    End Sub



    ''' <summary>
    ''' The save button runs DoSave, so all save logic stays in that one method.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub


    ''' <summary>
    ''' Opens a copy of the current order by reloading this same page in a new window, with the
    ''' current key passed as OldKey. The script is written straight into the response, so it runs
    ''' when the browser loads the returned page.
    ''' </summary>
    Private Sub BtnCopy_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCopy.ServerClick
        If lMainKey > 0 Then
            Response.Write("<script>window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(Request.Url.GetLeftPart(UriPartial.Path).ToString) & "?OldKey=" & lMainKey & "',"","");</script>")
        Else
            ' With no positive key the browser only shows an alert that the primary key value does
            ' not exist, and nothing is opened.
            Response.Write("<script>alert('主键值不存在!');</script>")
        End If
    End Sub

    ''' <summary>
    ''' Fills every form control from oOMSLS, so the object must already hold the order's values
    ''' before this runs. Each field maps one-to-one to a control of the matching kind: text, lookup
    ''' (mt), constant list (ct), date, number or check list.
    ''' </summary>
    Private Sub ShowFrObj()
        ' Only a stored value of exactly 1 ticks a box. A value of 0, 2 or anything else leaves it
        ' clear, and the next save then writes 0.
        isTruck.Checked = IIf(oOMSLS.isTruck = 1, True, False)
        isAbroadTruck.Checked = IIf(oOMSLS.isAbroadTruck = 1, True, False)
        isStock.Checked = IIf(oOMSLS.isStock = 1, True, False)
        isDanger.Checked = IIf(oOMSLS.isDanger = 1, True, False)
        isCon.Checked = IIf(oOMSLS.isCon = 1, True, False)

        txtShiprevotionNo.Value = oOMSLS.ShiprevotionNo
        txtLSOrderCode.Value = oOMSLS.LSOrderCode
        txtPOSONo.Value = oOMSLS.POSONo
        mtMakingPersonNo.Value = oOMSLS.MakingPersonNo
        mtOPDep1No.Value = oOMSLS.OPDep1No
        dtMakingDate.Value = oOMSLS.MakingDate
        mtCustomerNo.Value = oOMSLS.CustomerNo
        dtDeliveryDate.Value = oOMSLS.DeliveryDate
        mtAgentNo.Value = oOMSLS.AgentNO
        mtContactor.Value = oOMSLS.Contactor
        txtTel.Value = oOMSLS.Tel
        txtFax.Value = oOMSLS.Fax
        txtMail.Value = oOMSLS.Mail
        mtContactor1.Value = oOMSLS.Contactor1
        txtTel1.Value = oOMSLS.Tel1
        txtFax1.Value = oOMSLS.Fax1
        txtMail1.Value = oOMSLS.Mail1
        mtContactor2.Value = oOMSLS.Contactor2
        txtTel2.Value = oOMSLS.Tel2
        txtFax2.Value = oOMSLS.Fax2
        txtMail2.Value = oOMSLS.Mail2
        ctAirSeaType.Value = oOMSLS.AirSeaType
        ctImExType.Value = oOMSLS.ImExType
        ctCargoType.Value = oOMSLS.CargoType
        ctAsignType.Value = oOMSLS.AsignType
        ' The order's ActShipperNo goes to two controls, this one and ActShipperNo further down,
        ' so both start with the same value.
        mtActShipperNo.Value = oOMSLS.ActShipperNo
        ViewState("ActShipperNo") = oOMSLS.ActShipperNo
        ctArrCargoType.Value = oOMSLS.ArrCargoType
        mtLodportNo.Value = oOMSLS.LodportNo
        CtTransType.Value = oOMSLS.TransType
        mtMiddlePortNo.Value = oOMSLS.MiddlePortNo
        mtDevportNo.Value = oOMSLS.DevportNo
        ctLineFlag.Value = oOMSLS.LineFlag
        dtETDDate.Value = oOMSLS.ETDDate
        dtETADate.Value = oOMSLS.ETADate
        ctInsurance.Value = oOMSLS.Insurance
        mtOPSessionNo.Value = oOMSLS.OPSessionNo
        nmQtyCount.Value = oOMSLS.QtyCount
        nmWeightCount.Value = oOMSLS.WeightCount
        nmVolCount.Value = oOMSLS.VolCount
        nmSmallNum.Value = oOMSLS.SmallNum
        mtLSOPNo.Value = oOMSLS.LSOPNo
        mtSalesNo.Value = oOMSLS.SalesNo
        mtDepartmentNo.Value = oOMSLS.DepartmentNo
        mtOPDepNo.Value = oOMSLS.OPDepNo
        ctHBLPayType.Value = oOMSLS.HBLPayType
        ctHMstPayModeType.Value = oOMSLS.HMstPayModeType
        ctTradeModeType.Value = oOMSLS.TradeModeType
        txtTepNote.Value = oOMSLS.TepNote
        ctRadomFileFlag.Value = oOMSLS.RadomFileFlag
        ctCustomType.Value = oOMSLS.CustomType
        ctOverType.Value = oOMSLS.OverType
        mtPackageNo.Value = oOMSLS.PackageNo
        txtCustomsNote.Value = oOMSLS.CustomsNote
        txtTrkNote.Value = oOMSLS.TrkNote
        txtWMSNote.Value = oOMSLS.WMSNote
        txtBookingNote.Value = oOMSLS.BookingNote
        txtOPNote.Value = oOMSLS.OPNote
        txtPerSize.Value = oOMSLS.PerSize
        ctSupplyType.Value = oOMSLS.SupplyType
        ctSuperFlag.Value = oOMSLS.SuperFlag
        mtOPDep1No.Value = oOMSLS.OPDep1No

        chkObjTypeIdx.Value = oOMSLS.chkObjTypeIdx
        chkRadomFile.Value = oOMSLS.RadomFile
        mtHOPNo.Value = oOMSLS.HOPNo
        txtCustomerCode.Value = oOMSLS.CustomerCode
        ctFCLFlag.Value = oOMSLS.FCLFlag
        ctOMSTransModeType.Value = oOMSLS.OMSTransModeType
        mtSmallPackageNo.Value = oOMSLS.SmallPackageNo
        mtConsigneeNo.Value = oOMSLS.ConsigneeNo
        mtShipperAddress.Value = oOMSLS.ShipperAddress
        txtConsignee.Value = oOMSLS.Consignee
        txtActShipperAddress.Value = oOMSLS.ActShipperAddress
        mtShipperNo.Value = oOMSLS.ShipperNo
        ' Second control bound to the same ActShipperNo field as mtActShipperNo. SaveToObj reads
        ' both back.
        ActShipperNo.Value = oOMSLS.ActShipperNo
        txtConsigneeAddress.Value = oOMSLS.ConsigneeAddress
        txtActConsigneeAddress.Value = oOMSLS.ActConsigneeAddress
        mtNotifier.Value = oOMSLS.Notifier
        mtActNotifierNo.Value = oOMSLS.ActNotifierNo
        txtNotifierAddress.Value = oOMSLS.NotifierAddress
        txtActNotifierAddress.Value = oOMSLS.ActNotifierAddress
    End Sub

    ''' <summary>
    ''' Reverse of ShowFrObj: copies every control into oOMSLS so the object holds the user's edits.
    ''' It does not persist anything by itself.
    ''' </summary>
    Private Sub SaveToObj()

        ' Check boxes are stored as 1 when ticked and 0 when clear, matching the test for 1 in
        ' ShowFrObj.
        oOMSLS.isTruck = IIf(isTruck.Checked, 1, 0)
        oOMSLS.isAbroadTruck = IIf(isAbroadTruck.Checked, 1, 0)
        oOMSLS.isStock = IIf(isStock.Checked, 1, 0)
        oOMSLS.isDanger = IIf(isDanger.Checked, 1, 0)
        oOMSLS.isCon = IIf(isCon.Checked, 1, 0)
        oOMSLS.ShiprevotionNo = txtShiprevotionNo.Value
        oOMSLS.LSOrderCode = txtLSOrderCode.Value
        oOMSLS.MakingPersonNo = mtMakingPersonNo.Value
        oOMSLS.MakingDate = dtMakingDate.Value
        oOMSLS.OPDep1No = mtOPDep1No.Value
        oOMSLS.TransType = CtTransType.Value
        oOMSLS.CustomerNo = mtCustomerNo.Value
        oOMSLS.DeliveryDate = dtDeliveryDate.Value
        oOMSLS.AgentNO = mtAgentNo.Value
        oOMSLS.Contactor = mtContactor.Value
        oOMSLS.Tel = txtTel.Value
        oOMSLS.Fax = txtFax.Value
        oOMSLS.Mail = txtMail.Value
        oOMSLS.Contactor1 = mtContactor1.Value
        oOMSLS.Tel1 = txtTel1.Value
        oOMSLS.Fax1 = txtFax1.Value
        oOMSLS.Mail1 = txtMail1.Value
        oOMSLS.Contactor2 = mtContactor2.Value
        oOMSLS.Tel2 = txtTel2.Value
        oOMSLS.Fax2 = txtFax2.Value
        oOMSLS.Mail2 = txtMail2.Value
        oOMSLS.AirSeaType = ctAirSeaType.Value
        oOMSLS.ImExType = ctImExType.Value
        oOMSLS.CargoType = ctCargoType.Value
        oOMSLS.AsignType = ctAsignType.Value
        ' This value is overwritten further down by the ActShipperNo control only when that control
        ' no longer holds the value last shown.
        oOMSLS.ActShipperNo = mtActShipperNo.Value
        oOMSLS.ArrCargoType = ctArrCargoType.Value
        oOMSLS.LodportNo = mtLodportNo.Value
        oOMSLS.MiddlePortNo = mtMiddlePortNo.Value
        oOMSLS.DevportNo = mtDevportNo.Value
        oOMSLS.LineFlag = ctLineFlag.Value
        oOMSLS.ETDDate = dtETDDate.Value
        oOMSLS.ETADate = dtETADate.Value
        oOMSLS.Insurance = ctInsurance.Value
        oOMSLS.OPSessionNo = mtOPSessionNo.Value

        ' Cargo quantity, weight, volume and small-piece count are copied as the number controls
        ' give them, with no range or zero check here.
        oOMSLS.QtyCount = nmQtyCount.Value
        oOMSLS.WeightCount = nmWeightCount.Value
        oOMSLS.VolCount = nmVolCount.Value
        oOMSLS.SmallNum = nmSmallNum.Value
        oOMSLS.LSOPNo = mtLSOPNo.Value
        oOMSLS.SalesNo = mtSalesNo.Value
        oOMSLS.DepartmentNo = mtDepartmentNo.Value
        oOMSLS.OPDepNo = mtOPDepNo.Value
        oOMSLS.HBLPayType = ctHBLPayType.Value
        oOMSLS.HMstPayModeType = ctHMstPayModeType.Value
        oOMSLS.TradeModeType = ctTradeModeType.Value
        oOMSLS.TepNote = txtTepNote.Value
        oOMSLS.RadomFileFlag = ctRadomFileFlag.Value
        oOMSLS.CustomType = ctCustomType.Value
        oOMSLS.OverType = ctOverType.Value
        oOMSLS.PackageNo = mtPackageNo.Value
        oOMSLS.CustomsNote = txtCustomsNote.Value
        oOMSLS.TrkNote = txtTrkNote.Value
        oOMSLS.WMSNote = txtWMSNote.Value
        oOMSLS.BookingNote = txtBookingNote.Value
        oOMSLS.OPNote = txtOPNote.Value
        oOMSLS.PerSize = txtPerSize.Value
        oOMSLS.SupplyType = ctSupplyType.Value
        oOMSLS.SuperFlag = ctSuperFlag.Value
        oOMSLS.OPDep1No = mtOPDep1No.Value
        oOMSLS.chkObjTypeIdx = chkObjTypeIdx.Value
        oOMSLS.RadomFile = chkRadomFile.Value
        oOMSLS.HOPNo = mtHOPNo.Value
        oOMSLS.CustomerCode = txtCustomerCode.Value
        oOMSLS.FCLFlag = ctFCLFlag.Value
        oOMSLS.OMSTransModeType = ctOMSTransModeType.Value
        oOMSLS.SmallPackageNo = mtSmallPackageNo.Value
        oOMSLS.ConsigneeNo = mtConsigneeNo.Value
        oOMSLS.ShipperAddress = mtShipperAddress.Value
        oOMSLS.Consignee = txtConsignee.Value
        oOMSLS.ActShipperAddress = txtActShipperAddress.Value
        oOMSLS.ShipperNo = mtShipperNo.Value
        ' Assigned after mtActShipperNo, so this control decides the saved ActShipperNo when it was
        ' changed from the value last shown; otherwise the mtActShipperNo value is kept.
        If CStr(ActShipperNo.Value) <> CStr(ViewState("ActShipperNo")) Then
            oOMSLS.ActShipperNo = ActShipperNo.Value
        End If
        oOMSLS.ConsigneeAddress = txtConsigneeAddress.Value
        oOMSLS.ActConsigneeAddress = txtActConsigneeAddress.Value
        oOMSLS.Notifier = mtNotifier.Value
        oOMSLS.ActNotifierNo = mtActNotifierNo.Value
        oOMSLS.NotifierAddress = txtNotifierAddress.Value
        oOMSLS.ActNotifierAddress = txtActNotifierAddress.Value
    End Sub

    ''' <summary>
    ''' Hands the fixed code 70101 and the current order to the base page's PageChkPrvObject. Any
    ''' result or refusal comes from that call, not from this method.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(70101, oOMSLS)
    End Sub

    Private Function DoSave() As Boolean
        oOMSLS.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oOMSLS.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oOMSLS.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oOMSLS.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oOMSLS.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oOMSLS.OMSLSOrderID)
        Return True
    End Function
End Class
