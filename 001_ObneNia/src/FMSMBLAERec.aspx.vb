Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex.PublicRoutine
Imports CalvoBex.SysConst

''' <summary>
''' Edits one air-export master air waybill held in an DorneZo.SvcCBWholeBill, whose order-bill,
''' port, shipper, quantity and sub-quantity parts are mapped into the page controls by ShowFrObj
''' and back into the object by SaveToObj. Page_Load reads MainKey and OldKey from the request and,
''' on first load only, fills the form from an existing bill, from defaults for a new bill, or from
''' a copied bill with its numbers and quantities cleared. DoSave reloads the bill, refuses the save
''' if its edit time stamp differs from the one kept in ViewState, checks the code for duplicates
''' and then writes it. Closed bills, bills the service will not unlock, and users in one user group
''' get a locked form.
''' </summary>
Public Class FMSMBLAERec
    Inherits WelraVio.SysPageBase

    '过程模块级变量声明区

    '主单对象
    Public oOBL As New DorneZo.SvcCBWholeBill
    '业务交单对象
    Public HBL As New DorneZo.SvcHBill
    ''' <summary>
    ''' Source bill key from the OldKey query value; above zero, the first load fills the form from
    ''' that bill, which is how a copy opened by BtnCopy starts.
    ''' </summary>
    Public lOldKey As Integer
    ''' <summary>
    ''' Key of the bill being edited, from the MainKey query value and reread on every request
    ''' including postbacks; zero or less means a new bill, and DoSave chooses its edit or create
    ''' path by it.
    ''' </summary>
    Public lMainKey As Integer
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求此方法调用
        '请不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, but only the data loading is limited to the first request; tab
    ''' parameters, client events, the copy-button unlock, the privilege check and the user-group
    ''' lock are applied each time so a postback keeps them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sSQL As String
        Dim rsTemp As ADODB.Recordset


        ' The bill object needs the service before LoadFromDB or any other data call.
        oOBL.SetService(G_objService)

        lMainKey = G_objService.SB_MyVal(Request("MainKey"))
        lOldKey = G_objService.SB_MyVal(Request("OldKey"))
        If Not IsPostBack Then
            '从数据库初始化窗体数据

            If lMainKey > 0 Then
                If oOBL.LoadFromDB(lMainKey) Then
                    ' Baselines kept across postbacks: DoSave compares the time stamp to detect a
                    ' save from a stale page, and the voyage values are the starting point for the
                    ' change log.
                    ViewState("OBLTimeStamp") = oOBL.Obj_OrderBill.EditTimeStamp
                    ViewState("VessleNo") = oOBL.Obj_OrderBill.VessleNo
                    ViewState("VessleName") = oOBL.Obj_OrderBill.VessleName
                    Call ShowFrObj()
                    ' A closed bill (MBLCloseFlag 1) is still shown, but locked for editing.
                    If oOBL.Obj_OrderBill.MBLCloseFlag = 1 Then
                        '已关单
                        Call PageLockForm()
                    End If
                    CtlTabExt1.TabPara(1) = oOBL.Obj_OrderBill.AirSeaType
                    CtlTabExt1.TabPara(2) = oOBL.Obj_OrderBill.ImExType
                    CtlTabExt1.TabPara(3) = oOBL.Obj_OrderBill.IOType


                    ' A False from UnLock also locks the form, so a bill the service will not
                    ' release stays read-only.
                    If oOBL.UnLock(lMainKey) = False Then
                        PageLockForm()
                    End If
                Else
                    m_strErrorMsg = "Load Data Error!" & oOBL.ErrorMessage
                    ' The error text is HTML-encoded before it is written into the page.
                    Response.Write(System.Web.HttpUtility.HtmlEncode(oOBL.ErrorMessage))
                End If
            Else
                ' New bill: operator and maker are the logged-in employee (parameter 101, the same
                ' value matched against EmployeeNo below), the department comes from parameter
                ' 100, and the types default to 1 and 0.
                oOBL.Obj_OrderBill.OpNo = G_objService.LG_GetParaStr(101)
                oOBL.Obj_OrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
                oOBL.Obj_OrderBill.MakingDate = Now
                oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oOBL.Obj_OrderBill.AirSeaType = 1
                oOBL.Obj_OrderBill.ImExType = 0
                Call ShowFrObj()
            End If
            '复制分单逻辑
            If lOldKey > 0 Then
                ' Runs after the MainKey branch, so when OldKey is given its bill replaces what is
                ' shown. Example: BtnCopy on bill 42 opens the page with OldKey=42; MainKey is
                ' then 0, so the defaults load first and bill 42 overwrites them with codes,
                ' carrier, voyage and planned quantities blanked and the close flag cleared.
                ' Saving that page takes DoSave's create path, because lMainKey stays 0.
                If oOBL.LoadFromDB(lOldKey) Then
                    '空运
                    oOBL.Obj_OrderBill.AirSeaType = 1
                    '整提
                    oOBL.Obj_OrderBill.ImExType = 0
                    oOBL.Obj_OrderBill.MBLCloseFlag = 0
                    oOBL.Obj_OrderBill.MakingDate = Now
                    oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    oOBL.Obj_OrderBill.PreQty = 0
                    oOBL.Obj_OrderBill.PreWT = 0
                    oOBL.Obj_OrderBill.PreVol = 0
                    oOBL.Obj_OrderBill.PreFeeWeightCount = 0
                    oOBL.Obj_OrderBill.VessleName = ""
                    oOBL.Obj_OrderBill.VessleNo = ""
                    oOBL.Obj_OrderBill.AirCarrierCode = ""
                    oOBL.Obj_OrderBill.OrderBillCode = ""
                    oOBL.Obj_OrderBill.DRCode = ""
                    Call ShowFrObj()
                End If
            End If
        Else
        End If
        '主单界面多页片段控件的查询参数不用在这设置，在个页片段配置里查询表以及列属性配置中设置
        CtlTabExt1.FormPageIndex = 70121
        ' Tab index 0 carries the bill key on every request; indices 1 to 3 are set only when an
        ' existing bill loads.
        CtlTabExt1.TabPara(0) = lMainKey

        '以下为其它多值控件设置选择通用参数
        '***************************************************************************
        '发货人
        mtShipperNo.SelPara = "ShipperNo"
        '收货人
        mtConsigneeNo.SelPara = "ConsigneeNo"
        '通知人
        mtNotifierNo.SelPara = "NotifierNo"

        '配置检查重复的事件
        txtDRCode.AttEvents = "onblur|OnCheckAirMBLCode()"
        ' Weight and volume edits trigger the client-side chargeable-weight check on each
        ' keystroke.
        nmPreWT.AttEvents = "onkeyup|OnCheckFeeWeightCount()"
        nmPreVol.AttEvents = "onkeyup|OnCheckFeeWeightCount()"

        '配置解锁和解锁检查位置
        nmPreFeeWeightCount.AttEvents = "onkeyup|OnCheckAirBLFeeCount()"

        '配置锁定的段号
        m_lInputChkIdx = 5005

        'BL复制按钮解锁
        PageUnLockCtrl(BtnCopy)
        '页面进来出现禁用
        Call PrvCheck()
        ' Single quotes in the employee number are doubled so the value stays inside the SQL
        ' string literal.
        sSQL = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" + Replace(G_objService.LG_GetParaStr(101), "'", "''") + "' "
        rsTemp = G_objService.DB_ExecSelectSQL(sSQL, False)
        '查询用户组,不为0则不能进行下一步操作
        If Not rsTemp.EOF Then

            ' Only this group locks; any other group, or no row for the user, leaves the form as
            ' PrvCheck set it.
            If G_objService.SB_MyVal(rsTemp.Fields("UserGroupNo").Value) = 38 Then '客户的
                Call PageLockForm()

            End If
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick

        ' The returned flag is ignored; failures reach the user through alerts written to the
        ' response or through m_strErrorMsg.
        Call DoSave()
    End Sub
    Private Sub BtnCopy_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCopy.ServerClick

        If lMainKey > 0 Then
            ' Opens this same page path in a new window with only OldKey set, so the copy starts
            ' as an unsaved new bill.
            Response.Write("<script>window.open('" + System.Web.HttpUtility.JavaScriptStringEncode(Request.Url.GetLeftPart(System.UriPartial.Path).ToString) + "?" + "OldKey=" & lMainKey & "',"","");</script>")
        Else
            Response.Write("<script>alert('主键值不存在!');</script>")
        End If
    End Sub
    ''' <summary>
    ''' Builds the bill from the controls and writes it: edit path when lMainKey is above zero,
    ''' create path otherwise. Every rejection before SaveToDB writes an alert and returns before
    ''' anything is written.
    ''' </summary>
    Private Function DoSave() As Boolean
        '保存数据方法
        If lMainKey > 0 Then
            '编辑方式打开
            oOBL.SetService(G_objService)
            oOBL.ObjStatus = SysObjStatusConstants.C_ObjStatus_Edit

            '从数据库装入数据,为保存时判断时区戳是否一致准备
            If oOBL.LoadFromDB(lMainKey) Then
                ' Any save between this page's first load and now changes the stored time stamp,
                ' and saving anyway would overwrite it, so the user must reload. The ViewState
                ' value is set only on the page's first load.
                If ViewState("OBLTimeStamp") <> oOBL.Obj_OrderBill.EditTimeStamp Then
                    Response.Write("<script>alert('页面过期，请重新刷新！');</script>")
                    Return False
                End If
                ' Computed from the posted quantity, weight and volume controls before SaveToObj
                ' copies them into the object.
                oOBL.Obj_OrderBill.PreFlag = oOBL.Obj_OrderBill.ChkPreFlag(lMainKey, nmPreQty.Value, nmPreWT.Value, nmPreVol.Value)


                ' SaveToObj does not touch LatestDate or LatestPersonNo, so these two values
                ' survive the copy from the controls.
                oOBL.Obj_OrderBill.LatestDate = Now
                oOBL.Obj_OrderBill.LatestPersonNo = G_objService.LG_GetParaStr(101)
                '控件数据到对象
                Call SaveToObj()
                '单号单证唯一性

                If Not oOBL.Obj_OrderBill.ISRepeat(oOBL.Obj_OrderBill.AirSeaType, oOBL.Obj_OrderBill.DRCode, lMainKey) Then
                    ' ISRepeat returns False when the code is already taken; passing lMainKey
                    ' keeps the bill's own record from counting as a duplicate. The message is
                    ' escaped for a JavaScript string literal.
                    Response.Write("<script>alert('" + System.Web.HttpUtility.JavaScriptStringEncode(oOBL.Obj_OrderBill.ErrorMessage) + "');</script>")
                    Return False
                End If



                If oOBL.SaveToDB = False Then
                    m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
                Else
                    If ViewState("VessleNo") <> oOBL.Obj_OrderBill.VessleNo Then
                        oOBL.Obj_OrderBill.OrderbillLog(G_objService, lMainKey, "航名从" & ViewState("VessleNo") & "改为" & oOBL.Obj_OrderBill.VessleNo)
                    End If
                    If ViewState("VessleName") <> oOBL.Obj_OrderBill.VessleName Then
                        oOBL.Obj_OrderBill.OrderbillLog(G_objService, lMainKey, "航次从" & ViewState("VessleName") & "改为" & oOBL.Obj_OrderBill.VessleName)
                    End If
                    '保存成功后的其他页面操作调用
                    Call PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "", 0)
                End If
            End If
        Else
            '新建方式打开
            oOBL.SetService(G_objService)
            ' ClearData drops earlier state, so only the control values and the types forced below
            ' make up the new bill.
            oOBL.ClearData()
            oOBL.ObjStatus = SysObjStatusConstants.C_ObjStatus_Init
            Call SaveToObj()
            '海关要求必须输入，以船名为空投运要求改为不输入
            '空运
            oOBL.Obj_OrderBill.AirSeaType = 1
            '整提
            oOBL.Obj_OrderBill.ImExType = 0


            ' Where the edit path passes its own key, the new bill passes -1 to the duplicate
            ' check.
            If Not oOBL.Obj_OrderBill.ISRepeat(oOBL.Obj_OrderBill.AirSeaType, oOBL.Obj_OrderBill.DRCode, -1) Then
                Response.Write("<script>alert('" + System.Web.HttpUtility.JavaScriptStringEncode(oOBL.Obj_OrderBill.ErrorMessage) + "');</script>")
                Return False
            End If
            If oOBL.SaveToDB = False Then
                m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
                '在信息显示处显示错误
            Else
                ' Voyage changes are logged against the new bill's ID, as the edit path logs them
                ' against its own, compared with the ViewState values last set by Page_Load or ShowFrObj.
                If ViewState("VessleNo") <> oOBL.Obj_OrderBill.VessleNo Then
                    oOBL.Obj_OrderBill.OrderbillLog(G_objService, oOBL.Obj_OrderBill.OrderBillID, "航名从" & ViewState("VessleNo") & "改为" & oOBL.Obj_OrderBill.VessleNo)
                End If
                If ViewState("VessleName") <> oOBL.Obj_OrderBill.VessleName Then
                    oOBL.Obj_OrderBill.OrderbillLog(G_objService, oOBL.Obj_OrderBill.OrderBillID, "航次从" & ViewState("VessleName") & "改为" & oOBL.Obj_OrderBill.VessleName)
                End If
                Call PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "", 0)
            End If
        End If
    End Function
    '各业务表赋初值
    Private Sub ShowFrObj()
        '委托信息

        '****主单邮件界面赋值****
        '**************************
        txtAirCarrierCode.Value = oOBL.Obj_OrderBill.AirCarrierCode
        txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        txtDRCode.Value = oOBL.Obj_OrderBill.DRCode
        cAirSeaType.Value = oOBL.Obj_OrderBill.AirSeaType
        cImExType.Value = oOBL.Obj_OrderBill.ImExType
        mtWearHouseNo.Value = oOBL.Obj_OrderBill.WearHouseNo
        cWholePartType.Value = oOBL.Obj_OrderBill.WholePartType
        mtDepartmentNo.Value = oOBL.Obj_OrderBill.DepartmentNo
        'Port表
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

        ' Sub quantities are display-only: SaveToObj never writes them back.
        nmSubQty.Value = oOBL.Obj_SubQty.QuantityCount
        nmSubWT.Value = oOBL.Obj_SubQty.WeightCount
        nmSubVol.Value = oOBL.Obj_SubQty.VolumnCount
        mtBookingAgentNo.Value = oOBL.Obj_OrderBill.BookingAgentNo
        mtCusLinkManNo.Value = oOBL.Obj_OrderBill.CusLinkManNo
        txtCusAgentTel.Value = oOBL.Obj_OrderBill.CusAgentTel
        txtCusAgentQQ.Value = oOBL.Obj_OrderBill.CusAgentQQ
        txtCusAgentMail.Value = oOBL.Obj_OrderBill.CusAgentMail
        mtOPAgentNo.Value = oOBL.Obj_OrderBill.OPAgentNo
        mtOPLinkManNo.Value = oOBL.Obj_OrderBill.OPLinkManNo
        txtOPAgentTel.Value = oOBL.Obj_OrderBill.OPAgentTel
        txtOPAgentQQ.Value = oOBL.Obj_OrderBill.OPAgentQQ
        txtOPAgentMail.Value = oOBL.Obj_OrderBill.OPAgentMail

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
        ' Showing a bill also resets the voyage baselines, so DoSave's change log compares against
        ' what was last displayed, including a copied bill's blanked values.
        ViewState("VessleNo") = oOBL.Obj_OrderBill.VessleNo
        ViewState("VessleName") = oOBL.Obj_OrderBill.VessleName
        cSingleType.Value = oOBL.Obj_OrderBill.SingleType

        txtTurnoffNo.Value = oOBL.Obj_OrderBill.TurnoffNo
        '计费包装
        mtPackageNo.Value = oOBL.Obj_Quantity.PackageNo
        '计费类型
        ctTransModeType.Value = oOBL.Obj_OrderBill.TransModeType
        ' Read from HBL rather than oOBL; no call on this page loads or saves HBL.
        mtOPDepNo.Value = HBL.OPDepNo '空运业务支持部门编号
        mtVessleNo.Value = oOBL.Obj_OrderBill.VessleNo
    End Sub


    ''' <summary>
    ''' Inverse of ShowFrObj for the editable controls. It leaves LatestDate, LatestPersonNo,
    ''' MBLCloseFlag, PreFlag and the sub quantities alone, so values DoSave set before calling it
    ''' are kept.
    ''' </summary>
    Private Sub SaveToObj()

        '****主单邮件界面赋值****
        '**************************
        oOBL.Obj_OrderBill.VessleNo = mtVessleNo.Value
        HBL.OPDepNo = mtOPDepNo.Value '空运业务支持部门编号
        oOBL.Obj_OrderBill.VessleName = txtVessleName.Value
        oOBL.Obj_OrderBill.AirCarrierCode = txtAirCarrierCode.Value
        oOBL.Obj_OrderBill.OrderBillCode = txtOrderBillCode.Value
        oOBL.Obj_OrderBill.DRCode = txtDRCode.Value
        '*********
        oOBL.Obj_OrderBill.AirSeaType = cAirSeaType.Value
        oOBL.Obj_OrderBill.ImExType = cImExType.Value
        oOBL.Obj_OrderBill.WearHouseNo = mtWearHouseNo.Value
        oOBL.Obj_OrderBill.WholePartType = cWholePartType.Value
        oOBL.Obj_OrderBill.DepartmentNo = mtDepartmentNo.Value
        '********************
        'Port表
        '********************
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
        oOBL.Obj_OrderBill.CusLinkManNo = mtCusLinkManNo.Value
        oOBL.Obj_OrderBill.CusAgentTel = txtCusAgentTel.Value
        oOBL.Obj_OrderBill.CusAgentQQ = txtCusAgentQQ.Value
        oOBL.Obj_OrderBill.CusAgentMail = txtCusAgentMail.Value
        oOBL.Obj_OrderBill.OPAgentNo = mtOPAgentNo.Value
        oOBL.Obj_OrderBill.OPLinkManNo = mtOPLinkManNo.Value
        oOBL.Obj_OrderBill.OPAgentTel = txtOPAgentTel.Value
        oOBL.Obj_OrderBill.OPAgentQQ = txtOPAgentQQ.Value
        oOBL.Obj_OrderBill.OPAgentMail = txtOPAgentMail.Value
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
        oOBL.Obj_OrderBill.SingleType = cSingleType.Value
        oOBL.Obj_OrderBill.TurnoffNo = txtTurnoffNo.Value
        ' The making date is taken from the control, so an edit replaces the stored date with
        ' whatever the field holds.
        oOBL.Obj_OrderBill.MakingDate = dtMakingDate.Value
        '计费包装
        oOBL.Obj_Quantity.PackageNo = mtPackageNo.Value
        oOBL.Obj_OrderBill.TransModeType = ctTransModeType.Value


    End Sub


    ''' <summary>
    ''' Uses form index 70121, the same value Page_Load gives CtlTabExt1.FormPageIndex.
    ''' </summary>
    Private Sub PrvCheck()
        '页面禁用
        Call PageChkPrvObject(70121, oOBL.Obj_OrderBill)
    End Sub


End Class
