Option Strict Off
Option Explicit On
Imports System.Web.UI
Partial Class FMSMBLAIRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the bill being worked on and its parts (order bill, ports, shipper, sub and package
    ''' quantities); ShowFrObj and SaveToObj copy between these parts and the controls, and a new
    ''' instance is built on every request, so only the controls and ViewState carry data across a
    ''' postback.
    ''' </summary>
    Public oOBL As New DorneZo.SvcCBWholeBill
    Public oBLL As New DorneZo.SvcOrderBill
    ''' <summary>
    ''' Only its OPDepNo is used here, passed to and from mtOPDepNo by ShowFrObj and SaveToObj.
    ''' </summary>
    Public HBL As New DorneZo.SvcHBill
    ''' <summary>
    ''' Key of the bill to copy from, taken from the OldKey request value; above zero it fills the
    ''' form from that bill on first load.
    ''' </summary>
    Public lOldKey As Integer
    ''' <summary>
    ''' Key of the bill being edited; zero selects the add-new path both on first load and in
    ''' DoSave.
    ''' </summary>
    Public lMainKey As Integer
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SQLstr As String
        Dim rs1 As ADODB.Recordset

        ' The service must be set before LoadFromDB is called below.
        oOBL.SetService(G_objService)
        ' Both keys are read again on every request, so a postback keeps its mode only while the
        ' URL still carries them.
        lMainKey = G_objService.SB_MyVal(Request("MainKey"))
        lOldKey = G_objService.SB_MyVal(Request("OldKey"))
        If Not IsPostBack Then


            If lMainKey > 0 Then

                If oOBL.LoadFromDB(lMainKey) Then
                    ' The timestamp from first load is kept so DoSave can refuse a save if the
                    ' stored bill changed in between.
                    Me.ViewState.Item("OBLTimeStamp") = oOBL.Obj_OrderBill.EditTimeStamp
                    ViewState.Item("VessleNo") = oOBL.Obj_OrderBill.VessleNo
                    ViewState.Item("VessleName") = oOBL.Obj_OrderBill.VessleName
                    ShowFrObj()
                    ' A closed bill is shown read-only.
                    If oOBL.Obj_OrderBill.MBLCloseFlag = 1 Then
                        PageLockForm()
                    End If
                    CtlTabExt1.TabPara(1) = oOBL.Obj_OrderBill.AirSeaType
                    CtlTabExt1.TabPara(2) = oOBL.Obj_OrderBill.ImExType
                    CtlTabExt1.TabPara(3) = oOBL.Obj_OrderBill.IOType
                    ' If UnLock returns False the form is locked as well.
                    If oOBL.UnLock(lMainKey) = False Then
                        PageLockForm()
                    End If
                Else
                    m_strErrorMsg = "Load Data Error!" & oOBL.ErrorMessage
                    Response.Write(oOBL.ErrorMessage)
                End If

            Else
                ' New bill defaults: the same parameter 101 fills OpNo and MakingPersonNo and is
                ' matched against EmployeeNo in the group query below.
                oOBL.Obj_OrderBill.OpNo = G_objService.LG_GetParaStr(101)
                oOBL.Obj_OrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
                oOBL.Obj_OrderBill.MakingDate = Now
                oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oOBL.Obj_OrderBill.AirSeaType = 1
                oOBL.Obj_OrderBill.ImExType = 1
                oOBL.Obj_OrderBill.WholePartType = 1
                ShowFrObj()
            End If
            ' Runs after the branch above, so with only OldKey (as from BtnCopy) the defaults are
            ' overwritten by the source bill; the codes, flight, pre-quantities and close flag are
            ' reset, and because lMainKey stays 0 the next save adds a new bill.
            If lOldKey > 0 Then
                If oOBL.LoadFromDB(lOldKey) Then
                    oOBL.Obj_OrderBill.AirSeaType = 1
                    oOBL.Obj_OrderBill.ImExType = 1
                    oOBL.Obj_OrderBill.MBLCloseFlag = 0
                    oOBL.Obj_OrderBill.MakingDate = Now
                    oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    oOBL.Obj_OrderBill.PreQty = Decimal.Zero
                    oOBL.Obj_OrderBill.PreWT = Decimal.Zero
                    oOBL.Obj_OrderBill.PreVol = Decimal.Zero
                    oOBL.Obj_OrderBill.PreFeeWeightCount = Decimal.Zero
                    oOBL.Obj_OrderBill.VessleName = ""
                    oOBL.Obj_OrderBill.VessleNo = ""
                    oOBL.Obj_OrderBill.AirCarrierCode = ""
                    oOBL.Obj_OrderBill.OrderBillCode = ""
                    oOBL.Obj_OrderBill.DRCode = ""
                    ' ShowFrObj also sets the ViewState flight values to these blanks.
                    ShowFrObj()
                End If

            End If

        Else

        End If
        ' Everything from here runs on every request, postbacks included.
        CtlTabExt1.FormPageIndex = 70121
        CtlTabExt1.TabPara(0) = lMainKey

        mtShipperNo.SelPara = "ShipperNo"
        mtConsigneeNo.SelPara = "ConsigneeNo"
        mtNotifierNo.SelPara = "NotifierNo"

        ' Each AttEvents value takes the form "event|client handler"; the handlers check the bill
        ' code and the chargeable weight in the browser.
        txtDRCode.AttEvents = "onblur|OnCheckAirMBLCode()"
        nmPreWT.AttEvents = "onkeyup|OnCheckFeeWeightCount()"
        nmPreVol.AttEvents = "onkeyup|OnCheckFeeWeightCount()"
        nmPreFeeWeightCount.AttEvents = "onkeyup|OnCheckAirBLFeeCount()"

        m_lInputChkIdx = 5005

        ' Placed after the first-load locks, so Copy is unlocked again when a closed bill locked
        ' the form.
        PageUnLockCtrl(BtnCopy)
        PrvCheck()
        ' Single quotes in the employee number are doubled so it stays inside the SQL literal;
        ' only the first returned row is read, and no row leaves the form unlocked.
        SQLstr = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' "
        rs1 = G_objService.DB_ExecSelectSQL(SQLstr, False)
        If rs1.EOF = False Then
            If G_objService.SB_MyVal(rs1.Fields("UserGroupNo").Value) = 38 Then
                PageLockForm()
            End If
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' GetLeftPart(Path) drops the current query string, so the new window gets only OldKey and
    ''' opens in copy mode.
    ''' </summary>
    Private Sub BtnCopy_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCopy.ServerClick
        If lMainKey > 0 Then
            Response.Write("<script>window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(Request.Url.GetLeftPart(UriPartial.Path)) & "?OldKey=" & lMainKey & "',"","");</script>")
        Else
            Response.Write("<script>alert('主键值不存在!');</script>")
        End If
    End Sub

    ''' <summary>
    ''' Edit path: reload the stored bill, lay the form values over it, then check staleness and
    ''' duplicates before writing; add path: start from ClearData. BtnSave ignores the Boolean
    ''' result.
    ''' </summary>
    Private Function DoSave() As Boolean
        If lMainKey > 0 Then '修改
            oOBL.SetService(G_objService)
            oOBL.ObjStatus = SysConst.SysObjStatusConstants.STATUS_EDIT
            If oOBL.LoadFromDB(lMainKey) Then
                SaveToObj()
                ' Compares the first-load timestamp with the one just read; if another save moved
                ' it, nothing is written and the user must refresh.
                If Me.ViewState.Item("OBLTimeStamp") <> oOBL.Obj_OrderBill.EditTimeStamp Then
                    Response.Write("<script>alert('页面过期，请重新刷新！');</script>")
                    Return False
                End If
                ' PreFlag is worked out again from the pre quantity, weight and volume on each
                ' save.
                oOBL.Obj_OrderBill.PreFlag = oOBL.Obj_OrderBill.ChkPreFlag(lMainKey, nmPreQty.Value, nmPreWT.Value, _
                                nmPreVol.Value)
                oOBL.Obj_OrderBill.LatestDate = Now
                oOBL.Obj_OrderBill.LatestPersonNo = G_objService.LG_GetParaStr(101)

                ' The current key is passed so the bill is not counted as its own duplicate; the
                ' add path passes -1.
                If Not oOBL.Obj_OrderBill.ISRepeat(oOBL.Obj_OrderBill.AirSeaType, oOBL.Obj_OrderBill.DRCode, lMainKey) Then
                    Response.Write("<script>alert('" & oOBL.Obj_OrderBill.ErrorMessage & "');</script>")
                    Return False
                End If

                ' On failure the message goes to m_strErrorMsg and no flight-change log is
                ' written.
                If oOBL.SaveToDB = False Then
                    m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
                Else
                    ' A log line is written only after a successful save and only when the flight
                    ' number or name differs from the ViewState value set when the page was
                    ' filled.
                    If ViewState.Item("VessleNo") <> oOBL.Obj_OrderBill.VessleNo Then
                        DorneZo.SvcOrderBill.OrderbillLog(G_objService, lMainKey, "航名从" & ViewState.Item("VessleNo") & "改为" & oOBL.Obj_OrderBill.VessleNo)
                    End If
                    If ViewState.Item("VessleName") <> oOBL.Obj_OrderBill.VessleName Then
                        DorneZo.SvcOrderBill.OrderbillLog(G_objService, lMainKey, "航次从" & ViewState.Item("VessleName") & "改为" & oOBL.Obj_OrderBill.VessleName)
                    End If
                    ' The new state of the page comes from the saved bill's OrderBillID.
                    PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "", 0)
                End If
            End If
        Else
            oOBL.SetService(G_objService)
            ' ClearData runs first so SaveToObj fills an empty bill and no values from a loaded
            ' one remain.
            oOBL.ClearData()
            oOBL.ObjStatus = SysConst.SysObjStatusConstants.STATUS_ADDNEW
            SaveToObj()
            ' Set after SaveToObj, so for new bills the making date on the form and the type
            ' controls are replaced by Now and 1.
            oOBL.Obj_OrderBill.MakingDate = Now
            oOBL.Obj_OrderBill.AirSeaType = 1
            oOBL.Obj_OrderBill.ImExType = 1
            If Not oOBL.Obj_OrderBill.ISRepeat(oOBL.Obj_OrderBill.AirSeaType, oOBL.Obj_OrderBill.DRCode, -1) Then
                Response.Write("<script>alert('" & oOBL.Obj_OrderBill.ErrorMessage & "');</script>")
                Return False
            End If
            If oOBL.SaveToDB = False Then
                m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
            Else
                PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "", 0)
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills every control from oOBL, and resets the ViewState flight values that DoSave compares
    ''' against for logging.
    ''' </summary>
    Private Sub ShowFrObj()
        txtAirCarrierCode.Value = oOBL.Obj_OrderBill.AirCarrierCode
        txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        txtDRCode.Value = oOBL.Obj_OrderBill.DRCode
        cAirSeaType.Value = oOBL.Obj_OrderBill.AirSeaType
        cImExType.Value = oOBL.Obj_OrderBill.ImExType
        mtWearHouseNo.Value = oOBL.Obj_OrderBill.WearHouseNo
        cWholePartType.Value = oOBL.Obj_OrderBill.WholePartType
        mtDepartmentNo.Value = oOBL.Obj_OrderBill.DepartmentNo
        mtLoadingPortNo.Value = oOBL.Obj_Port.LoadingPortNo
        mtMiddlePortNo.Value = oOBL.Obj_Port.MiddlePortNo
        mtMiddlePort1No.Value = oOBL.Obj_Port.MiddlePort1No
        mtMiddlePort2No.Value = oOBL.Obj_Port.MiddlePort2No
        mtDeliveryPortNo.Value = oOBL.Obj_Port.DeliveryPortNo
        mtMakingPersonNo.Value = oOBL.Obj_OrderBill.MakingPersonNo
        dtMakingDate.Value = oOBL.Obj_OrderBill.MakingDate
        mtCarrierNo.Value = oOBL.Obj_OrderBill.CarrierNo
        mtOpNo.Value = oOBL.Obj_OrderBill.OpNo
        cFCLFlag.Value = oOBL.Obj_OrderBill.FCLFlag
        cMstPayModeType.Value = oOBL.Obj_OrderBill.MstPayModeType
        nmPreQty.Value = oOBL.Obj_OrderBill.PreQty
        nmPreWT.Value = oOBL.Obj_OrderBill.PreWT
        nmPreVol.Value = oOBL.Obj_OrderBill.PreVol
        nmPreFeeWeightCount.Value = oOBL.Obj_OrderBill.PreFeeWeightCount
        ' Sub quantities are shown here but SaveToObj never writes them back.
        nmSubQty.Value = oOBL.Obj_SubQty.QuantityCount
        nmSubWT.Value = oOBL.Obj_SubQty.WeightCount
        nmSubVol.Value = oOBL.Obj_SubQty.VolumnCount
        mtBookingAgentNo.Value = oOBL.Obj_OrderBill.BookingAgentNo
        mtAgentNo.Value = oOBL.Obj_OrderBill.AgentNo
        mtShipperNo.Value = oOBL.Obj_Shipper.ShipperNo
        mtNotifierNo.Value = oOBL.Obj_Shipper.NotifierNo
        txtShipper.Value = oOBL.Obj_Shipper.Shipper
        txtNotifier.Value = oOBL.Obj_Shipper.Notifier
        mtConsigneeNo.Value = oOBL.Obj_Shipper.ConsigneeNo
        txtConsignee.Value = oOBL.Obj_Shipper.Consignee
        txtOBLFeeNote.Value = oOBL.Obj_OrderBill.OBLFeeNote
        txtMark.Value = oOBL.Obj_Shipper.Mark
        txtCargoName.Value = oOBL.Obj_Shipper.CargoName
        txtMBLNote.Value = oOBL.Obj_OrderBill.MBLNote
        dtShippingDate.Value = oOBL.Obj_OrderBill.ShippingDate
        dtArriveDate.Value = oOBL.Obj_OrderBill.ArriveDate
        dtATDDate.Value = oOBL.Obj_OrderBill.ATDDate
        dtATADate.Value = oOBL.Obj_OrderBill.ATADate
        txtVessleName.Value = oOBL.Obj_OrderBill.VessleName
        mtVessleNo.Value = oOBL.Obj_OrderBill.VessleNo
        ViewState.Item("VessleNo") = oOBL.Obj_OrderBill.VessleNo
        ViewState.Item("VessleName") = oOBL.Obj_OrderBill.VessleName
        cSingleType.Value = oOBL.Obj_OrderBill.SingleType
        txtTurnoffNo.Value = oOBL.Obj_OrderBill.TurnoffNo
        mtPackageNo.Value = oOBL.Obj_Quantity.PackageNo
        ctTransModeType.Value = oOBL.Obj_OrderBill.TransModeType
        ' HBL is not loaded in this page, so this shows whatever OPDepNo it holds.
        mtOPDepNo.Value = HBL.OPDepNo
    End Sub

    ''' <summary>
    ''' Writes every control value into oOBL (and OPDepNo into HBL); fields not listed keep the
    ''' values from LoadFromDB or ClearData, so it must run after one of them.
    ''' </summary>
    Private Sub SaveToObj()
        HBL.OPDepNo = mtOPDepNo.Value
        oOBL.Obj_OrderBill.AirCarrierCode = txtAirCarrierCode.Value
        oOBL.Obj_OrderBill.OrderBillCode = txtOrderBillCode.Value
        oOBL.Obj_OrderBill.DRCode = txtDRCode.Value
        oOBL.Obj_OrderBill.AirSeaType = cAirSeaType.Value
        oOBL.Obj_OrderBill.ImExType = cImExType.Value
        oOBL.Obj_OrderBill.WearHouseNo = mtWearHouseNo.Value
        oOBL.Obj_OrderBill.WholePartType = cWholePartType.Value
        oOBL.Obj_OrderBill.DepartmentNo = mtDepartmentNo.Value
        oOBL.Obj_Port.LoadingPortNo = mtLoadingPortNo.Value
        oOBL.Obj_Port.MiddlePortNo = mtMiddlePortNo.Value
        oOBL.Obj_Port.MiddlePort1No = mtMiddlePort1No.Value
        oOBL.Obj_Port.MiddlePort2No = mtMiddlePort2No.Value
        oOBL.Obj_Port.DeliveryPortNo = mtDeliveryPortNo.Value
        oOBL.Obj_OrderBill.MakingPersonNo = mtMakingPersonNo.Value
        oOBL.Obj_OrderBill.CarrierNo = mtCarrierNo.Value
        oOBL.Obj_OrderBill.OpNo = mtOpNo.Value
        oOBL.Obj_OrderBill.FCLFlag = cFCLFlag.Value
        oOBL.Obj_OrderBill.MstPayModeType = cMstPayModeType.Value
        oOBL.Obj_OrderBill.PreQty = nmPreQty.Value
        oOBL.Obj_OrderBill.PreWT = nmPreWT.Value
        oOBL.Obj_OrderBill.PreVol = nmPreVol.Value
        oOBL.Obj_OrderBill.PreFeeWeightCount = nmPreFeeWeightCount.Value
        oOBL.Obj_OrderBill.BookingAgentNo = mtBookingAgentNo.Value
        oOBL.Obj_OrderBill.AgentNo = mtAgentNo.Value
        oOBL.Obj_Shipper.ShipperNo = mtShipperNo.Value
        oOBL.Obj_Shipper.NotifierNo = mtNotifierNo.Value
        oOBL.Obj_Shipper.Shipper = txtShipper.Value
        oOBL.Obj_Shipper.Notifier = txtNotifier.Value
        oOBL.Obj_Shipper.ConsigneeNo = mtConsigneeNo.Value
        oOBL.Obj_Shipper.Consignee = txtConsignee.Value
        oOBL.Obj_OrderBill.OBLFeeNote = txtOBLFeeNote.Value
        oOBL.Obj_Shipper.Mark = txtMark.Value
        oOBL.Obj_Shipper.CargoName = txtCargoName.Value
        oOBL.Obj_OrderBill.MBLNote = txtMBLNote.Value
        oOBL.Obj_OrderBill.ShippingDate = dtShippingDate.Value
        oOBL.Obj_OrderBill.ArriveDate = dtArriveDate.Value
        oOBL.Obj_OrderBill.ATDDate = dtATDDate.Value
        oOBL.Obj_OrderBill.ATADate = dtATADate.Value
        oOBL.Obj_OrderBill.VessleName = txtVessleName.Value
        oOBL.Obj_OrderBill.VessleNo = mtVessleNo.Value
        oOBL.Obj_OrderBill.SingleType = cSingleType.Value
        oOBL.Obj_OrderBill.TurnoffNo = txtTurnoffNo.Value
        ' On the add path this date is overwritten with Now afterwards.
        oOBL.Obj_OrderBill.MakingDate = dtMakingDate.Value
        oOBL.Obj_Quantity.PackageNo = mtPackageNo.Value
        oOBL.Obj_OrderBill.TransModeType = ctTransModeType.Value
    End Sub

    ''' <summary>
    ''' Uses page id 70121, the same value given to CtlTabExt1.FormPageIndex, and checks it against
    ''' the order bill part of oOBL.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(70121, oOBL.Obj_OrderBill)
    End Sub

End Class
