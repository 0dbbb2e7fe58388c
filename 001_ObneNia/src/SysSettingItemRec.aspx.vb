Imports System.Web
Imports Fennoza.AWFinMain
Imports WelraVio.CustomControls

Partial Public Class SysSettingItemRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The one voucher item object that ShowFrObj reads into the controls and SaveToObj writes back
    ''' from them, so both methods must agree on which property goes with which control.
    ''' </summary>
    Public oVoucher As New FinTsVoucherItem
    Public lKey As Integer
    Public LMainID As Integer
    ''' <summary>
    ''' Load is wired by AddHandler here rather than by a Handles clause, so Page_Load runs on every
    ''' load of the page.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oVoucher to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oVoucher.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oVoucher.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oVoucher.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub
    ''' <summary>
    ''' BtnSave is a plain HTML input button, so its ServerClick on postback is what leads to
    ''' DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    '在本函数中，把要编辑的调用对象的值赋给控件
    Private Sub ShowFrObj()
        ' Copies each stored property onto its control one by one; the pairs mirror SaveToObj, so
        ' a field added here needs its reverse line there.
        ctItemTaxRate.Value = oVoucher.ItemTaxRate
        ctItemCurrency.Value = oVoucher.ItemCurrency
        ctItemAccType.Value = oVoucher.ItemAccType
        CtItemCdtDbtType.Value = oVoucher.ItemCdtDbtType
        ctItemCacuType.Value = oVoucher.ItemCacuType
        nmItemOrderIdx.Value = oVoucher.ItemOrderIdx
        txtItemFeeTypeNo.Value = oVoucher.ItemFeeTypeNo
        txtItemFeeNote.Value = oVoucher.ItemFeeNote
        ctItemPrepayFlag.Value = oVoucher.ItemPrepayFlag
        ctItemAccCdtDbtType.Value = oVoucher.ItemAccCdtDbtType
        mtSectionNo.Value = oVoucher.SectionNo
        mtDepartmentNo.Value = oVoucher.DepartmentNo
        ctAccInnerType.Value = oVoucher.AccInnerType
        mtCostCenterNo.Value = oVoucher.CostCenterNo
        mtUserNo.Value = oVoucher.UserNo
        txtRemark.Value = oVoucher.Remark
        ctSumByDepartment.Value = oVoucher.SumByDepartment
        ctSumByCostcenter.Value = oVoucher.SumByCostcenter
        ctSumBySession.Value = oVoucher.SumBySession
        ctSumByUser.Value = oVoucher.SumByUser
        ctSumByBillTo.Value = oVoucher.SumByBillTo
        ctSumByStdCurr.Value = oVoucher.SumByStdCurr
        mtItemBankNo.Value = oVoucher.ItemBankNo
        mtItemACCFeeTypeNo.Value = oVoucher.ItemACCFeeTypeNo
    End Sub
    '在此函数中，把展现层控件的值赋值到BO业务层的属性
    Private Sub SaveToObj()
        ' Copies the controls back onto oVoucher in the same pairs ShowFrObj uses, leaving the
        ' object ready for saving.
        oVoucher.ItemTaxRate = ctItemTaxRate.Value
        oVoucher.ItemCurrency = ctItemCurrency.Value
        oVoucher.ItemAccType = ctItemAccType.Value
        oVoucher.ItemCdtDbtType = CtItemCdtDbtType.Value
        oVoucher.ItemCacuType = ctItemCacuType.Value
        ' CInt rounds a fractional order index to the nearest even whole number, so 2.5 becomes 2
        ' and 3.5 becomes 4, and it throws on text that is not a number.
        oVoucher.ItemOrderIdx = CInt(nmItemOrderIdx.Value)
        oVoucher.ItemFeeTypeNo = txtItemFeeTypeNo.Value
        oVoucher.ItemFeeNote = txtItemFeeNote.Value
        oVoucher.ItemPrepayFlag = ctItemPrepayFlag.Value
        oVoucher.ItemAccCdtDbtType = ctItemAccCdtDbtType.Value
        oVoucher.SectionNo = mtSectionNo.Value
        oVoucher.DepartmentNo = mtDepartmentNo.Value
        oVoucher.AccInnerType = ctAccInnerType.Value
        oVoucher.CostCenterNo = mtCostCenterNo.Value
        oVoucher.UserNo = mtUserNo.Value
        oVoucher.Remark = txtRemark.Value
        oVoucher.SumByDepartment = ctSumByDepartment.Value
        oVoucher.SumByCostcenter = ctSumByCostcenter.Value
        oVoucher.SumBySession = ctSumBySession.Value
        oVoucher.SumByUser = ctSumByUser.Value
        oVoucher.SumByBillTo = ctSumByBillTo.Value
        oVoucher.SumByStdCurr = ctSumByStdCurr.Value
        oVoucher.ItemBankNo = mtItemBankNo.Value
        oVoucher.ItemACCFeeTypeNo = mtItemACCFeeTypeNo.Value
    End Sub
    Private Function DoSave() As Boolean
        oVoucher.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oVoucher.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oVoucher.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oVoucher.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oVoucher.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oVoucher.VoucherItemID)
        Return True
    End Function
End Class
