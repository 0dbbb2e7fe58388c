Imports CalvoBex.AWTools
Imports Fennoza.AWSysPrevlige
Imports System.Web.UI.WebControls
Imports CalvoBex.AWAttack
Imports DorneZo
Imports Fennoza.AWFinMain
Imports LanleTec

Partial Public Class FMSFeeRec
    Inherits WelraVio.SysPageBase
    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Holds the fee being edited; its Obj_Acc member is the single record that ShowFrObj fills the
    ''' controls from and SaveToObj writes them back into.
    ''' </summary>
    Public oFinFee As New FinFee
    Public oHBill As New DorneZo.SvcCBPartBill
    Public omte As New MTEmployee
    Public lMainKey As Integer
    Public lHBillID As Integer
    Public dtETD As Date
    Dim lCreditDebitType As Integer
    Dim lAccountType As Integer

    ''' <summary>
    ''' 设计器支持所必需的方法 - 不要使用代码编辑器修改
    ''' 此方法的内容。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '辅助初始化代码。请不要修改
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only the HTML input button BtnSave is handled here, through its ServerClick event; BtnSave1
    ''' is a separate control with no handler in this class.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oFinFee.SetService(G_objService)
        lMainKey = m_lKeyID
        lHBillID = m_lFatherID
        lCreditDebitType = G_objService.SB_MyVal(Request("CreditDebitType"))
        lAccountType = G_objService.SB_MyVal(Request("AccountType"))
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oFinFee.LoadFromDB(lMainKey) Then
                    lHBillID = oFinFee.Obj_Acc.HBillID
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oFinFee.ErrorMessage
                End If
            Else
                oFinFee.Obj_Acc.CreditDebitType = lCreditDebitType
                oFinFee.Obj_Acc.AccountType = lAccountType
                oFinFee.Obj_Acc.ExchangeRate = 1
                oFinFee.Obj_Acc.MakingDate = Now
                oFinFee.Obj_Acc.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oFinFee.Obj_Acc.DepartmentNo = G_objService.LG_GetParaStr(100)
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    Private Function DoSave() As Boolean
        If lMainKey > 0 AndAlso Not oFinFee.LoadFromDB(lMainKey) Then
            m_strErrorMsg = "Save Data But Load Error!" & oFinFee.ErrorMessage
            Return False
        End If
        SaveToObj()
        If lMainKey <= 0 Then
            oFinFee.Obj_Acc.HBillID = lHBillID
            oFinFee.Obj_Fee.HBillID = lHBillID
        End If
        If Not oFinFee.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oFinFee.ErrorMessage
            Return False
        End If
        If lMainKey <= 0 Then PageAfterSaveInit(oFinFee.Obj_Fee.OrderFeeID)
        Return True
    End Function

    ''' 显示费用
    Private Sub ShowFrObj()
        ' Copies every Obj_Acc field into its control; this mapping must stay the exact mirror of
        ' SaveToObj, or a field would show without being saved, or be saved without ever showing.
        mtFeeObjectNo.Value = oFinFee.Obj_Acc.FeeObjectNo
        dtFeeMakingDate.Value = oFinFee.Obj_Acc.MakingDate
        mtFeeTypeNo.Value = oFinFee.Obj_Acc.FeeTypeNo
        ctAccountType.Value = oFinFee.Obj_Acc.AccountType
        mtFeeMakingPersonNo.Value = oFinFee.Obj_Acc.MakingPersonNo
        ctCreditDebitType.Value = oFinFee.Obj_Acc.CreditDebitType
        ctTaxRateType.Value = oFinFee.Obj_Acc.TaxRateType
        nmUnitPrice.Value = oFinFee.Obj_Acc.UnitPrice
        nmUnit.Value = oFinFee.Obj_Acc.Unit
        ' The total is shown as stored, not recomputed from unit price and quantity.
        nmTotalFeeAmount.Value = oFinFee.Obj_Acc.TotalFeeAmount
        ctCurrencyType.Value = oFinFee.Obj_Acc.CurrencyType
        nmExchangeRate.Value = oFinFee.Obj_Acc.ExchangeRate
        ctInnerFeeType.Value = oFinFee.Obj_Acc.InnerFeeType
        ' The note control maps to AccountNote, not to a field named after the control.
        txtOrderFeeNote.Value = oFinFee.Obj_Acc.AccountNote
        mtDepartmentNo.Value = oFinFee.Obj_Acc.DepartmentNo
        mtCostcenter.Value = oFinFee.Obj_Acc.Costcenter
        mtCostBranchNo.Value = oFinFee.Obj_Acc.CostBranchNo
        ctExternalAuthority.Value = oFinFee.Obj_Acc.ExternalAuthority
    End Sub
    '保存到对象中
    Private Sub SaveToObj()
        ' Overwrites Obj_Acc from the controls, so it must run once they hold the posted values;
        ' run earlier, it would copy whatever the controls held at that moment.
        oFinFee.Obj_Acc.FeeObjectNo = mtFeeObjectNo.Value
        oFinFee.Obj_Acc.MakingDate = dtFeeMakingDate.Value
        oFinFee.Obj_Acc.FeeTypeNo = mtFeeTypeNo.Value
        oFinFee.Obj_Acc.AccountType = ctAccountType.Value
        oFinFee.Obj_Acc.MakingPersonNo = mtFeeMakingPersonNo.Value
        oFinFee.Obj_Acc.CreditDebitType = ctCreditDebitType.Value
        oFinFee.Obj_Acc.TaxRateType = ctTaxRateType.Value
        oFinFee.Obj_Acc.UnitPrice = nmUnitPrice.Value
        oFinFee.Obj_Acc.Unit = nmUnit.Value
        ' Saved exactly as entered: with price 10 and quantity 3, a typed total of 25 is stored as
        ' 25, since nothing here multiplies the two.
        oFinFee.Obj_Acc.TotalFeeAmount = nmTotalFeeAmount.Value
        oFinFee.Obj_Acc.CurrencyType = ctCurrencyType.Value
        oFinFee.Obj_Acc.ExchangeRate = nmExchangeRate.Value
        oFinFee.Obj_Acc.InnerFeeType = ctInnerFeeType.Value
        oFinFee.Obj_Acc.AccountNote = txtOrderFeeNote.Value
        oFinFee.Obj_Acc.DepartmentNo = mtDepartmentNo.Value
        oFinFee.Obj_Acc.Costcenter = mtCostcenter.Value
        oFinFee.Obj_Acc.CostBranchNo = mtCostBranchNo.Value
        oFinFee.Obj_Acc.ExternalAuthority = ctExternalAuthority.Value
    End Sub
    '权限检
    Private Sub PrvCheck()

    End Sub

End Class
