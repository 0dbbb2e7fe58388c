Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CalvoBex.SysConst
Imports WelraVio.CustomControls
Imports AWSvcMain

''' <summary>
''' Backs a page that edits one warehouse outbound order held in oOBL. The save button runs DoSave,
''' which either reloads the stored order by lMainKey and lays the form's values over it, or clears
''' oOBL, fills fixed defaults and a generated bill code, then copies in the form. Both paths call
''' SaveToDB and then pass the OrderBillID to PageAfterSaveInit. ShowFrObj and SaveToObj copy values
''' in opposite directions between the controls and oOBL's sub-objects, so a field added to one
''' usually belongs in the other too.
''' </summary>
Public Class WMSOBLRecPrc : Inherits WelraVio.SysPageBase
    '------------------------------------系统默认配置----Strat--------------------------------------
    Public oOBL As New SvcCBWholeBill

    Public lOrderBillID As Integer
    ''' <summary>
    ''' DoSave reloads and updates an existing order when this key is above zero; otherwise it
    ''' creates a new order.
    ''' </summary>
    Public lMainKey As String
    Public strDepartmentNo As String
    Public lOpType As Integer
    Public lOrderType As Integer

    Public Sub New()
        ' Page_Load is attached here by hand instead of through a Handles clause.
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
    ''' 点击保存按钮后保存一票调度单
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' 根据页面信息，保存一票调度单数据
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DoSave() As Boolean
        If lMainKey > 0 Then
            ' The order is reloaded first so that fields the form does not show keep their stored
            ' values, and SaveToObj then overwrites only the fields the form covers.
            If oOBL.LoadFromDB(lMainKey) = True Then
                SaveToObj()
                If oOBL.SaveToDB = True Then
                    PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "", 0)
                Else
                    ' A failure leaves its text and the key in m_strErrorMsg, and no exception is
                    ' raised.
                    m_strErrorMsg = "Save Data But Load Error!" & oOBL.ErrorMessage & "Key=" & lMainKey
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oOBL.ErrorMessage & "Key=" & lMainKey
            End If
        Else
            ' Clearing first keeps values from an earlier load out of the new order.
            oOBL.ClearData()

            ' Every order created on this page gets these fixed classification values, and the
            ' form never changes them.
            oOBL.Obj_OrderBill.AirSeaType = 30
            oOBL.Obj_OrderBill.ImExType = 0
            oOBL.Obj_OrderBill.WholePartType = 1101
            oOBL.Obj_OrderBill.OBLInnerType = 260
            oOBL.Obj_Stock.StkGetType = 3

            ' SaveToObj runs later and replaces DepartmentNo, MakingPersonNo and MakingDate with
            ' the form's values.
            oOBL.Obj_OrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
            oOBL.Obj_OrderBill.MakingDate = Now
            oOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oOBL.Obj_OrderBill.SysInitTruckBill = True

            ' The generated code has to be written into txtOrderBillCode, because SaveToObj copies
            ' OrderBillCode back from that textbox and would otherwise replace the generated code.
            oOBL.Obj_OrderBill.OrderBillCode = G_objService.FL_GenerateFlowNo(1020, "")
            Me.txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode

            SaveToObj()
            If oOBL.SaveToDB = True Then
                PageAfterSaveInit(oOBL.Obj_OrderBill.OrderBillID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills the controls from oOBL, including the quantity, weight and volume totals, which
    ''' SaveToObj never writes back.
    ''' </summary>
    Private Sub ShowFrObj()

        Me.txtOrderBillCode.Value = oOBL.Obj_OrderBill.OrderBillCode
        Me.txtCustomerCode.Value = oOBL.Obj_Customer.CustomerCode

        Me.ctStatusOrderBillType.Value = oOBL.Obj_OrderBill.StatusOrderBillType

        Me.mtCustomerNo.Value = oOBL.Obj_Customer.CustomerNo
        Me.mtStockCompanyNo.Value = oOBL.Obj_Stock.StockCompanyNo
        Me.mtShipperNo.Value = oOBL.Obj_Shipper.ShipperNo
        Me.mtContactorNo.Value = oOBL.Obj_Customer.ContactorNo
        Me.txtTel.Value = oOBL.Obj_Customer.Tel
        Me.txtFax.Value = oOBL.Obj_Customer.Fax

        Me.mtSalesNo.Value = oOBL.Obj_OrderBill.SalesNo
        Me.mtOpNo.Value = oOBL.Obj_OrderBill.OPNo
        Me.mtDepartmentNo.Value = oOBL.Obj_OrderBill.DepartmentNo
        Me.mtSectionNo.Value = oOBL.Obj_OrderBill.SectionNo

        Me.dtShippingDate.Value = oOBL.Obj_OrderBill.ShippingDate

        Me.nmQuantityCount.Value = oOBL.Obj_Quantity.QuantityCount
        Me.nmWeightCount.Value = oOBL.Obj_Quantity.WeightCount
        Me.nmVolumnCount.Value = oOBL.Obj_Quantity.VolumnCount

        Me.txtMBLNote.Value = oOBL.Obj_OrderBill.MBLNote
        Me.mtMakingPersonNo.Value = oOBL.Obj_OrderBill.MakingPersonNo
        Me.dtMakingDate.Value = oOBL.Obj_OrderBill.MakingDate

    End Sub

    ''' <summary>
    ''' Copies the form into oOBL but does not write to SaveToDB, so callers must load or clear oOBL
    ''' first and save afterwards.
    ''' </summary>
    Private Sub SaveToObj()
        oOBL.Obj_OrderBill.OrderBillCode = Me.txtOrderBillCode.Value
        oOBL.Obj_Customer.CustomerCode = Me.txtCustomerCode.Value
        oOBL.Obj_Customer.CustomerNo = Me.mtCustomerNo.Value 'condition
        oOBL.Obj_Stock.StockCompanyNo = Me.mtStockCompanyNo.Value 'condition
        oOBL.Obj_Shipper.ShipperNo = Me.mtShipperNo.Value 'condition
        oOBL.Obj_Customer.ContactorNo = Me.mtContactorNo.Value
        oOBL.Obj_Customer.Tel = Me.txtTel.Value
        oOBL.Obj_Customer.Fax = Me.txtFax.Value


        oOBL.Obj_OrderBill.SalesNo = Me.mtSalesNo.Value
        oOBL.Obj_OrderBill.OPNo = Me.mtOpNo.Value

        oOBL.Obj_OrderBill.StatusOrderBillType = Me.ctStatusOrderBillType.Value

        oOBL.Obj_OrderBill.DepartmentNo = Me.mtDepartmentNo.Value
        oOBL.Obj_OrderBill.SectionNo = Me.mtSectionNo.Value

        oOBL.Obj_OrderBill.ShippingDate = Me.dtShippingDate.Value


        oOBL.Obj_OrderBill.MBLNote = Me.txtMBLNote.Value

        oOBL.Obj_OrderBill.MakingPersonNo = Me.mtMakingPersonNo.Value
        oOBL.Obj_OrderBill.MakingDate = Me.dtMakingDate.Value
    End Sub

    Private Sub PrvCheck()
        PageChkPrvObject(1000102, oOBL.Obj_OrderBill)
        PageChkPrvForm(1000102)
        ' The bill code is locked for orders that already exist, unless SB_MyVal of
        ' DB_GetSystemValue(3) is positive.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(3)) <= 0 And oOBL.Obj_OrderBill.ObjStatus <> SysObjStatusConstants.ObjStatusNew Then
            PageLockCtrl(Me.txtOrderBillCode)
        End If
    End Sub


End Class
