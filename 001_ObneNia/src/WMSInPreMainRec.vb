Option Strict Off
Option Explicit On

Imports CalvoBex.Formatstring
Imports CalvoBex
Imports System.Web

''' <summary>
''' Code-behind for the pre-receipt order page, built around the business object oInPreMain.
''' Page_Load gives it the service, loads it or fills defaults, and ShowFrObj copies it into the
''' controls. On save, DoSave reloads it, SaveToObj copies the controls back into it, and SaveToDB
''' writes it. The controls themselves are declared in the designer half of the class.
''' </summary>
Public Class WMSInPreMainRec
    Inherits WelraVio.SysPageBase

    '初始化一个入库订单对象
    Public oInPreMain As New Fennoza.AWWMSMain.WMSInPreMain

    ''' <summary>
    ''' Runs on every request, postbacks included, and before BtnSave_ServerClick. Its fixed order
    ''' is: attach the service, load and maybe lock, fill the form on first load only, set captions
    ''' and selection parameters, set tab parameters, then check rights last so the check sees the
    ''' loaded object.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim blnRet As Boolean

        ' Gives the object the service before any load. The load then runs on every request, so
        ' the lock below also applies on postbacks. If the load fails, the form is not locked.
        oInPreMain.SetService(G_objService)
        blnRet = oInPreMain.LoadFromDB(m_lKeyID)
        If blnRet Then
            ' A positive InMainID locks the whole form; a failed load or a zero InMainID leaves it
            ' editable.
            If oInPreMain.InMainID > 0 Then
                PageLockForm()
            End If
        End If

        ' Only the first request fills controls from the object; on postback the controls keep the
        ' values the user posted, so they are not overwritten here.
        If IsPostBack = False Then 'first load form，else is callback from client control
            ' A positive key means an existing order is edited; zero or less means a new order is
            ' being entered.
            If m_lKeyID > 0 Then
                blnRet = oInPreMain.LoadFromDB(m_lKeyID)
                If blnRet = True Then
                    ' Limits each contact picker to contacts whose ObjectNo matches the loaded
                    ' customer or vendor. Single quotes are doubled so the number stays inside the
                    ' SQL literal, e.g. O'B becomes O''B.
                    mtCustomerContactor.AttSQL = " And ObjectNo='" & Replace(oInPreMain.InPreCustomerNo, "'", "''") & "'"
                    mtVenderContactor.AttSQL = " And ObjectNo='" & Replace(oInPreMain.PreVenderNo, "'", "''") & "'"
                    ' Customer and fee group cannot be changed once the order exists; they are
                    ' only editable on a new order.
                    mtInPreCustomerNo.Locked = True
                    mtInFeeGrpNo.Locked = True
                    Call ShowFrObj()
                Else
                    ' The error goes both into m_strErrorMsg and straight into the response, and
                    ' the form is left unfilled.
                    m_strErrorMsg = "Load Data Error!" & oInPreMain.ErrorMessage
                    Response.Write(oInPreMain.ErrorMessage)
                End If
            Else
                ' New-order defaults are set on the object and then pushed to the controls by
                ' ShowFrObj, so the user sees them before the first save.
                oInPreMain.SetService(G_objService)
                ' The generated number is stored in InPreMainOrder, shown in txtInPreMainOrder,
                ' and read back by SaveToObj on save.
                oInPreMain.InPreMainOrder = G_objService.FL_GenerateFlowNo(6000, "") '获取入库流水号
                oInPreMain.DepartmentNo = G_objService.LG_GetParaStr(100) '获取用户登录信息：部门编号
                oInPreMain.MakingDate = Now
                oInPreMain.MakingPersonNo = G_objService.LG_GetParaStr(101) '获取用户登录信息：人员编号
                oInPreMain.WareHouseNo = G_objService.LG_GetParaStr(110) '获取用户登录信息：仓库编号
                ' The order type comes from the OrderType query string value, converted through
                ' SB_MyVal before CInt.
                oInPreMain.InPreMainType = CInt(G_objService.SB_MyVal(Request("OrderType")))
                Call ShowFrObj()
            End If
        Else 'callback
        End If

        ' Button caption and tooltip come from field captions, set on every request.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        '****************************************************************** DO NOT DELETE
        m_lInputChkIdx = 45010
        ' Set outside the IsPostBack test so the selection controls carry their parameter names on
        ' postbacks as well.
        mtInPreCustomerNo.SelPara = "InPreCustomerNo"
        mtCustomerContactor.SelPara = "CustomerContactor"
        mtPreVenderNo.SelPara = "PreVenderNo"
        mtBuyAgentNo.SelPara = "BuyAgentNo"

        '修改页签参数
        CtlTabExt1.FormPageIndex = 10010
        ' The tabs get the page key, InMainID and OrderBillID. For a new order these come from an
        ' object that was never loaded from the database.
        CtlTabExt1.TabPara(0) = m_lKeyID
        CtlTabExt1.TabPara(1) = oInPreMain.InMainID
        CtlTabExt1.TabPara(2) = oInPreMain.OrderBillID

        ' Runs after loading so PageChkPrvObject can judge the loaded order, not an empty object.
        Call PrvCheck()
    End Sub

    ''' <summary>
    ''' Fires after Page_Load, so the form may already be locked and the object already loaded when
    ''' saving starts.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    '-----------------------------------------------------------------------------
    '   保存(注意重入的检查)
    '-----------------------------------------------------------------------------
    Private Function DoSave() As Boolean
        Dim blnRet As Boolean
        ' Editing reloads the record first, so properties that SaveToObj does not touch keep their
        ' stored values. The control values are then copied over the fresh copy before it is
        ' written.
        If m_lKeyID > 0 Then
            If oInPreMain.LoadFromDB(m_lKeyID) Then
                Call SaveToObj() ' save data to obj
                If oInPreMain.SaveToDB Then
                    ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.enuObjStatus_Saved
                    ' After a save the page is reinitialised with the saved ID; the last argument
                    ' is 1 on the edit path and 0 on the new path.
                    Call PageAfterSaveInit(oInPreMain.InPreMainID, "", 1)
                Else
                    ' ObjStatus is included in the message to show which state the object was in
                    ' when SaveToDB failed.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oInPreMain.ObjStatus) & "Save Data Error!" & oInPreMain.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oInPreMain.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' For a new order the object is filled only from the controls, including the order
            ' number generated on first load.
            Call SaveToObj() ' save data to obj
            blnRet = oInPreMain.SaveToDB
            If blnRet Then
                ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.enuObjStatus_Saved
                Call PageAfterSaveInit(oInPreMain.InPreMainID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oInPreMain.ErrorMessage
            End If
        End If
    End Function

    '--------------------------------------------------------------------------------
    '   show data to form
    '--------------------------------------------------------------------------------
    Private Sub ShowFrObj()

        ' Copies every displayed property into its control; SaveToObj is the reverse. A new field
        ' must be added to both methods. Quantity, package quantity, weight and volume are only
        ' shown here. SaveToObj does not read them back, so an edited order keeps its loaded
        ' values for them.
        txtInPreMainOrder.Value = oInPreMain.InPreMainOrder
        nmInPreMainPkgQty.Value = oInPreMain.InPreMainPkgQty
        txtInPreMainCode.Value = oInPreMain.InPreMainCode
        nmInPreMainQty.Value = oInPreMain.InPreMainQty
        txtInPreMainNote.Value = oInPreMain.InPreMainNote
        dtMakingDate.Value = oInPreMain.MakingDate
        mtMakingPersonNo.Value = oInPreMain.MakingPersonNo
        mtDepartmentNo.Value = oInPreMain.DepartmentNo
        txtInPreMainFlowNo.Value = oInPreMain.InPreMainFlowNo
        mtWareHouseNo.Value = oInPreMain.WareHouseNo
        mtPreVenderNo.Value = oInPreMain.PreVenderNo
        mtInPreCustomerNo.Value = oInPreMain.InPreCustomerNo
        ctInPreMainType.Value = oInPreMain.InPreMainType
        mtVenderContactor.Value = oInPreMain.VenderContactor
        txtVenderTel.Value = oInPreMain.VenderTel
        txtVenderFax.Value = oInPreMain.VenderFax
        txtVenderEmail.Value = oInPreMain.VenderEmail
        mtCustomerContactor.Value = oInPreMain.CustomerContactor
        txtCustomerTel.Value = oInPreMain.CustomerTel
        txtCustomerFax.Value = oInPreMain.CustomerFax
        txtCustomerEmail.Value = oInPreMain.CustomerEmail
        nmInPreMainWT.Value = oInPreMain.InPreMainWT
        nmInPreMainVol.Value = oInPreMain.InPreMainVol
        txtInPreContractCode.Value = oInPreMain.InPreContractCode
        dtOrderInDate.Value = oInPreMain.OrderInDate
        mtBuyAgentNo.Value = oInPreMain.BuyAgentNo
        mtBuyAgentContactor.Value = oInPreMain.BuyAgentContactor
        txtBuyAgentTel.Value = oInPreMain.BuyAgentTel
        txtBuyAgentFax.Value = oInPreMain.BuyAgentFax
        txtBuyAgentEmail.Value = oInPreMain.BuyAgentEmail
        txtBuyAgentName.Value = oInPreMain.BuyAgentName
        txtPreVenderName.Value = oInPreMain.PreVenderName
        txtBuyAgentContactorName.Value = oInPreMain.BuyAgentContactorName
        txtVenderContactorName.Value = oInPreMain.VenderContactorName
        txtTruckCompanyName.Value = oInPreMain.TruckCompanyName
        txtCustomerCode.Value = oInPreMain.CustomerCode
        txtTransportCode.Value = oInPreMain.TransportCode
        txtInPreBarCode.Value = oInPreMain.InPreBarCode
        txtInvoiceCode.Value = oInPreMain.InvoiceCode
        txtInPreMainDriveName.Value = oInPreMain.InPreMainDriveName
        txtInPreMainDriveTel.Value = oInPreMain.InPreMainDriveTel
        txtInPreMainCarNum.Value = oInPreMain.InPreMainCarNum
        txtInPreMainFeeWT.Value = oInPreMain.InPreMainFeeWT
        mtInFeeGrpNo.Value = oInPreMain.InFeeGrpNo
        ctInFeePayType.Value = oInPreMain.InFeePayType
        ctInPreMainCarType.Value = oInPreMain.InPreMainCarType
        mtInCostGrpNo.Value = oInPreMain.InCostGrpNo

    End Sub

    '--------------------------------------------------------------------------------
    '保存数据到BO
    '--------------------------------------------------------------------------------
    Private Sub SaveToObj()

        ' Overwrites the object's properties with the posted control values. On the edit path this
        ' runs after the reload in DoSave, so the form wins over stored values for these fields.
        oInPreMain.InPreMainCode = txtInPreMainCode.Value
        oInPreMain.InPreMainNote = txtInPreMainNote.Value
        oInPreMain.MakingDate = dtMakingDate.Value
        oInPreMain.MakingPersonNo = mtMakingPersonNo.Value
        oInPreMain.DepartmentNo = mtDepartmentNo.Value
        oInPreMain.InPreMainFlowNo = txtInPreMainFlowNo.Value
        oInPreMain.WareHouseNo = mtWareHouseNo.Value
        oInPreMain.PreVenderNo = mtPreVenderNo.Value
        oInPreMain.InPreCustomerNo = mtInPreCustomerNo.Value
        oInPreMain.InPreMainType = ctInPreMainType.Value
        oInPreMain.VenderContactor = mtVenderContactor.Value
        oInPreMain.VenderTel = txtVenderTel.Value
        oInPreMain.VenderFax = txtVenderFax.Value
        oInPreMain.VenderEmail = txtVenderEmail.Value
        oInPreMain.CustomerContactor = mtCustomerContactor.Value
        oInPreMain.CustomerTel = txtCustomerTel.Value
        oInPreMain.CustomerFax = txtCustomerFax.Value
        oInPreMain.CustomerEmail = txtCustomerEmail.Value
        oInPreMain.InPreContractCode = txtInPreContractCode.Value
        oInPreMain.OrderInDate = dtOrderInDate.Value
        oInPreMain.BuyAgentNo = mtBuyAgentNo.Value
        oInPreMain.BuyAgentContactor = mtBuyAgentContactor.Value
        oInPreMain.BuyAgentTel = txtBuyAgentTel.Value
        oInPreMain.BuyAgentFax = txtBuyAgentFax.Value
        oInPreMain.BuyAgentEmail = txtBuyAgentEmail.Value
        oInPreMain.BuyAgentName = txtBuyAgentName.Value
        oInPreMain.PreVenderName = txtPreVenderName.Value
        oInPreMain.BuyAgentContactorName = txtBuyAgentContactorName.Value
        oInPreMain.VenderContactorName = txtVenderContactorName.Value
        oInPreMain.TruckCompanyName = txtTruckCompanyName.Value
        oInPreMain.CustomerCode = txtCustomerCode.Value
        oInPreMain.TransportCode = txtTransportCode.Value
        oInPreMain.InPreMainOrder = txtInPreMainOrder.Value
        oInPreMain.InPreBarCode = txtInPreBarCode.Value
        oInPreMain.InvoiceCode = txtInvoiceCode.Value
        oInPreMain.InPreMainDriveName = txtInPreMainDriveName.Value
        oInPreMain.InPreMainDriveTel = txtInPreMainDriveTel.Value
        oInPreMain.InPreMainCarNum = txtInPreMainCarNum.Value
        oInPreMain.InPreMainFeeWT = txtInPreMainFeeWT.Value
        oInPreMain.InFeeGrpNo = mtInFeeGrpNo.Value
        oInPreMain.InFeePayType = ctInFeePayType.Value
        oInPreMain.InPreMainCarType = ctInPreMainCarType.Value
        oInPreMain.InCostGrpNo = mtInCostGrpNo.Value
    End Sub

    '---------------------------------------------------------
    '   权限检查
    '--------------------------------------------------------
    Private Sub PrvCheck()
        ' The same rights code is checked twice, first against the loaded order object and then
        ' for the form itself.
        Call PageChkPrvObject(7500002, oInPreMain)
        Call PageChkPrvForm(7500002)
    End Sub


End Class
