Imports System.Web.UI.WebControls
Imports CalvoBex.JSON
Imports CalvoBex

Partial Public Class FMSFinvoucherRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The voucher that ShowFrObj copies into the controls and SaveToObj fills from them. ASP.NET
    ''' builds a new page instance for each request, so this object starts fresh every time and
    ''' keeps nothing between postbacks unless it is loaded again.
    ''' </summary>
    Public oVoucher As New Fennoza.AWFinMain.FinVoucher

    Public lMainKey As Integer

    ''' <summary>
    ''' Page_Load is attached here rather than through a Handles clause, so it runs on every Load,
    ''' postbacks included.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oVoucher.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oVoucher.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oVoucher.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub

    ''' <summary>
    ''' The Save button's server-side click only passes control to DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    ''' <summary>
    ''' The OK button likewise passes control straight to DoOK.
    ''' </summary>
    Private Sub BtnOK_ServerClick(sender As Object, e As EventArgs) Handles BtnOK.ServerClick

        DoOK()
    End Sub
    ''' <summary>
    ''' Copies each voucher property into its matching control. Several controls filled here, such
    ''' as the over and confirm flags, dates and persons, VOverFeeAmount, VPayMakeAmount and
    ''' VPayMakeCreditAmount, are never read back by SaveToObj, so edits to them never reach
    ''' oVoucher.
    ''' </summary>
    Private Sub ShowFrObj()

        txtVoucherCode.Value = oVoucher.VoucherCode
        ctVInitCurrType.Value = oVoucher.VInitCurrType
        ctVoucherStatus.Value = oVoucher.VoucherStatus
        txtVInitFeeAmount.Value = oVoucher.VInitFeeAmount
        nmVBankFeeAmount.Value = oVoucher.VBankFeeAmount
        ctVoucherType.Value = oVoucher.VoucherType
        txtSubVoucherCode.Value = oVoucher.SubVoucherCode
        dtMakingDate.Value = oVoucher.MakingDate
        mtVoucherObjNo.Value = oVoucher.VoucherObjNo
        dtVoucherDate.Value = oVoucher.VoucherDate
        mtMakingPersonNo.Value = oVoucher.MakingPersonNo
        nmVPayFeeAmount.Value = oVoucher.VPayFeeAmount
        nmUSDExchangRate.Value = oVoucher.USDExchangRate
        ctVCdtDbtType.Value = oVoucher.VCdtDbtType
        nmVOverFeeAmount.Value = oVoucher.VOverFeeAmount
        nmVPayMakeAmount.Value = oVoucher.VPayMakeAmount
        mtVoucherBankNo.Value = oVoucher.VoucherBankNo
        txtVoucherNote.Value = oVoucher.VoucherNote
        ctVPayType.Value = oVoucher.VPayType
        txtVOverCode.Value = oVoucher.VOverCode
        ctVOverFlag.Value = oVoucher.VOverFlag
        dtVOverDate.Value = oVoucher.VOverDate
        mtVOverPersonNo.Value = oVoucher.VOverPersonNo
        mtDepartmentNo.Value = oVoucher.DepartmentNo
        nmVPayMakeCreditAmount.Value = oVoucher.VPayMakeCreditAmount
        ctVoucherBizType.Value = oVoucher.VoucherBizType
        ctVoucherFinType.Value = oVoucher.VoucherFinType
        ctVCdtDbtType.Value = oVoucher.VCdtDbtType
        nmExchLostAmount.Value = oVoucher.ExchLostAmount
        nmPrePayAmount.Value = oVoucher.PrePayAmount
        mtSessionNo.Value = oVoucher.SectionNo
        nmVBankFeeAmount.Value = oVoucher.VBankFeeAmount
        ctBalanceType.Value = oVoucher.VBalanceType
        ctVBankFeeCurrType.Value = oVoucher.VBankFeeCurrType
        nmTaxpayment.Value = oVoucher.Taxpayment
        ctVConfirmFlag.Value = oVoucher.VConfirmFlag
        mtVConfirmPersonNo.Value = oVoucher.VConfirmPersonNo
        dtVConfirmDate.Value = oVoucher.VConfirmDate


    End Sub
    ''' <summary>
    ''' Does the reverse of ShowFrObj and copies control values back into oVoucher. Only the
    ''' properties assigned here change. Any other voucher property keeps whatever oVoucher already
    ''' held.
    ''' </summary>
    Private Sub SaveToObj()

        oVoucher.VoucherCode = txtVoucherCode.Value
        oVoucher.VInitCurrType = ctVInitCurrType.Value
        oVoucher.VoucherStatus = ctVoucherStatus.Value
        oVoucher.VInitFeeAmount = txtVInitFeeAmount.Value
        oVoucher.VBankFeeAmount = nmVBankFeeAmount.Value
        oVoucher.VoucherType = ctVoucherType.Value
        oVoucher.SubVoucherCode = txtSubVoucherCode.Value
        oVoucher.MakingDate = dtMakingDate.Value
        oVoucher.VoucherObjNo = mtVoucherObjNo.Value
        oVoucher.VoucherDate = dtVoucherDate.Value
        oVoucher.MakingPersonNo = mtMakingPersonNo.Value
        oVoucher.VPayFeeAmount = nmVPayFeeAmount.Value
        oVoucher.USDExchangRate = nmUSDExchangRate.Value
        oVoucher.VoucherBankNo = mtVoucherBankNo.Value
        oVoucher.VoucherNote = txtVoucherNote.Value
        oVoucher.VPayType = ctVPayType.Value
        oVoucher.VOverCode = txtVOverCode.Value
        oVoucher.DepartmentNo = mtDepartmentNo.Value
        oVoucher.VoucherBizType = ctVoucherBizType.Value
        oVoucher.VoucherFinType = ctVoucherFinType.Value
        oVoucher.VCdtDbtType = ctVCdtDbtType.Value
        oVoucher.ExchLostAmount = nmExchLostAmount.Value
        ' This check must come after both the currency and the rate have been copied, so that it
        ' overrides whatever the rate box held. For example, an RMB voucher with 6.8 typed in is
        ' stored with a rate of 1. Any other currency keeps the rate that was entered.
        If oVoucher.VInitCurrType = LanleTec.FinVoucher.AWFinCurrencyTypeEnumVoucher.iFinCurrTypeRMB Then
            oVoucher.USDExchangRate = 1D
        End If
        oVoucher.PrePayAmount = nmPrePayAmount.Value
        oVoucher.SectionNo = mtSessionNo.Value
        oVoucher.VBankFeeAmount = nmVBankFeeAmount.Value
        oVoucher.VBalanceType = ctBalanceType.Value
        oVoucher.VBankFeeCurrType = ctVBankFeeCurrType.Value
        oVoucher.Taxpayment = nmTaxpayment.Value
    End Sub

    Private Sub PrvCheck()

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
        If m_lKeyID <= 0 Then PageAfterSaveInit(oVoucher.VoucherID)
        Return True
    End Function

    Private Function DoOK() As Boolean
        If oVoucher.SetVoucherConfirm(m_lKeyID) Then
            ShowFrObj()
            Return True
        End If
        m_strErrorMsg = oVoucher.ErrorMessage
        Return False
    End Function
End Class
