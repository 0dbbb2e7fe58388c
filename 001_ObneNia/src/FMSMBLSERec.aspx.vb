Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DorneZo
Imports CalvoBex

Partial Public Class FMSMBLSERec
    Inherits WelraVio.SysPageBase

    '定义变量
    Public oOBL As New SvcCBWholeBill
    Public oBLL As New SvcOrderBill
    ''' <summary>
    ''' A new instance is created on every request. Only OPDepNo is used: ShowFrObj shows it in
    ''' mtOPDepNo and SaveToObj writes it back, so its value does not carry across postbacks.
    ''' </summary>
    Public HBL As New SvcHBill '20140421
    ''' <summary>
    ''' ID of an existing bill to copy from. It is read from the OldKey query value, which
    ''' BtnCopy_ServerClick puts in the URL of the window it opens.
    ''' </summary>
    Public lOldKey As Integer
	''' <summary>
	''' ID of the bill being edited. A value of 0 or less means a new bill, and both DoSave and
	''' BtnCopy_ServerClick branch on that test.
	''' </summary>
	Public lMainKey As Integer

#Region "初始化窗体及属性"
    '''<summary>
    '''必需的设计器变量。
    '''</summary>
    '''<remarks></remarks>
	Private designerPlaceholderDeclaration As Object

    '''<summary>
    '''设计器支持所需的方法 - 不要使用代码编辑器修改
    '''此方法的内容。
    '''</summary>
    '''<remarks></remarks>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        ' 将用户控件置于此处
        '
        InitializeComponent()
    End Sub

#End Region

    '页面载入
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        '*****************************
        '***** 从Form里读取左边TABLE的参数 *****
        '*****************************
        oOBL.SetService(G_objService)
        ' Both keys are read again on every request, postbacks included, because the click
        ' handlers that run after Page_Load depend on lMainKey and lOldKey.
        lMainKey = G_objService.SB_MyVal(Request("MainKey")) '主KEY,判断是否是新增的
        lOldKey = G_objService.SB_MyVal(Request("OldKey"))   '将旧的设备记录ID传递到新增页面, 弹出新窗口


        ' Controls are filled only on the first request. On a postback the controls keep the
        ' posted values, and calling ShowFrObj here would overwrite the user's edits before
        ' BtnSave_ServerClick reads them.
        If Not IsPostBack Then '一次调用后,回传后再加载
            If lMainKey > 0 Then
                If oOBL.LoadFromDB(lMainKey) = True Then '载入基本信息
                    ' This keeps the edit timestamp as it was when the page was shown. DoSave
                    ' compares it with the timestamp in the database to refuse saves from stale
                    ' pages.
                    Me.ViewState("OBLTimeStamp") = oOBL.Obj_OrderBill.EditTimeStamp

                    '显示基本信息
                    Call ShowFrObj()

                    '将主件号从TEXTBOX文本框点回去的值,初始化FORM_PARA隐藏控件
                    CtlTabExt1.TabPara(1) = oOBL.Obj_OrderBill.AirSeaType
                    ' TabPara slots 1 to 3 carry the bill's type values to the tab control. Slot 0
                    ' is set below on every request.
                    CtlTabExt1.TabPara(2) = oOBL.Obj_OrderBill.ImExType
                    CtlTabExt1.TabPara(3) = oOBL.Obj_OrderBill.IOType


                    ' These are the original vessel values that DoSave compares against to log
                    ' changes. ShowFrObj has already stored the same keys.
                    Me.ViewState("VessleNo") = oOBL.Obj_OrderBill.VessleNo
                    Me.ViewState("VessleName") = oOBL.Obj_OrderBill.VessleName
                    ' When UnLock returns False for this bill, the whole form is locked.
                    If oOBL.UnLock(lMainKey) = False Then
                        Call PageLockForm()
                    End If
                Else
                    ' The error text is written straight into the response, in addition to being
                    ' set in m_strErrorMsg.
                    m_strErrorMsg = "Load Data Error!" & oOBL.ErrorMessage
                    Me.Response.Write(oOBL.ErrorMessage)
                End If
            Else
                ' Defaults for a new bill. Login parameter 101 supplies the operator and making
                ' person, parameter 100 supplies the department, the making date is now, and both
                ' type codes are 0.
                oOBL.Obj_OrderBill.OpNo = G_objService.LG_GetParaStr(101)  ''20140424
                oOBL.Obj_OrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
                oOBL.Obj_OrderBill.MakingDate = Now() '20140428
                oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101) '20140512
                oOBL.Obj_OrderBill.AirSeaType = 0
                oOBL.Obj_OrderBill.ImExType = 0

                Call ShowFrObj()
            End If

            ' Copy mode runs after the branch above. With MainKey 0 and OldKey set, the source
            ' bill replaces the defaults just shown. Its OpNo and DepartmentNo are kept rather
            ' than the login values. lMainKey stays 0, so DoSave takes the new-bill path.
            If lOldKey > 0 Then '弹出的窗口
                If oOBL.LoadFromDB(lOldKey) = True Then '载入基本信息
                    oOBL.Obj_OrderBill.AirSeaType = 0
                    oOBL.Obj_OrderBill.ImExType = 0
                    oOBL.Obj_OrderBill.MBLCloseFlag = 0

                    oOBL.Obj_OrderBill.MakingDate = Now() '20140428
                    oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101) '20140512

                    ' The four Pre quantities are zeroed so the copy does not inherit the source's
                    ' figures.
                    oOBL.Obj_OrderBill.PreQty = 0 ''20131022
                    oOBL.Obj_OrderBill.PreWT = 0 ''20131022
                    oOBL.Obj_OrderBill.PreVol = 0 ''20131022
                    oOBL.Obj_OrderBill.PreFeeWeightCount = 0 ''20131022

                    ' The vessel fields are blanked. ShowFrObj then also stores empty strings in
                    ' ViewState as the original values.
                    oOBL.Obj_OrderBill.VessleName = ""
                    oOBL.Obj_OrderBill.VessleNo = ""

                    ' Both codes are cleared. DoSave checks DRCode with ISRepeat before saving a
                    ' new bill.
                    oOBL.Obj_OrderBill.OrderBillCode = ""
                    oOBL.Obj_OrderBill.DRCode = ""

                    Call ShowFrObj()
                End If
            End If

        Else
        End If

        '标签绑定太晚，第一次进新增时，EXOBLA不能一并新增
        CtlTabExt1.FormPageIndex = 70120
        ' This is set on every request and is 0 for a new bill.
        CtlTabExt1.TabPara(0) = lMainKey

        mtShipperNo.SelPara = "ShipperNo"
        mtConsigneeNo.SelPara = "ConsigneeNo"
        mtNotifierNo.SelPara = "NotifierNo"
        ' Each string pairs a client event with a script call, separated by '|'. Weight and volume
        ' key-ups call OnCheckFeeWeightCount, and fee-weight key-ups call OnCheckAirBLFeeCount.
        nmPreWT.AttEvents = "onkeyup|OnCheckFeeWeightCount()"
        nmPreVol.AttEvents = "onkeyup|OnCheckFeeWeightCount()"
        nmPreFeeWeightCount.AttEvents = "onkeyup|OnCheckAirBLFeeCount()"
        m_lInputChkIdx = 5004

        ' This unlock comes after the load-time PageLockForm call, so BtnCopy is unlocked even
        ' when UnLock failed.
        PageUnLockCtrl(Me.BtnCopy)

        ' Applies the privilege check for form 70120 to the order-bill object.
        Call Me.PrvCheck() '20140512

        '' 20160304 限制审核
        Dim lsql1 As String = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' "
        ' Only the first returned row is tested. A user with several group rows is locked only if
        ' that row's group is 38. The lock is applied on every request, postbacks included.
        Dim rs1 As ADODB.Recordset = G_objService.DB_ExecSelectSQL(lsql1, False)
        If rs1.EOF = False Then
            If G_objService.SB_MyVal(rs1.Fields("UserGroupNo").Value) = Val(38) Then ''兼职群组灌装，码头理货员要审核配舱时锁定该控件
                Call PageLockForm()
            End If
        End If

    End Sub

    '保存按钮点击事件
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' The Boolean result of DoSave is not used here.
        Call DoSave()
    End Sub

    Private Sub BtnCopy_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCopy.ServerClick
        If lMainKey > 0 Then
            ' GetLeftPart(UriPartial.Path) drops the current query string. The new window
            ' therefore gets only OldKey, with no MainKey, and opens as a new bill filled from
            ' this one.
            Me.Response.Write("<script>window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(Me.Request.Url.GetLeftPart(UriPartial.Path).ToString()) & "?OldKey=" & lMainKey & "',"","");</script>")
        Else
            ' Without a saved bill there is nothing to copy, so only an alert is written.
            Me.Response.Write("<script>alert('主键值不存在!');</script>")
        End If

    End Sub

    '主件号保存
    Private Function DoSave() As Boolean
        ' Edit path: the stored bill is reloaded first, so fields that are not on the form keep
        ' their database values.
        If lMainKey > 0 Then
            oOBL.SetService(G_objService)
            oOBL.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_EditUpdated
            ' When LoadFromDB returns False, nothing is saved and the function returns False
            ' without setting m_strErrorMsg.
            If oOBL.LoadFromDB(lMainKey) = True Then '载入基本信息
                ' SaveToObj overwrites the loaded values with the posted control values.
                ' EditTimeStamp is not among them, so it still holds the database value for the
                ' check below.
                SaveToObj()
                ' For example, the page is shown with stamp A and another user then saves, making
                ' the stored stamp B. A differs from B, so the alert is written and nothing is
                ' saved.
                If Me.ViewState("OBLTimeStamp") <> oOBL.Obj_OrderBill.EditTimeStamp Then
                    Me.Response.Write("<script>alert('页面过期，请重新刷新！');</script>")
                    Return False
                End If
                '更新PreFlag
                oOBL.Obj_OrderBill.PreFlag = oOBL.Obj_OrderBill.ChkPreFlag(lMainKey, nmPreQty.Value, nmPreWT.Value, nmPreVol.Value)

                '变更人相关的信息
                oOBL.Obj_OrderBill.LatestDate = Now() '20140428
                oOBL.Obj_OrderBill.LatestPersonNo = G_objService.LG_GetParaStr(101) '20140512

                ' The edit path passes its own key, while the new-bill path passes -1. The error
                ' text from ISRepeat is placed inside a script alert as it stands.
                If Not oOBL.Obj_OrderBill.ISRepeat(oOBL.Obj_OrderBill.AirSeaType, oOBL.Obj_OrderBill.DRCode, lMainKey) Then
                    Me.Response.Write("<script>alert('" & oOBL.Obj_OrderBill.ErrorMessage & "');</script>")
                    Return False
                End If

                ' Exit Function returns the default False after recording the error.
                If oOBL.SaveToDB() = False Then '保存数据库
                    m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
                    Exit Function
                Else
                    '21140427----start-----记录航名-中文--航次-外文的--修改记录
                    If Me.ViewState("VessleNo") <> oOBL.Obj_OrderBill.VessleNo Then
                        SvcOrderBill.OrderbillLog(G_objService, lMainKey, "航名从" & Me.ViewState("VessleNo") & "改为" & oOBL.Obj_OrderBill.VessleNo)
                    End If
                    If Me.ViewState("VessleName") <> oOBL.Obj_OrderBill.VessleName Then
                        SvcOrderBill.OrderbillLog(G_objService, lMainKey, "航次从" & Me.ViewState("VessleName") & "改为" & oOBL.Obj_OrderBill.VessleName)
                    End If
                    '21140427----end-----记录航名-中文--航次-外文的--修改记录

                    '填写 lMainKey = xxx;
                    PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "", 0)  ''20140507
                End If
            End If

        Else
            ' ClearData runs before SaveToObj, so any field that is not on the form starts empty
            ' instead of carrying leftovers.
            oOBL.SetService(G_objService)
            oOBL.ClearData()
            oOBL.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New

        
            Call SaveToObj()
            ' The making date and both type codes are forced here, whatever the controls posted.
            oOBL.Obj_OrderBill.MakingDate = Now() '20140427
            oOBL.Obj_OrderBill.AirSeaType = 0
            oOBL.Obj_OrderBill.ImExType = 0

            ' -1 is passed as the key when checking DRCode for a bill that does not exist yet.
            If Not oOBL.Obj_OrderBill.ISRepeat(oOBL.Obj_OrderBill.AirSeaType, oOBL.Obj_OrderBill.DRCode, -1) Then
                Me.Response.Write("<script>alert('" & oOBL.Obj_OrderBill.ErrorMessage & "');</script>")
                Return False
            End If
            ' On failure, only m_strErrorMsg records the error.
            If oOBL.SaveToDB() = False Then '保存数据库
                m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
                Exit Function
            Else
                '填写 lMainKey = xxx;
                PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "", 0)  ''20140507
            End If
        End If
    End Function

    '显示object值到界面服务控件
    Private Sub ShowFrObj()


        ' ShowFrObj copies the sub-objects of oOBL into the controls. SaveToObj is its
        ' counterpart, except that AllContainerChar and the three Sub values are only shown and
        ' never written back. A new field needs a line in both methods.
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

        txtAllContainerChar.Value = oOBL.Obj_Sea.AllContainerChar
        dtShippingDate.Value = oOBL.Obj_OrderBill.ShippingDate
        dtArriveDate.Value = oOBL.Obj_OrderBill.ArriveDate
        dtATDDate.Value = oOBL.Obj_OrderBill.ATDDate
        dtATADate.Value = oOBL.Obj_OrderBill.ATADate
        mtVessleNo.Value = oOBL.Obj_OrderBill.VessleNo
        txtVessleName.Value = oOBL.Obj_OrderBill.VessleName
        cFCLFlag.Value = oOBL.Obj_OrderBill.FCLFlag
        cMstPayModeType.Value = oOBL.Obj_OrderBill.MstPayModeType
        nmPreQty.Value = oOBL.Obj_OrderBill.PreQty
        nmPreWT.Value = oOBL.Obj_OrderBill.PreWT
        nmPreVol.Value = oOBL.Obj_OrderBill.PreVol
        nmPreFeeWeightCount.Value = oOBL.Obj_OrderBill.PreFeeWeightCount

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

        ' Every call resets the vessel originals used by DoSave's change log.
        Me.ViewState("VessleNo") = oOBL.Obj_OrderBill.VessleNo '20140721
        Me.ViewState("VessleName") = oOBL.Obj_OrderBill.VessleName '20140721
        cSingleType.Value = oOBL.Obj_OrderBill.SingleType
        txtTurnoffNo.Value = oOBL.Obj_OrderBill.TurnoffNo
        mtPackageNo.Value = oOBL.Obj_Quantity.PackageNo

        ctTransModeType.Value = oOBL.Obj_OrderBill.TransModeType
        mtOPDepNo.Value = HBL.OPDepNo
    End Sub

    '将界面用户控件值设置到OBJECT
    Private Sub SaveToObj()
        '''20150817
        HBL.OPDepNo = mtOPDepNo.Value

        ' Each control value is copied into the matching property of oOBL's sub-objects, in the
        ' same grouping that ShowFrObj uses.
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
        oOBL.Obj_OrderBill.MakingDate = dtMakingDate.Value
        oOBL.Obj_OrderBill.CarrierNo = mtCarrierNo.Value

        oOBL.Obj_OrderBill.OpNo = mtOpNo.Value
        oOBL.Obj_OrderBill.ShippingDate = dtShippingDate.Value
        oOBL.Obj_OrderBill.ArriveDate = dtArriveDate.Value
        oOBL.Obj_OrderBill.ATDDate = dtATDDate.Value
        oOBL.Obj_OrderBill.ATADate = dtATADate.Value
        oOBL.Obj_OrderBill.VessleNo = mtVessleNo.Value
        oOBL.Obj_OrderBill.VessleName = txtVessleName.Value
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

        oOBL.Obj_OrderBill.SingleType = cSingleType.Value
        oOBL.Obj_OrderBill.TurnoffNo = txtTurnoffNo.Value
        oOBL.Obj_Quantity.PackageNo = mtPackageNo.Value
        oOBL.Obj_OrderBill.TransModeType = ctTransModeType.Value
    End Sub

    '' 产品的业务权限的动态控制
    Private Sub PrvCheck()
        ' 70120 is the same form index given to CtlTabExt1.FormPageIndex in Page_Load.
        PageChkPrvObject(70120, oOBL.Obj_OrderBill)
    End Sub
End Class
