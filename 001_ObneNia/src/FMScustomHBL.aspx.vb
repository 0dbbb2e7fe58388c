Imports CalvoBex
Imports CalvoBex.SysConst
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Imports WelraVio.SysPageBase
Imports WelraVio
Imports CalvoBex.DBUtility
Imports LanleTec

Public Class FMScustomHBL
    Inherits SysPageBase

    ''' <summary>
    ''' Holds the bill being edited as a set of parts (Obj_HBill, Obj_OrderBill, Obj_Customer,
    ''' Obj_Shipper, Obj_Port, Obj_Quantity, Obj_SubQty, Obj_Stock, Obj_Custom, Obj_Sea). Every read
    ''' and write casts a part to its concrete Svc type, so ShowFrObj, SaveToObj and DoSave all
    ''' share this one instance.
    ''' </summary>
    Public oHBL As New DorneZo.SvcCBPartBill
    ''' <summary>
    ''' Kept apart from oHBL. Only FCLFlag and PerSize move between this object and the form, in
    ''' ShowFrObj and SaveToObj.
    ''' </summary>
    Public oOMSLs As New DorneZo.OMSLSOrder
    ''' <summary>
    ''' A positive lMainKey is the HBillID of an existing bill, and DoSave then takes the edit path.
    ''' Zero or a negative value makes DoSave create a new bill.
    ''' </summary>
    Public lFatherKey, lMainKey As Integer
    ''' <summary>
    ''' Chooses the ImExType and AirSeaType that DoSave forces onto the bill, overriding the form.
    ''' It starts at -1, so with no other value a new bill gets ImExType 5.
    ''' </summary>
    Public ltype As Integer = -1
    Public lOBLID As Integer
    Public CHblName, strde As String

    Public Sub New()
        ' The Load event is wired here by hand rather than through a Handles clause.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.oHBL.SetService(Me.G_objService)
        Me.lMainKey = Me.G_objService.SB_MyVal(Request("MainKey"))
        ' FMSJump passes type (0, 2, -1, 3); without it ltype keeps its -1.
        If Me.G_objService.SB_MyTrim(Request("type")).Length > 0 Then Me.ltype = Me.G_objService.SB_MyVal(Request("type"))
        If Not IsPostBack Then
            If Me.lMainKey > 0 Then
                If Me.oHBL.LoadFromDB(Me.lMainKey) Then
                    ' DoSave compares these with the bill it reloads (page expired check, quantity log).
                    Me.ViewState("TimeStamp") = CType(Me.oHBL.Obj_HBill, SvcHBill).EditTimeStamp
                    Me.ViewState("PreQty") = CType(Me.oHBL.Obj_HBill, SvcHBill).PreQty
                    Me.ViewState("PreWT") = CType(Me.oHBL.Obj_HBill, SvcHBill).PreWT
                    Me.ViewState("PreVol") = CType(Me.oHBL.Obj_HBill, SvcHBill).PreVol
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & Me.oHBL.ErrorMessage
                End If
            End If
            Call PrvCheck()
        End If
    End Sub

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The Init handler only calls the empty designer routine, so page setup happens in the Load
    ''' handler wired in the constructor.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求使用此调用。
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' DoSave's Boolean result is discarded. The outcome reaches the user only through
    ''' m_strErrorMsg or the script alerts that DoSave writes.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Follows one of two paths. With lMainKey above zero, it reloads the stored bill, overlays the
    ''' form, checks the edit stamp, saves, logs quantity changes and copies the master bill.
    ''' Otherwise it builds a fresh bill from the form, rejects a duplicate BLCode, saves, links the
    ''' order item and writes the pre-quantities by SQL. It returns True only after SaveToDB
    ''' succeeds.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim strsql As String
        Dim fal As Boolean
        ' lMainKey decides between editing and adding. For example, lMainKey = 57 reloads bill 57,
        ' while lMainKey = 0 starts a new one.
        If Me.lMainKey > 0 Then
            ' The service must be attached before LoadFromDB or SaveToDB, because both go through
            ' it.
            Me.oHBL.SetService(Me.G_objService)
            ' Loading first keeps every column that SaveToObj does not touch, such as
            ' MBLCloseFlag, LockFeeFlag and FinFlag. Those are shown on the form but never read
            ' back, so their stored values survive the save.
            If Me.oHBL.LoadFromDB(Me.lMainKey) Then
                '装载原有数据，以便填写修改人等信息
                Me.oHBL.ObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_MODIFY
                ' Form values are copied in after the load, so on each field the form wins over
                ' the database row.
                Me.SaveToObj()
                ' Checks that the bill is unchanged since the page was built by comparing the edit
                ' stamp kept in view state with the stamp just loaded. If another save changed the
                ' row in between, the two differ and nothing is written. The in-memory object has
                ' already been overwritten by SaveToObj, but it is discarded with the request.
                If ViewState("TimeStamp") <> CType(Me.oHBL.Obj_HBill, SvcHBill).EditTimeStamp Then
                    Response.Write("<script>alert('页面过期，请重新刷新！');</script>")
                    Return False
                End If
                ' Marks the bill as having its pre-quantities entered and records who last changed
                ' it and when. The user comes from the session's UserID parameter.
                CType(Me.oHBL.Obj_HBill, SvcHBill).PreFlag = 1
                CType(Me.oHBL.Obj_HBill, SvcHBill).LatestDate = Now
                CType(Me.oHBL.Obj_HBill, SvcHBill).LatestPersonNo = Me.G_objService.LG_GetParaStr(SysConst.SysParameterConstants.SYS_PARAMETER_UserID)
                ' Maps ltype to the stored import/export type, replacing whatever ctImExType held:
                ' 0 gives 3, -1 gives 5, 3 gives -1, and any other value gives 4. For example,
                ' ltype = 2 stores ImExType 4.
                If ltype = 0 Then
                    CType(Me.oHBL.Obj_HBill, SvcHBill).ImExType = 3
                ElseIf ltype = -1 Then
                    CType(Me.oHBL.Obj_HBill, SvcHBill).ImExType = 5
                ElseIf ltype = 3 Then
                    CType(Me.oHBL.Obj_HBill, SvcHBill).ImExType = -1
                Else
                    CType(Me.oHBL.Obj_HBill, SvcHBill).ImExType = 4
                End If
            Else
                Me.m_strErrorMsg = "Save Data Error!" & Me.oHBL.ErrorMessage
                Return False
            End If
            ' Runs only after LoadFromDB succeeded. ltype 3 stores AirSeaType -1; every other ltype
            ' stores 3, again overriding ctAirSeaType.
            If ltype = 3 Then
                CType(Me.oHBL.Obj_HBill, SvcHBill).AirSeaType = -1
            Else
                CType(Me.oHBL.Obj_HBill, SvcHBill).AirSeaType = 3
            End If
            '验证cjb是否重复
            If Not Me.oHBL.Obj_HBill.ISBLRepeat(CType(Me.oHBL.Obj_HBill, SvcHBill).BLCode, Me.lMainKey) Then
                ' The bill's own key is passed to ISBLRepeat so that its existing row is not
                ' counted as a duplicate of itself.
                Me.m_strErrorMsg = "Save Data Error!" & Me.oHBL.ErrorMessage
                Return False
            End If
            '保存主单数据
            If Not Me.oHBL.SaveToDB Then
                Me.m_strErrorMsg = "Save Data Error!" & Me.oHBL.ErrorMessage
            Else
                ' Runs only after a successful save, so the AW_CaculateWMSType procedure works on
                ' the row just written. The bill id and -1 are concatenated into the exec text,
                ' and the returned table is not used.
                Me.G_objService.DB_ExecSelectSQLTable("exec [dbo].[AW_CaculateWMSType] " & CType(Me.oHBL.Obj_HBill, SvcHBill).HBillID & "," & -1, False)
                ' Compares the pre-quantity captured in view state with the value just saved and
                ' writes a log entry only when they differ. For example, 10 changed to 12 logs
                ' 件数从10改为12. Weight and volume follow below in the same way.
                If Not Me.ViewState("PreQty") = CType(Me.oHBL.Obj_HBill, SvcHBill).PreQty Then
                    Me.oHBL.Obj_HBill.HBLLog(Me.G_objService, Me.lMainKey, "件数从" & Me.ViewState("PreQty") & "改为" & CType(Me.oHBL.Obj_HBill, SvcHBill).PreQty)
                End If
                If Not Me.ViewState("PreWT") = CType(Me.oHBL.Obj_HBill, SvcHBill).PreWT Then
                    Me.oHBL.Obj_HBill.HBLLog(Me.G_objService, Me.lMainKey, "重量从" & Me.ViewState("PreWT") & "改为" & CType(Me.oHBL.Obj_HBill, SvcHBill).PreWT)
                End If
                If Not Me.ViewState("PreVol") = CType(Me.oHBL.Obj_HBill, SvcHBill).PreVol Then
                    Me.oHBL.Obj_HBill.HBLLog(Me.G_objService, Me.lMainKey, "体积从" & Me.ViewState("PreVol") & "改为" & CType(Me.oHBL.Obj_HBill, SvcHBill).PreVol)
                End If
                ' For ltype other than 3, the master bill is copied only when a DR code was typed.
                ' The raw txtDRcode text, vessel and actual dates are passed as entered on the
                ' form.
                If Trim(Me.txtDRcode.Value) <> "" And ltype <> 3 Then
                    ' A failed copy only raises a browser alert with the bill's error message. The
                    ' bill save already made stays in place, and the return value is still True.
                    If Not Me.oHBL.Obj_HBill.CopyMBL(CType(Me.oHBL.Obj_HBill, SvcHBill).HBillID, Me.txtDRcode.Value, Me.mtVessleNo.Value, Me.txtVessleName.Value, Me.dtATADate.Value, Me.dtATDDate.Value) Then
                        Response.Write("<script>alert('" & HttpUtility.JavaScriptStringEncode(Me.oHBL.Obj_HBill.ErrorMessage) & "');</script>")
                    End If
                End If
                ' For ltype 3, CopyMBLGYL runs instead of CopyMBL and is called whether or not a
                ' DR code was entered.
                If ltype = 3 Then
                    If Not Me.oHBL.Obj_HBill.CopyMBLGYL(CType(Me.oHBL.Obj_HBill, SvcHBill).HBillID, Me.txtDRcode.Value, Me.mtVessleNo.Value, Me.txtVessleName.Value, Me.dtATADate.Value, Me.dtATDDate.Value) Then
                        Response.Write("<script>alert('" & HttpUtility.JavaScriptStringEncode(Me.oHBL.Obj_HBill.ErrorMessage) & "');</script>")
                    End If
                End If
                ' Reinitialises the page for the saved HBillID so that later postbacks work
                ' against the stored row.
                Me.PageAfterSaveInit(CType(Me.oHBL.Obj_HBill, SvcHBill).HBillID, "", 0)
                fal = True
            End If
        Else
            '新增HBL
            Me.oHBL.SetService(Me.G_objService)
            ' Clears any data the shared oHBL instance might still hold before the new bill is
            ' built from the form alone.
            Me.oHBL.ClearData()
            Me.oHBL.ObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_ADD
            Me.SaveToObj()
            ' Same mapping as the edit path, except ltype 3 has no case of its own here and falls
            ' into the final branch, storing ImExType 4.
            If ltype = 0 Then
                CType(Me.oHBL.Obj_HBill, SvcHBill).ImExType = 3
            ElseIf ltype = -1 Then
                CType(Me.oHBL.Obj_HBill, SvcHBill).ImExType = 5
            Else
                CType(Me.oHBL.Obj_HBill, SvcHBill).ImExType = 4
            End If
            ' MakingDate is set only when the bill is created; the edit path leaves the stored
            ' value untouched.
            CType(Me.oHBL.Obj_HBill, SvcHBill).MakingDate = Now
            CType(Me.oHBL.Obj_HBill, SvcHBill).AirSeaType = 3
            ' -1 excludes no existing row, so any stored bill with the same BLCode counts as a
            ' duplicate and stops the add before anything is written.
            If Not Me.oHBL.Obj_HBill.ISBLRepeat(CType(Me.oHBL.Obj_HBill, SvcHBill).BLCode, -1) Then
                '验证提单号是否重复
                Me.m_strErrorMsg = "Save Data Error!" & Me.oHBL.ErrorMessage
                Return False
            End If
            If Not Me.oHBL.SaveToDB Then
                Me.m_strErrorMsg = "Save Data Error!" & Me.oHBL.ErrorMessage
                Return False
            Else
                ' Same recalculation as the edit path, run once the new HBillID exists.
                G_objService.DB_ExecSelectSQLTable("exec [dbo].[AW_CaculateWMSType] " & CType(oHBL.Obj_HBill, SvcHBill).HBillID & "," & -1, False)
                ' Locks the master code once the bill is saved, because ChkInItem below ties the
                ' order item to this MasterCode.
                Me.txtMasterCode.Locked = True
                '更新订单object的id
                Me.oHBL.Obj_HBill.ChkInItem(CType(Me.oHBL.Obj_HBill, SvcHBill).MasterCode, CType(Me.oHBL.Obj_HBill, SvcHBill).HBillID)
                '生成提单
                If Not Me.oHBL.Obj_HBill.CopyMBL(CType(Me.oHBL.Obj_HBill, SvcHBill).HBillID, Me.txtDRcode.Value, Me.mtVessleNo.Value, Me.txtVessleName.Value, Me.dtATADate.Value, Me.dtATDDate.Value) Then
                    Response.Write("<script>alert('" & HttpUtility.JavaScriptStringEncode(Me.oHBL.Obj_HBill.ErrorMessage) & "');</script>")
                End If
                '写入件重量体积
                strsql = "update SvcHBill set PreFlag=1, PreQty = '" & SqlNumber(Me.nmPreQty.Value) & "', PreWT ='" & SqlNumber(Me.nmPreWT.Value) & "', preVol ='" & SqlNumber(Me.nmPreVol.Value) & "',PreFeeWeightCount='" & SqlNumber(Me.nmPreFeeWeightCount.Value) & "' where HBillID=" & CType(Me.oHBL.Obj_HBill, SvcHBill).HBillID
                ' A failed update reports an error and returns False.
                If Not Me.G_objService.DB_ExecUpdateSQL(strsql, False) Then
                    Me.PageAfterSaveInit(CType(Me.oHBL.Obj_HBill, SvcHBill).HBillID, "", 0)
                    Me.m_strErrorMsg = "Save Data Error!"
                    Return False
                End If
                Me.PageAfterSaveInit(CType(Me.oHBL.Obj_HBill, SvcHBill).HBillID, "", 0)
                fal = True
            End If
        End If
        ' fal starts False and is set True only on the two successful save paths. Every early
        ' return also yields False.
        Return fal
    End Function

    ''' <summary>
    ''' Copies the loaded bill's parts into the form controls. It is the counterpart of SaveToObj,
    ''' but it covers more fields, because the status blocks are shown and never read back.
    ''' </summary>
    Private Sub ShowFrObj()
        ' Shows the air carrier code followed by the DR code. For example, a carrier code "AB" and
        ' DR code "123" display as "AB123".
        Me.txtDRcode.Value = CType(Me.oHBL.Obj_OrderBill, SvcOrderBill).AirCarrierCode & CType(Me.oHBL.Obj_OrderBill, SvcOrderBill).DRCode()
        Me.mtSectionNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).SectionNo()
        Me.ctCODFlag.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).CODFlag()
        Me.dtCODDate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).CODDate()
        Me.txtMasterCode.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).MasterCode()
        Me.txtBLCode.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).BLCode()
        Me.mtMakingPersonNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).MakingPersonNo()
        Me.mtHBLSalesNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).HBLSalesNo()
        Me.mtOPSessionNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).OPSessionNo()
        Me.mtCustomerNo.Value = CType(Me.oHBL.Obj_Customer, SvcOrderCustomer).CustomerNo()
        Me.mtActShipperNo.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActShipperNo()
        Me.chkRadomFile.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).RadomFile
        Me.mtLoadingPortNo.Value = CType(Me.oHBL.Obj_Port, SvcOrderPort).LoadingPortNo()
        Me.mtDeliveryPortNo.Value = CType(Me.oHBL.Obj_Port, SvcOrderPort).DeliveryPortNo()
        Me.ctCargoType.Value = CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).CargoType()
        Me.mtOPDepNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).OPDepNo()
        Me.mtDepartmentNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).DepartmentNo()
        Me.ctTradeModeType.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).TradeModeType()
        Me.ctHMstPayModeType.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).HMstPayModeType()
        Me.txtTepNote.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).TepNote()
        ' The pre-quantities shown here are the values DoSave compares against the view-state
        ' copies when it decides what to log.
        Me.nmPreQty.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).PreQty
        Me.nmPreWT.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).PreWT
        Me.nmPreVol.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).PreVol
        Me.mtVessleNo.Value = CType(Me.oHBL.Obj_OrderBill, SvcOrderBill).VessleNo()
        Me.txtVessleName.Value = CType(Me.oHBL.Obj_OrderBill, SvcOrderBill).VessleName()
        Me.mtWearHouseNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).WearHouseNo()
        Me.dtStockDate.Value = CType(Me.oHBL.Obj_Stock, SvcOrderStock).StockDate()
        Me.dtStockOutDate.Value = CType(Me.oHBL.Obj_Stock, SvcOrderStock).StockOutDate()

        Me.mtLSOPNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).CusPerNo()
        Me.ctOverType.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).OverType()
        Me.mtContactor1.Value = CType(Me.oHBL.Obj_Customer, SvcOrderCustomer).Contactor1()
        Me.txtTel1.Value = CType(Me.oHBL.Obj_Customer, SvcOrderCustomer).Tel1()
        Me.txtFax1.Value = CType(Me.oHBL.Obj_Customer, SvcOrderCustomer).Fax1()
        Me.txtMail1.Value = CType(Me.oHBL.Obj_Customer, SvcOrderCustomer).Mail1()
        Me.mtHOPNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).HOPNo()
        Me.ctLineFlag.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).LineFlag()

        Me.mtDepartmentNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).DepartmentNo()
        Me.mtOPDepNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).OPDepNo()

        ' The sub-quantity part and the main quantity part share the SvcOrderQuantity type. They
        ' fill different controls, nmSuqty/nmWT/nmVol versus the nm…Count controls.
        Me.nmSuqty.Value = CType(Me.oHBL.Obj_SubQty, SvcOrderQuantity).QuantityCount()
        Me.nmWT.Value = CType(Me.oHBL.Obj_SubQty, SvcOrderQuantity).WeightCount()
        Me.nmVol.Value = CType(Me.oHBL.Obj_SubQty, SvcOrderQuantity).VolumnCount()

        Me.mtOPDep1No.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).OPDep1No()
        Me.nmPreFeeWeightCount.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).PreFeeWeightCount()

        Me.ctHBLPayType.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).HBLPayType()
        Me.dtETDDate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).ETDDate()
        Me.dtETADate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).ETADate()
        Me.dtATDDate.Value = CType(Me.oHBL.Obj_OrderBill, SvcOrderBill).ATDDate()
        Me.dtATADate.Value = CType(Me.oHBL.Obj_OrderBill, SvcOrderBill).ATADate()

        Me.nmQuantityCount.Value = CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).QuantityCount()
        Me.nmWeightCount.Value = CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).WeightCount()
        Me.nmVolumnCount.Value = CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).VolumnCount()
        Me.nmFeeWeightCount.Value = CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).FeeWeightCount()

        Me.mtPackageNo.Value = CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).PackageNo()
        Me.txtPackage.Value = CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).Package()


        Me.ctAsignType.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).AsignType()
        Me.mtShipperNo.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ShipperNo()
        Me.mtConsigneeNo.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ConsigneeNo()
        Me.txtShipper.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).Shipper()
        Me.txtConsignee.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).Consignee()
        Me.mtNotifierNo.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).NotifierNo()
        Me.txtNotifier.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).Notifier()
        Me.txtMark.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).Mark()

        Me.txtHBLFeeNote.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).HBLFeeNote()
        Me.txtHBLNote.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).HBLNote()
        Me.txtCargoName.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).CargoName()
        Me.txtBookingNote.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).BookingNote()

        Me.ctCustomDestType.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomDestType()
        Me.ctCustomType1.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomType()
        Me.ctCustomResultType.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomResultType()
        Me.txtReleaseCode.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).ReleaseCode()
        Me.mtCustomAgentNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomAgentNo()
        Me.mtCheckAgentNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CheckAgentNo()
        Me.txtCustomDocCode.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomDocCode()
        Me.txtCheckDocCode.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CheckDocCode()
        Me.mtCustomStaffNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomStaffNo()
        Me.mtCheckStaffNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CheckStaffNo()
        Me.dtEDISendDate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).EDISendDate()
        Me.mtCustomDeClearPerNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomDeClearPerNo()
        Me.dtCustomDeClearDate.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomDeClearDate()
        Me.mtQuaClearPerNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaClearPerNo()
        Me.dtQuaClearDate.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaClearDate()
        Me.mtCustomsInsPerNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomsInsPerNo()
        Me.dtCustomsInsDate.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomsInsDate()
        Me.mtQuaCheckPerNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaCheckPerNo()
        Me.dtQuaCheckDate.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaCheckDate()
        Me.mtCustomRelPerNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).CustomRelPerNo()
        Me.dtCustomRelDate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).CustomRelDate()
        Me.mtQuaRelPerNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaRelPerNo()
        Me.dtQuaRelDate.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaRelDate()
        Me.mtCustomClearPerNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomClearPerNo()
        Me.dtCustomClearDate.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomClearDate()
        Me.mtOrdersPersonNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).OrdersPersonNo()
        Me.dtOrdersDate.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).OrdersDate()
        Me.mtChaOrdersPerNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).ChaOrdersPerNo()
        Me.dtChaOrdersDate.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).ChaOrdersDate()
        Me.mtDelOrderPerNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).DelOrderPerNo()
        Me.dtDelOrderDate.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).DelOrderDate()

        Me.mtCustomRatePersonNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePersonNo()
        Me.dtCustomRateDate.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRateDate()

        Me.mtCustomRatePayPersonNo.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePayPersonNo()
        Me.dtCustomRatePayDate.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePayDate()


        Me.txtCustomsNote.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).CustomsNote()
        Me.txtInspectionNote.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).InspectionNote()
        Me.txtElectronRelNews.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).ElectronRelNews()
        Me.txtCustomRequire.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRequire()

        Me.ctAirSeaType.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).AirSeaType()
        Me.ctAirSeaTypes.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).AirSeaTypes()
        Me.ctImExType.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).ImExType()
        Me.ctImExTypes.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).ImExTypes()
        Me.ctSupplyType.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).SupplyType()
        Me.ctStatusHBillType.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).StatusHBillType()
        Me.ctCashFlag.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).CashFlag()
        Me.dtCashDate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).CashDate()


        ' The flag, date and person controls from here to mtChPerNo are filled for display only.
        ' SaveToObj does not write them back, so the values reloaded in DoSave are what get saved.
        Me.ctMBLCloseFlag.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).MBLCloseFlag
        Me.dtMBLCloseDate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).MBLCloseDate
        Me.mtMBLClosePerNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).MBLClosePerNo
        Me.ctLockFeeFlag.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).LockFeeFlag
        Me.dtLockFeeDate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).LockFeeDate
        Me.mtLockFeePersonNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).LockFeePersonNo
        Me.ctIOType.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).IOType
        Me.dtIODate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).IODate
        Me.mtIOPerNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).IOPerNo
        Me.ctChFlag.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).ChFlag
        Me.dtChDate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).ChDate
        Me.mtChPerNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).ChPerNo

        ' These controls repeat dates and persons already shown above in a second status layout.
        ' SaveToObj reads only the first set, and the flags here are recomputed there from the
        ' dates.
        Me.ctCustomRateFlag.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRateFlag()
        Me.dtCustomRateDate1.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRateDate()
        Me.mtCustomRatePersonNo1.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePersonNo()
        Me.ctCustomRatePayFlag.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePayFlag()
        Me.dtCustomRatePayDate1.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePayDate()
        Me.mtCustomRatePayPersonNo1.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePayPersonNo()
        Me.ctCusChkFlag1.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CusChkFlag()
        Me.dtCustomsInsDate1.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomsInsDate()
        Me.mtCustomsInsPerNo1.Value = CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomsInsPerNo()
        Me.ctCustomRelFlag.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).CustomRelFlag()
        Me.dtCustomRelDate1.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).CustomRelDate()
        Me.mtCustomRelPerNo1.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).CustomRelPerNo()
        Me.ctOverFlag.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).OverFlag()
        Me.dtOverDate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).OverDate()
        Me.mtOverPerNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).OverPerNo()
        Me.ctStockOutFlag.Value = CType(Me.oHBL.Obj_Stock, SvcOrderStock).StockOutFlag()
        Me.dtStockOutDate1.Value = CType(Me.oHBL.Obj_Stock, SvcOrderStock).StockOutDate()
        Me.mtStockOutPerNo.Value = CType(Me.oHBL.Obj_Stock, SvcOrderStock).StockOutPerNo()
        Me.ctFinFlag.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).FinFlag()
        Me.dtFinDate.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).FinDate()
        Me.mtFinPerNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).FinPerNo()
        Me.txtSPNote.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).SPNote()
        Me.mtCarrierNo.Value = CType(Me.oHBL.Obj_OrderBill, SvcOrderBill).CarrierNo()
        Me.txtCargoSource.Value = CType(Me.oHBL.Obj_Port, SvcOrderPort).CargoSource()
        Me.txtFinPortName.Value = CType(Me.oHBL.Obj_Port, SvcOrderPort).FinPortName()
        Me.mtMiddlePortNo.Value = CType(Me.oHBL.Obj_Port, SvcOrderPort).MiddlePortNo()
        Me.ctHTransModeType.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).HTransModeType()
        Me.ctSuperFlag.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).SuperFlag()
        ' FCLFlag and PerSize come from oOMSLs rather than from any part of oHBL.
        Me.ctFCLFlag.Value = CType(Me.oOMSLs, OMSLSOrder).FCLFlag
        Me.txtAllContainerChar.Value = CType(Me.oHBL.Obj_Sea, SvcOrderSea).AllContainerChar()
        Me.nmSmallNum.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).SmallNum
        Me.mtSmallPackageNo.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).SmallPackageNo
        Me.txtActConsigneeAddress.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActConsigneeAddress
        Me.mtActConsigneeNo.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActConsigneeNo
        Me.txtActShipperAddress.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActShipperAddress
        Me.txtActNotifierAddress.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActNotifierAddress
        Me.mtActNotifierNo.Value = CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActNotifierNo
        Me.txtShipNote.Value = CType(Me.oHBL.Obj_HBill, SvcHBill).ShipNote
        Me.txtPerSize.Value = CType(Me.oOMSLs, OMSLSOrder).PerSize
    End Sub

    ''' <summary>
    ''' Copies the form back into oHBL's parts and oOMSLs. DoSave calls it after loading (edit) or
    ''' clearing (add), so the form always wins on the fields listed here. It also derives
    ''' CusChkFlag, CustomRelFlag, CustomRateFlag and CustomRatePayFlag from their dates instead of
    ''' reading any flag control.
    ''' </summary>
    Private Sub SaveToObj()
        CType(Me.oOMSLs, OMSLSOrder).PerSize = Me.txtPerSize.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).ShipNote = Me.txtShipNote.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActNotifierNo = Me.mtActNotifierNo.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActShipperAddress = Me.txtActShipperAddress.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActNotifierAddress = Me.txtActNotifierAddress.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActConsigneeNo = Me.mtActConsigneeNo.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActConsigneeAddress = Me.txtActConsigneeAddress.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).SmallPackageNo = Me.mtSmallPackageNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).SmallNum = Me.nmSmallNum.Value
        CType(Me.oHBL.Obj_Sea, SvcOrderSea).AllContainerChar = Me.txtAllContainerChar.Value
        CType(Me.oOMSLs, OMSLSOrder).FCLFlag = Me.ctFCLFlag.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).SuperFlag = Me.ctSuperFlag.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).HTransModeType = Me.ctHTransModeType.Value
        CType(Me.oHBL.Obj_Port, SvcOrderPort).MiddlePortNo = Me.mtMiddlePortNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).SPNote = Me.txtSPNote.Value
        CType(Me.oHBL.Obj_OrderBill, SvcOrderBill).CarrierNo = Me.mtCarrierNo.Value
        ' These type values are written from the form, but DoSave overwrites AirSeaType and
        ' ImExType afterwards according to ltype.
        CType(Me.oHBL.Obj_HBill, SvcHBill).AirSeaType = Me.ctAirSeaType.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).ImExType = Me.ctImExType.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).AirSeaTypes = Me.ctAirSeaTypes.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).ImExTypes = Me.ctImExTypes.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).SectionNo = Me.mtSectionNo.Value
        ' For a new bill the DR code is rebuilt from the object's own carrier code and DR code, not
        ' from txtDRcode; an edited bill keeps its stored DR code. The typed DR code reaches the
        ' database only as the argument DoSave passes to CopyMBL or CopyMBLGYL.
        If Me.oHBL.ObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_ADD Then
            CType(Me.oHBL.Obj_OrderBill, SvcOrderBill).DRCode = CType(Me.oHBL.Obj_OrderBill, SvcOrderBill).AirCarrierCode & CType(Me.oHBL.Obj_OrderBill, SvcOrderBill).DRCode
        End If
        CType(Me.oHBL.Obj_HBill, SvcHBill).CODFlag = Me.ctCODFlag.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).CODDate = Me.dtCODDate.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).PreFeeWeightCount = Me.nmPreFeeWeightCount.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).OPDep1No = Me.mtOPDep1No.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).MasterCode = Me.txtMasterCode.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).BLCode = Me.txtBLCode.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).MakingPersonNo = Me.mtMakingPersonNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).HBLSalesNo = Me.mtHBLSalesNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).OPSessionNo = Me.mtOPSessionNo.Value
        CType(Me.oHBL.Obj_Customer, SvcOrderCustomer).CustomerNo = Me.mtCustomerNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).HOPNo = Me.mtHOPNo.Value

        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ActShipperNo = Me.mtActShipperNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).RadomFile = Me.chkRadomFile.Value
        CType(Me.oHBL.Obj_Port, SvcOrderPort).LoadingPortNo = Me.mtLoadingPortNo.Value
        CType(Me.oHBL.Obj_Port, SvcOrderPort).CargoSource = Me.txtCargoSource.Value
        CType(Me.oHBL.Obj_Port, SvcOrderPort).FinPortName = Me.txtFinPortName.Value
        CType(Me.oHBL.Obj_Port, SvcOrderPort).DeliveryPortNo = Me.mtDeliveryPortNo.Value
        CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).CargoType = Me.ctCargoType.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).OPDepNo = Me.mtOPDepNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).DepartmentNo = Me.mtDepartmentNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).TradeModeType = Me.ctTradeModeType.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).HMstPayModeType = Me.ctHMstPayModeType.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).TepNote = Me.txtTepNote.Value
        ' These pre-quantity values are what DoSave compares with the view-state copies when it
        ' writes the change log.
        CType(Me.oHBL.Obj_HBill, SvcHBill).PreQty = Me.nmPreQty.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).PreWT = Me.nmPreWT.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).PreVol = Me.nmPreVol.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).WearHouseNo = Me.mtWearHouseNo.Value
        CType(Me.oHBL.Obj_Stock, SvcOrderStock).StockDate = Me.dtStockDate.Value
        CType(Me.oHBL.Obj_Stock, SvcOrderStock).StockOutDate = Me.dtStockOutDate.Value

        CType(Me.oHBL.Obj_HBill, SvcHBill).CusPerNo = Me.mtLSOPNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).OverType = Me.ctOverType.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).HBLPayType = Me.ctHBLPayType.Value
        CType(Me.oHBL.Obj_Customer, SvcOrderCustomer).Contactor1 = Me.mtContactor1.Value
        CType(Me.oHBL.Obj_Customer, SvcOrderCustomer).Tel1 = Me.txtTel1.Value
        CType(Me.oHBL.Obj_Customer, SvcOrderCustomer).Fax1 = Me.txtFax1.Value
        CType(Me.oHBL.Obj_Customer, SvcOrderCustomer).Mail1 = Me.txtMail1.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).LineFlag = Me.ctLineFlag.Value

        CType(Me.oHBL.Obj_HBill, SvcHBill).DepartmentNo = Me.mtDepartmentNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).OPDepNo = Me.mtOPDepNo.Value
        CType(Me.oHBL.Obj_SubQty, SvcOrderQuantity).QuantityCount = Me.nmSuqty.Value
        CType(Me.oHBL.Obj_SubQty, SvcOrderQuantity).WeightCount = Me.nmWT.Value
        CType(Me.oHBL.Obj_SubQty, SvcOrderQuantity).VolumnCount = Me.nmVol.Value

        CType(Me.oHBL.Obj_HBill, SvcHBill).ETDDate = Me.dtETDDate.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).ETADate = Me.dtETADate.Value
        CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).QuantityCount = Me.nmQuantityCount.Value
        CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).WeightCount = Me.nmWeightCount.Value
        CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).VolumnCount = Me.nmVolumnCount.Value
        CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).FeeWeightCount = Me.nmFeeWeightCount.Value


        CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).PackageNo = Me.mtPackageNo.Value
        CType(Me.oHBL.Obj_Quantity, SvcOrderQuantity).Package = Me.txtPackage.Value

        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).AsignType = Me.ctAsignType.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ShipperNo = Me.mtShipperNo.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).ConsigneeNo = Me.mtConsigneeNo.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).Shipper = Me.txtShipper.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).Consignee = Me.txtConsignee.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).NotifierNo = Me.mtNotifierNo.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).Notifier = Me.txtNotifier.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).Mark = Me.txtMark.Value

        CType(Me.oHBL.Obj_HBill, SvcHBill).HBLFeeNote = Me.txtHBLFeeNote.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).HBLNote = Me.txtHBLNote.Value
        CType(Me.oHBL.Obj_Shipper, SvcOrderShipper).CargoName = Me.txtCargoName.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).BookingNote = Me.txtBookingNote.Value

        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomDestType = Me.ctCustomDestType.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomType = Me.ctCustomType1.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomResultType = Me.ctCustomResultType.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).ReleaseCode = Me.txtReleaseCode.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomAgentNo = Me.mtCustomAgentNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CheckAgentNo = Me.mtCheckAgentNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomDocCode = Me.txtCustomDocCode.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CheckDocCode = Me.txtCheckDocCode.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomStaffNo = Me.mtCustomStaffNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CheckStaffNo = Me.mtCheckStaffNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).EDISendDate = Me.dtEDISendDate.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomDeClearPerNo = Me.mtCustomDeClearPerNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomDeClearDate = Me.dtCustomDeClearDate.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaClearPerNo = Me.mtQuaClearPerNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaClearDate = Me.dtQuaClearDate.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomsInsPerNo = Me.mtCustomsInsPerNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomsInsDate = Me.dtCustomsInsDate.Value
        ' Any inspection date later than 1900-01-01 sets CusChkFlag to 1. A blank date held as
        ' 1900-01-01 sets it to 0, so clearing the date also clears the flag on save.
        If CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomsInsDate > CDate("1900-01-01") Then
            CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CusChkFlag = 1
        Else
            CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CusChkFlag = 0
        End If
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaCheckPerNo = Me.mtQuaCheckPerNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaCheckDate = Me.dtQuaCheckDate.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).CustomRelPerNo = Me.mtCustomRelPerNo.Value
        CType(Me.oHBL.Obj_HBill, SvcHBill).CustomRelDate = Me.dtCustomRelDate.Value
        ' Same rule for customs release: a date after 1900-01-01 gives CustomRelFlag 1, otherwise
        ' 0.
        If CType(Me.oHBL.Obj_HBill, SvcHBill).CustomRelDate > CDate("1900-01-01") Then
            CType(Me.oHBL.Obj_HBill, SvcHBill).CustomRelFlag = 1
        Else
            CType(Me.oHBL.Obj_HBill, SvcHBill).CustomRelFlag = 0
        End If
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaRelPerNo = Me.mtQuaRelPerNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).QuaRelDate = Me.dtQuaRelDate.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomClearPerNo = Me.mtCustomClearPerNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomClearDate = Me.dtCustomClearDate.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).OrdersPersonNo = Me.mtOrdersPersonNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).OrdersDate = Me.dtOrdersDate.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).ChaOrdersPerNo = Me.mtChaOrdersPerNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).ChaOrdersDate = Me.dtChaOrdersDate.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).DelOrderPerNo = Me.mtDelOrderPerNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).DelOrderDate = Me.dtDelOrderDate.Value

        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePersonNo = Me.mtCustomRatePersonNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRateDate = Me.dtCustomRateDate.Value

        ' This check uses inequality rather than greater-than, so any value other than exactly
        ' 1900-01-01 midnight, including an earlier date, sets CustomRateFlag to 1.
        If (CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRateDate <> CDate("1900-01-01 00:00:00.000")) Then
            CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRateFlag = 1
        Else
            CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRateFlag = 0
        End If
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePayPersonNo = Me.mtCustomRatePayPersonNo.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePayDate = Me.dtCustomRatePayDate.Value
        ' Same inequality rule for the payment date and CustomRatePayFlag.
        If (CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePayDate <> CDate("1900-01-01 00:00:00.000")) Then
            CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePayFlag = 1
        Else
            CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRatePayFlag = 0
        End If

        CType(Me.oHBL.Obj_HBill, SvcHBill).CustomsNote = Me.txtCustomsNote.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).InspectionNote = Me.txtInspectionNote.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).ElectronRelNews = Me.txtElectronRelNews.Value
        CType(Me.oHBL.Obj_Custom, SvcOrderCustom).CustomRequire = Me.txtCustomRequire.Value
    End Sub

    ''' <summary>
    ''' Turns a control value into SQL number text with invariant culture, so 1234.5 becomes
    ''' "1234.5" even where the server culture writes "1234,5". CDec turns Nothing into 0 and throws
    ''' on text it cannot convert.
    ''' </summary>
    Private Function SqlNumber(ByVal value As Object) As String
        Return CDec(value).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub PrvCheck()
        ' Attaches the service and reloads the bill for lMainKey, then compares its OPDepNo and
        ' OPDep1No with the department ID in the session parameters.
        Me.oHBL.SetService(Me.G_objService)
        If Me.oHBL.LoadFromDB(Me.lMainKey) Then
            '验证是否为我部的单子
            If CType(Me.oHBL.Obj_HBill, SvcHBill).OPDepNo = Me.G_objService.LG_GetParaStr(SysConst.SysParameterConstants.SYS_PARAMETER_DepartmentID) Or CType(Me.oHBL.Obj_HBill, SvcHBill).OPDep1No = Me.G_objService.LG_GetParaStr(SysConst.SysParameterConstants.SYS_PARAMETER_DepartmentID) Then
            Else
            End If
        End If
    End Sub

End Class
