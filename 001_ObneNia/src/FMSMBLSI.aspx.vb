Partial Public Class FMSMBLSI
    Inherits WelraVio.SysPageBase
#Region "    Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Nothing on this page reads this field.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' InitializeComponent above is empty, so this handler does nothing to the page's controls.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' A new page instance is built for every request, so oOBL starts empty each time and only
    ''' holds data after LoadFromDB or SaveToObj. It groups the bill's parts (Obj_OrderBill,
    ''' Obj_Port, Obj_Sea, Obj_Shipper, Obj_Quantity, Obj_SubQty) that ShowFrObj and SaveToObj map
    ''' to and from the form.
    ''' </summary>
    Public oOBL As New DorneZo.SvcCBWholeBill '创建整体运单对象
    Public oBLL As New DorneZo.SvcOrderBill '创建运单对象
    ''' <summary>
    ''' HBL is never loaded from the database here; ShowFrObj reads mtOPDepNo from it and SaveToObj
    ''' writes the box back into it.
    ''' </summary>
    Public HBL As New DorneZo.SvcHBill
    ''' <summary>
    ''' Key of the bill to copy. It comes only from the OldKey query value that BtnCopy puts in the
    ''' new window's URL.
    ''' </summary>
    Public lOldKey As Integer
    ''' <summary>
    ''' Both keys are read in Page_Load, which ASP.NET runs before the button click handlers, so
    ''' DoSave and BtnCopy_ServerClick see the values taken from this request's query string.
    ''' </summary>
    Public lMainKey As Integer '定义获取主单主键的整数

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The shared service is attached before any load. DoSave repeats this call before it loads
        ' the bill again.
        oOBL.SetService(G_objService)

        ' A value above zero means an existing bill is being edited. Anything else takes the
        ' new-bill branch here and the insert branch in DoSave.
        lMainKey = G_objService.SB_MyVal(Request("MainKey")) '获取主键
        lOldKey = G_objService.SB_MyVal(Request("OldKey"))

        ' The form is filled only on the first GET. On postbacks the controls keep what the user
        ' typed, and DoSave reads them through SaveToObj.
        If Page.IsPostBack = False Then
            If lMainKey > 0 Then
                oOBL.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJS_Update
                If oOBL.LoadFromDB(lMainKey) = True Then
                    ' The edit timestamp and vessel values are kept in ViewState so they survive
                    ' postbacks. DoSave compares the timestamp to detect edits made by someone
                    ' else, and compares the vessel values to log changes.
                    Me.ViewState("OBLTimeStamp") = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).EditTimeStamp
                    Me.ViewState("VessleNo") = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).VessleNo
                    Me.ViewState("VessleName") = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).VessleName
                    ShowFrObj()

                    ' A bill with MBLCloseFlag = 1 is shown read-only. The copy path below resets
                    ' this flag to 0 for the new bill.
                    If (oOBL.Obj_OrderBill).MBLCloseFlag = 1 Then
                        PageLockForm()
                    End If

                    ' These tab parameters are set only when an existing bill loads. TabPara(0) is
                    ' set further down on every request.
                    CtlTabExt1.TabPara(1) = (oOBL.Obj_OrderBill).AirSeaType
                    CtlTabExt1.TabPara(2) = (oOBL.Obj_OrderBill).ImExType
                    CtlTabExt1.TabPara(3) = (oOBL.Obj_OrderBill).IOType

                    ' When UnLock returns False for this key, the form is locked as well, just as
                    ' for a closed bill.
                    If oOBL.UnLock(lMainKey) = False Then
                        PageLockForm()
                    End If
                Else
                    ' The load error is stored in m_strErrorMsg and also written straight into the
                    ' response.
                    m_strErrorMsg = "Load Data Error!" & oOBL.ErrorMessage
                    Response.Write(oOBL.ErrorMessage)
                End If
            Else
                ' Parameter 101 is the current user's employee number; the user-group query below
                ' matches it against EmployeeNo. Parameter 100 supplies the default department.
                CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).OpNo = G_objService.LG_GetParaStr(101)
                CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).DepartmentNo = G_objService.LG_GetParaStr(100)
                CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MakingDate = Now
                CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MakingPersonNo = G_objService.LG_GetParaStr(101)
                CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).AirSeaType = 0 '海运
                CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ImExType = 1 '出口
                ShowFrObj()
            End If

            ' Copy mode: the source bill is loaded over the defaults set just above. Its
            ' identifying codes, vessel, pre-quantities and close flag are cleared, and it is
            ' shown as unsaved. Because ObjStatus is not set here and the URL has no MainKey, the
            ' next save goes through DoSave's insert branch.
            If lOldKey > 0 Then
                If oOBL.LoadFromDB(lOldKey) = True Then
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).AirSeaType = 0 '海运
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ImExType = 1 '出口
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MBLCloseFlag = 0 '关单标志
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MakingDate = Now
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MakingPersonNo = G_objService.LG_GetParaStr(101)
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreQty = 0
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreWT = 0
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreVol = 0
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreFeeWeightCount = 0
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).VessleName = ""
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).VessleNo = ""
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).OrderBillCode = ""
                    CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).DRCode = ""

                    ' ShowFrObj also writes the emptied vessel values into ViewState.
                    ShowFrObj()
                End If
            End If
        Else
        End If

        ' This is the same page index that PrvCheck passes to PageChkPrvObject.
        CtlTabExt1.FormPageIndex = 70120
        CtlTabExt1.TabPara(0) = lMainKey
        Me.mtShipperNo.SelPara = "ShipperNo"
        Me.mtConsigneeNo.SelPara = "ConsigneeNo"
        Me.mtNotifierNo.SelPara = "NotifierNo"
        ' Key presses in the weight and volume boxes call the client-side OnCheckFeeWeightCount
        ' script, and key presses in the fee-weight box call OnCheckAirBLFeeCount.
        Me.nmPreWT.AttEvents = "onkeyup|OnCheckFeeWeightCount()"
        Me.nmPreVol.AttEvents = "onkeyup|OnCheckFeeWeightCount()"
        Me.nmPreFeeWeightCount.AttEvents = "onkeyup|OnCheckAirBLFeeCount()"

        m_lInputChkIdx = 5004
        ' This runs after the closed-bill and UnLock locks above, so those locks leave the copy
        ' button usable. The user-group lock below comes later in the sequence.
        PageUnLockCtrl(Me.BtnCopy)

        ' Runs on every request, postbacks included, after any load above.
        PrvCheck()

        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset
        ' Quotes in the employee number are doubled because the value is placed inside a SQL
        ' string literal.
        strSQL = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' "
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTemp.EOF = False Then
            ' Only the first row returned is checked. When its group number is 38, the whole form
            ' is locked on every request.
            If G_objService.SB_MyVal(rsTemp.Fields("UserGroupNo").Value) = 38 Then
                PageLockForm()
            End If
        End If
        rsTemp.Close()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Sub BtnCopy_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCopy.ServerClick
        ' Copying needs a saved bill. On an unsaved form, lMainKey is not above zero and only an
        ' alert is shown.
        If lMainKey > 0 Then
            ' GetLeftPart(UriPartial.Path) drops the current query. For example, a page at
            ' FMSMBLSI.aspx?MainKey=42 opens FMSMBLSI.aspx?OldKey=42 in a new window, which
            ' Page_Load then fills as a copy.
            Response.Write("<script>" & "window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(Request.Url.GetLeftPart(UriPartial.Path).ToString()) & "?OldKey=" & lMainKey & "',"","");</script>")
        Else
            Response.Write("<script>alert('主键值不存在!');</script>")
        End If
    End Sub

    ''' <summary>
    ''' There are two paths: update, when lMainKey &gt; 0, and insert. Both reject a duplicate
    ''' through ISRepeat before SaveToDB. The update path also rejects a stale page. No path assigns
    ''' the return value, so callers cannot use it to tell success from failure.
    ''' </summary>
    Private Function DoSave() As Boolean

        If lMainKey > 0 Then
            oOBL.SetService(G_objService)
            oOBL.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJS_Update
            ' The bill is reloaded from the database, and the posted form values are then laid
            ' over it. The fresh EditTimeStamp comes from this load, because SaveToObj never
            ' writes that field.
            If oOBL.LoadFromDB(lMainKey) = True Then
                SaveToObj()
                ' Optimistic check. If the page was opened when the stamp was T1 and someone else
                ' saved in the meantime (stamp now T2), the values differ, so the save is refused
                ' and the user is asked to refresh.
                If Me.ViewState("OBLTimeStamp") <> (oOBL.Obj_OrderBill).EditTimeStamp Then
                    Response.Write("<script>alert('页面过期，请重新刷新！');</script>")
                    Return False
                End If

                ' PreFlag is worked out from the key and the pre-quantity, weight and volume boxes
                ' as submitted, not from the values stored in the object.
                CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreFlag = oOBL.Obj_OrderBill.ChkPreFlag(lMainKey, nmPreQty.Value, nmPreWT.Value, nmPreVol.Value)

                ' The last-changed date and person are stamped only on updates.
                CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).LatestDate = Now
                CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).LatestPersonNo = G_objService.LG_GetParaStr(101)
                ' The third argument is the bill's own key here and -1 on insert. A False result
                ' means a repeat was found, and the object's ErrorMessage is shown as the alert.
                If oOBL.Obj_OrderBill.ISRepeat((oOBL.Obj_OrderBill).AirSeaType, (oOBL.Obj_OrderBill).DRCode, lMainKey) = False Then
                    Response.Write("<script>alert('" & oOBL.Obj_OrderBill.ErrorMessage & "');</script>")
                    Return False
                Else
                    ' On a failed save the error only goes to m_strErrorMsg. The vessel changes
                    ' are not logged and PageAfterSaveInit is not called.
                    If oOBL.SaveToDB() = False Then
                        m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
                    Else
                        ' The values in ViewState are the ones from when the page was first shown.
                        ' For example, if the stored value was V1 and V2 was saved, the log text
                        ' reads 航名从V1改为V2. A log entry is written only after a successful save.
                        If ViewState("VessleNo") <> (oOBL.Obj_OrderBill).VessleNo Then
                            DorneZo.SvcOrderBill.OrderbillLog(G_objService, lMainKey, "航名从" & Me.ViewState("VessleNo") & "改为" & (oOBL.Obj_OrderBill).VessleNo)
                        End If

                        If ViewState("VessleName") <> (oOBL.Obj_OrderBill).VessleName Then
                            DorneZo.SvcOrderBill.OrderbillLog(G_objService, lMainKey, "航次从" & Me.ViewState("VessleName") & "改为" & (oOBL.Obj_OrderBill).VessleName)
                        End If

                        ' The saved bill's OrderBillID is handed to the base page's post-save
                        ' handling.
                        PageAfterSaveInit((oOBL.Obj_OrderBill).OrderBillID, "", 0)
                    End If
                End If
            End If
        Else
            oOBL.SetService(G_objService)
            ' ClearData comes first, so an insert starts from an empty object and takes everything
            ' from the form.
            oOBL.ClearData()
            oOBL.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJS_New
            ' SaveToObj below assigns AirSeaType, ImExType and MakingDate again from the form
            ' controls, so the values in those controls are what get saved.
            CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).AirSeaType = 0 '海运
            CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ImExType = 1 '出口
            CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MakingDate = Now
            SaveToObj()
            If oOBL.Obj_OrderBill.ISRepeat((oOBL.Obj_OrderBill).AirSeaType, (oOBL.Obj_OrderBill).DRCode, -1) = False Then
                Response.Write("<script>alert('" & oOBL.Obj_OrderBill.ErrorMessage & "');</script>")
                Return False
            Else
                If oOBL.SaveToDB() = False Then
                    m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
                Else
                    PageAfterSaveInit((oOBL.Obj_OrderBill).OrderBillID, "", 0)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies every part of oOBL into the form controls. It also resets the ViewState vessel values
    ''' to whatever the object holds, which is blank on the copy path.
    ''' </summary>
    Private Sub ShowFrObj()
        Me.txtOrderBillCode.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).OrderBillCode
        Me.txtDRCode.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).DRCode

        Me.cAirSeaType.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).AirSeaType
        Me.cImExType.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ImExType
        Me.mtWearHouseNo.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).WearHouseNo
        Me.cWholePartType.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).WholePartType
        Me.mtDepartmentNo.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).DepartmentNo

        Me.mtLoadingPortNo.Value = CType(oOBL.Obj_Port, LanleTec.SvcOrderPort).LoadingPortNo
        Me.mtMiddlePortNo.Value = CType(oOBL.Obj_Port, LanleTec.SvcOrderPort).MiddlePortNo
        Me.mtMiddlePort1No.Value = CType(oOBL.Obj_Port, LanleTec.SvcOrderPort).MiddlePort1No
        Me.mtMiddlePort2No.Value = CType(oOBL.Obj_Port, LanleTec.SvcOrderPort).MiddlePort2No
        Me.mtDeliveryPortNo.Value = CType(oOBL.Obj_Port, LanleTec.SvcOrderPort).DeliveryPortNo

        Me.mtMakingPersonNo.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MakingPersonNo
        Me.dtMakingDate.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MakingDate

        Me.mtCarrierNo.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).CarrierNo
        Me.mtOpNo.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).OpNo
        Me.txtAllContainerChar.Value = CType(oOBL.Obj_Sea, LanleTec.SvcOrderSea).AllContainerChar

        Me.dtShippingDate.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ShippingDate
        Me.dtArriveDate.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ArriveDate
        Me.dtATDDate.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ATDDate
        Me.dtATADate.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ATADate

        Me.mtVessleNo.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).VessleNo
        Me.txtVessleName.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).VessleName

        Me.cFCLFlag.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).FCLFlag
        Me.cMstPayModeType.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MstPayModeType

        Me.nmPreQty.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreQty
        Me.nmPreWT.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreWT
        Me.nmPreVol.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreVol
        Me.nmPreFeeWeightCount.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreFeeWeightCount

        ' The Sub quantity, weight and volume boxes are filled from Obj_SubQty for display only;
        ' SaveToObj does not copy them back.
        Me.nmSubQty.Value = CType(oOBL.Obj_SubQty, LanleTec.SvcOrderQuantity).QuantityCount
        Me.nmSubWT.Value = CType(oOBL.Obj_SubQty, LanleTec.SvcOrderQuantity).WeightCount
        Me.nmSubVol.Value = CType(oOBL.Obj_SubQty, LanleTec.SvcOrderQuantity).VolumnCount

        Me.mtBookingAgentNo.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).BookingAgentNo
        Me.mtAgentNo.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).AgentNo
        Me.mtShipperNo.Value = CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).ShipperNo
        Me.mtNotifierNo.Value = CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).NotifierNo
        Me.txtShipper.Value = CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).Shipper
        Me.txtNotifier.Value = CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).Notifier
        Me.mtConsigneeNo.Value = CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).ConsigneeNo
        Me.txtConsignee.Value = CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).Consignee
        Me.txtOBLFeeNote.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).OBLFeeNote

        Me.txtMark.Value = CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).Mark
        Me.txtCargoName.Value = CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).CargoName
        Me.txtMBLNote.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MBLNote
        Me.ViewState("VessleNo") = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).VessleNo
        Me.ViewState("VessleName") = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).VessleName
        Me.cSingleType.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).SingleType
        Me.txtTurnoffNo.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).TurnoffNo
        Me.mtPackageNo.Value = CType(oOBL.Obj_Quantity, LanleTec.SvcOrderQuantity).PackageNo
        Me.ctTransModeType.Value = CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).TransModeType
        ' HBL is a fresh object on each request, so this shows whatever OPDepNo it starts with.
        Me.mtOPDepNo.Value = HBL.OPDepNo
    End Sub

    '将页面数据保存到 ObjectInfo
    Private Sub SaveToObj()
        ' This is the reverse of ShowFrObj for the editable fields. It does not touch
        ' EditTimeStamp, PreFlag, LatestDate, LatestPersonNo or MBLCloseFlag, so DoSave's
        ' timestamp check still sees the value loaded from the database.
        HBL.OPDepNo = Me.mtOPDepNo.Value

        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).OrderBillCode = Me.txtOrderBillCode.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).DRCode = Me.txtDRCode.Value

        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).AirSeaType = Me.cAirSeaType.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ImExType = Me.cImExType.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).WearHouseNo = Me.mtWearHouseNo.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).WholePartType = Me.cWholePartType.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).DepartmentNo = Me.mtDepartmentNo.Value

        CType(oOBL.Obj_Port, LanleTec.SvcOrderPort).LoadingPortNo = Me.mtLoadingPortNo.Value
        CType(oOBL.Obj_Port, LanleTec.SvcOrderPort).MiddlePortNo = Me.mtMiddlePortNo.Value
        CType(oOBL.Obj_Port, LanleTec.SvcOrderPort).MiddlePort1No = Me.mtMiddlePort1No.Value
        CType(oOBL.Obj_Port, LanleTec.SvcOrderPort).MiddlePort2No = Me.mtMiddlePort2No.Value
        CType(oOBL.Obj_Port, LanleTec.SvcOrderPort).DeliveryPortNo = Me.mtDeliveryPortNo.Value

        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MakingPersonNo = Me.mtMakingPersonNo.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MakingDate = Me.dtMakingDate.Value

        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).CarrierNo = Me.mtCarrierNo.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).OpNo = Me.mtOpNo.Value
        CType(oOBL.Obj_Sea, LanleTec.SvcOrderSea).AllContainerChar = Me.txtAllContainerChar.Value

        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ShippingDate = Me.dtShippingDate.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ArriveDate = Me.dtArriveDate.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ATDDate = Me.dtATDDate.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).ATADate = Me.dtATADate.Value

        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).VessleNo = Me.mtVessleNo.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).VessleName = Me.txtVessleName.Value

        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).FCLFlag = Me.cFCLFlag.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MstPayModeType = Me.cMstPayModeType.Value

        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreQty = Me.nmPreQty.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreWT = Me.nmPreWT.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreVol = Me.nmPreVol.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).PreFeeWeightCount = Me.nmPreFeeWeightCount.Value

        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).BookingAgentNo = Me.mtBookingAgentNo.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).AgentNo = Me.mtAgentNo.Value
        CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).ShipperNo = Me.mtShipperNo.Value
        CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).NotifierNo = Me.mtNotifierNo.Value
        CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).Shipper = Me.txtShipper.Value
        CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).Notifier = Me.txtNotifier.Value
        CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).ConsigneeNo = Me.mtConsigneeNo.Value
        CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).Consignee = Me.txtConsignee.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).OBLFeeNote = Me.txtOBLFeeNote.Value

        CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).Mark = Me.txtMark.Value
        CType(oOBL.Obj_Shipper, LanleTec.SvcOrderShipper).CargoName = Me.txtCargoName.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).MBLNote = Me.txtMBLNote.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).SingleType = Me.cSingleType.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).TurnoffNo = Me.txtTurnoffNo.Value
        CType(oOBL.Obj_Quantity, LanleTec.SvcOrderQuantity).PackageNo = Me.mtPackageNo.Value
        CType(oOBL.Obj_OrderBill, LanleTec.SvcOrderBill).TransModeType = Me.ctTransModeType.Value
    End Sub

    Private Sub PrvCheck()
        ' Called from Page_Load on every request with page index 70120 and the order-bill part,
        ' after any load has run.
        PageChkPrvObject(70120, oOBL.Obj_OrderBill)
    End Sub
End Class
