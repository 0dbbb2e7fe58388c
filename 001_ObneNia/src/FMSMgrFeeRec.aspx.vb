Imports Fennoza.SysInterface
Imports CalvoBex
Imports Fennoza.SysDataImport
Imports Fennoza.AWSysScript
Imports Fennoza.AWFinMain
Imports System

Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Public Class FMSMgrFeeRec

    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the fee and its account entry, reached through Obj_Fee and Obj_Acc. Page_Load, DoSave,
    ''' ShowFrObj and SaveToObj all work on this one instance, which is rebuilt on every request.
    ''' </summary>
    Public oFinFee As New Fennoza.AWFinMain.FinFee
    ''' <summary>
    ''' Read from the query string on every request, postbacks included, so the button handlers can
    ''' still see which record the page was opened for. Zero or less means the fee has not been
    ''' saved yet.
    ''' </summary>
    Public lMainKey As Int32
    Public lolderID As Integer
    Private lCreditDebitType As Integer
    Private lAccountType As Integer

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Page_Load runs before the ServerClick handlers, so these keys are already set when
        ' BtnNew_ServerClick and DoSave run.
        lMainKey = G_objService.SB_MyVal(Request("MainKey"))
        lolderID = G_objService.SB_MyVal(Request("OldID"))
        lCreditDebitType = G_objService.SB_MyVal(Request("CreditDebitType"))
        lAccountType = G_objService.SB_MyVal(Request("AccountType"))
        oFinFee.SetService(G_objService)
        If IsPostBack = False Then
            '初始查询

            If lMainKey > 0 Then
                ' On failure only the encoded error text is written out, and the controls keep
                ' their default values.
                If oFinFee.LoadFromDB(lMainKey) = True Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oFinFee.ErrorMessage
                    Response.Write(Server.HtmlEncode(oFinFee.ErrorMessage))
                End If
                ' A loaded entry whose FinOverFlag is 1 gets a locked form.
                If oFinFee.Obj_Acc.FinOverFlag = 1 Then
                    PageLockForm()
                End If

            Else
                ' Copy mode: the old fee's values are shown, but its account code is cleared, so
                ' saving creates a new record rather than overwriting the old one.
                If lolderID > 0 Then
                    oFinFee.LoadFromDB(lolderID)
                    ShowFrObj()
                    oFinFee.Obj_Acc.AccountCode = ""
                Else
                    ' A brand-new fee starts with an exchange rate of 1, a MgrcostFeeFlag of 1 and
                    ' a unit of 1.
                    oFinFee.Obj_Acc.ExchangeRate = 1
                    oFinFee.Obj_Acc.MgrcostFeeFlag = 1
                    oFinFee.Obj_Acc.Unit = 1

                End If
                ' These defaults also apply to copies, overriding the copied date, maker,
                ' department, credit/debit type and fee object.
                oFinFee.Obj_Fee.FeeMakingDate = Now()
                oFinFee.Obj_Fee.FeeMakingPersonNo = G_objService.LG_GetParaStr(101)
                oFinFee.Obj_Acc.DepartmentNo = G_objService.LG_GetParaStr(100)
                oFinFee.Obj_Acc.CreditDebitType = lCreditDebitType
                oFinFee.Obj_Acc.FeeObjectNo = "0001" '默认往来单位编号
                ' Redraws the controls after the defaults are set. Without this call, a copy would
                ' still show the old date and account code from the call at 305.
                ShowFrObj()
            End If
        Else
        End If

        ' These client handlers and the input check index are attached on every request, postbacks
        ' included.
        Me.nmUnitPrice.AttEvents = "onkeyup|calculate()"
        Me.nmUnit.AttEvents = "onkeyup|calculate()"
        Me.ctCurrencyType.AttEvents = "onchange|GetExchRate()"
        Me.m_lInputChkIdx = 5016
        Call PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub


    Private Sub BtnNew_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnNew.ServerClick
        If lMainKey > 0 Then
            Dim MainKey As Integer = lMainKey
            ' Reopens this page as a copy of the saved record. The copy path is taken in Page_Load
            ' because MainKey is absent from this URL.
            Response.Redirect("../CargoFMS/FMSMgrFeeRec.aspx?OldID=" & CType(MainKey, String) & "&CreditDebitType=" & CType(lCreditDebitType, String))
        Else
            Response.Write("<script>alert('请先点保存哦，喵~');</script>")
        End If
    End Sub
    ''' <summary>
    ''' Checks the cost allocation before anything is written, so a rejected allocation leaves the
    ''' database untouched. When the check fails, str holds the message shown to the user.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim str As String = ""
        If Not FinVoucherFee.ChangeLoad(G_objService, mtMgrcostFeeTypeNo.Value, mtMgrcostFeeDepartmentNo.Value, mtMgrcostFeeSessionNo.Value, mtMgrcostFeeUserNo.Value, mtMgrcostFeeCostCenterNo.Value, mtMgrcostFeeObjectNo.Value, 1, str) Then
            ' JavaScriptStringEncode keeps quotes or line breaks in the message from breaking the
            ' inline script.
            Response.Write("<script>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(str) & "');</script>")
            DoSave = False
            Exit Function
        End If
        If lMainKey > 0 Then

            oFinFee.SetService(G_objService)
            ' An edit reloads the stored record first, and SaveToObj then overlays the form values
            ' on it. Fields the form does not show keep their stored values. If the reload fails,
            ' nothing is saved.
            If oFinFee.LoadFromDB(lMainKey) Then
                SaveToObj()
                oFinFee.Obj_Fee.LatestDate = Now
                oFinFee.Obj_Fee.LatestPersonNo = G_objService.LG_GetParaStr(101)
                oFinFee.Obj_Acc.LatestDate = Now
                oFinFee.Obj_Acc.LatestPersonNo = G_objService.LG_GetParaStr(101)
                If oFinFee.SaveToDB = False Then
                    m_strErrorMsg = "Save Data Error!" & oFinFee.ErrorMessage
                    Response.Write("<script>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(m_strErrorMsg) & "');</script>")
                Else
                    PageAfterSaveInit(oFinFee.Obj_Fee.OrderFeeID, "", 0)
                End If
            Else
                m_strErrorMsg = "Load Data Error!" & oFinFee.ErrorMessage
                Response.Write("<script>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(m_strErrorMsg) & "');</script>")
            End If
        Else
            '新增
            oFinFee.SetService(G_objService)
            ' ClearData must come before SaveToObj, or it would wipe the form values just copied
            ' in.
            oFinFee.ClearData()
            oFinFee.ObjStatus = SysConst.SysObjStatusConstants.sys_Sts_Current
            SaveToObj()
            ' SaveToObj never reads txtAccountCode, so a new entry's account code always comes
            ' from ACCNo here.
            oFinFee.Obj_Acc.AccountCode = oFinFee.ACCNo
            oFinFee.Obj_Acc.InnerType = 0
            oFinFee.Obj_Acc.HBillID = -1
            oFinFee.Obj_Acc.OrderBillID = -1
            If oFinFee.SaveToDB = False Then
                m_strErrorMsg = "Save Data Error!" & oFinFee.ErrorMessage
                Response.Write("<script>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(m_strErrorMsg) & "');</script>")
            Else
                PageAfterSaveInit(oFinFee.Obj_Fee.OrderFeeID, "", 0)
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies the object into the controls. Keep it paired field-for-field with SaveToObj, except
    ''' AccountCode, which is only ever displayed.
    ''' </summary>
    Private Sub ShowFrObj()
        With oFinFee
            txtAccountCode.Value = .Obj_Acc.AccountCode
            mtFeeObjectNo.Value = .Obj_Acc.FeeObjectNo
            dtFeeMakingDate.Value = .Obj_Fee.FeeMakingDate
            mtFeeTypeNo.Value = .Obj_Acc.FeeTypeNo
            mtFeeMakingPersonNo.Value = .Obj_Fee.FeeMakingPersonNo
            ctCreditDebitType.Value = .Obj_Acc.CreditDebitType
            ctTaxRateType.Value = .Obj_Acc.TaxRateType
            nmUnitPrice.Value = .Obj_Acc.UnitPrice
            nmUnit.Value = .Obj_Acc.Unit
            nmTotalFeeAmount.Value = .Obj_Acc.TotalFeeAmount
            ctCurrencyType.Value = .Obj_Acc.CurrencyType
            nmExchangeRate.Value = .Obj_Acc.ExchangeRate
            txtOrderFeeNote.Value = .Obj_Fee.OrderFeeNote

            mtDepartmentNo.Value = .Obj_Acc.DepartmentNo

            ctMgrcostFeeFlag.Value = .Obj_Acc.MgrcostFeeFlag
            mtMgrcostFeeTypeNo.Value = .Obj_Acc.MgrcostFeeTypeNo
            txtMgrcostFeeRemark.Value = .Obj_Acc.MgrcostFeeRemark
            mtMgrcostFeeDepartmentNo.Value = .Obj_Acc.MgrcostFeeDepartmentNo
            mtMgrcostFeeSessionNo.Value = .Obj_Acc.MgrcostFeeSessionNo
            mtMgrcostFeeUserNo.Value = .Obj_Acc.MgrcostFeeUserNo
            mtMgrcostFeeCostCenterNo.Value = .Obj_Acc.MgrcostFeeCostCenterNo
            mtMgrcostFeeObjectNo.Value = .Obj_Acc.MgrcostFeeObjectNo

            ctFinItemProjectType.Value = .Obj_Acc.FinItemProjectType
        End With
    End Sub
    ''' <summary>
    ''' Copies the control values back into Obj_Fee and Obj_Acc. It leaves keys, audit fields and
    ''' AccountCode alone, so DoSave sets those around this call.
    ''' </summary>
    Private Sub SaveToObj()
        With oFinFee
            .Obj_Acc.FeeObjectNo = mtFeeObjectNo.Value
            .Obj_Fee.FeeMakingDate = dtFeeMakingDate.Value
            .Obj_Acc.FeeTypeNo = mtFeeTypeNo.Value
            .Obj_Fee.FeeMakingPersonNo = mtFeeMakingPersonNo.Value
            .Obj_Acc.CreditDebitType = ctCreditDebitType.Value
            .Obj_Acc.TaxRateType = ctTaxRateType.Value
            .Obj_Acc.Unit = nmUnit.Value
            .Obj_Acc.TotalFeeAmount = nmTotalFeeAmount.Value
            .Obj_Acc.UnitPrice = nmUnitPrice.Value

            .Obj_Acc.CurrencyType = ctCurrencyType.Value
            .Obj_Acc.ExchangeRate = nmExchangeRate.Value
            .Obj_Fee.OrderFeeNote = txtOrderFeeNote.Value
            .Obj_Acc.DepartmentNo = mtDepartmentNo.Value

            .Obj_Acc.MgrcostFeeFlag = ctMgrcostFeeFlag.Value
            .Obj_Acc.MgrcostFeeTypeNo = mtMgrcostFeeTypeNo.Value
            .Obj_Acc.MgrcostFeeRemark = txtMgrcostFeeRemark.Value
            .Obj_Acc.MgrcostFeeDepartmentNo = mtMgrcostFeeDepartmentNo.Value
            .Obj_Acc.MgrcostFeeSessionNo = mtMgrcostFeeSessionNo.Value
            .Obj_Acc.MgrcostFeeUserNo = mtMgrcostFeeUserNo.Value
            .Obj_Acc.MgrcostFeeCostCenterNo = mtMgrcostFeeCostCenterNo.Value
            .Obj_Acc.MgrcostFeeObjectNo = mtMgrcostFeeObjectNo.Value
            .Obj_Acc.FinItemProjectType = ctFinItemProjectType.Value
        End With
    End Sub


    ''' <summary>
    ''' Called at the end of every Page_Load, after the client events and the input check index are
    ''' set.
    ''' </summary>
    Private Sub PrvCheck()

    End Sub
End Class
