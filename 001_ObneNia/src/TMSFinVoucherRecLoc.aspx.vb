Partial Public Class TMSFinvoucherRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the voucher that ShowFrObj copies into the controls and SaveToObj fills from them. A
    ''' new page instance is built for each request, so any loaded values have to be put into this
    ''' object again on postback.
    ''' </summary>
    Public oVoucher As New Fennoza.AWFinMain.FinVoucher
    Public lMainKey As Integer

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oVoucher.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oVoucher.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oVoucher.ErrorMessage
            Else
                oVoucher.MakingDate = Now
                oVoucher.VoucherDate = Now
                oVoucher.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    Private Function DoSave() As Boolean
        If lMainKey > 0 AndAlso Not oVoucher.LoadFromDB(lMainKey) Then
            m_strErrorMsg = "Save Data But Load Error!" & oVoucher.ErrorMessage & "Key=" & lMainKey
            Return False
        End If
        SaveToObj()
        If Not oVoucher.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oVoucher.ErrorMessage
            Return False
        End If
        If lMainKey <= 0 Then PageAfterSaveInit(oVoucher.VoucherID)
        Return True
    End Function

    '记账(确认)
    Private Function DoOK() As Boolean
        If oVoucher.SetVoucherConfirm(lMainKey) Then
            ShowFrObj()
            Return True
        End If
        m_strErrorMsg = oVoucher.ErrorMessage
        Return False
    End Function

    ''' <summary>
    ''' Save goes through DoSave, which is inherited from SysPageBase and not in this class.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' OK goes through DoOK, which is also inherited from SysPageBase.
    ''' </summary>
    Private Sub BtnOK_ServerClick(sender As Object, e As EventArgs) Handles BtnOK.ServerClick
        DoOK()
    End Sub
    ''' <summary>
    ''' Copies voucher fields into the form controls one by one. This covers more than SaveToObj
    ''' writes back: the over, confirm, VOverFeeAmount, VPayMakeAmount and VPayMakeCreditAmount
    ''' values are shown but never copied back from the form.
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
    ''' Copies control values into oVoucher field by field. It only sets properties and persists
    ''' nothing.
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
        ' This check has to come after both the currency type and the typed rate are assigned. It
        ' reads the currency type just stored from ctVInitCurrType and overrides the rate taken
        ' from nmUSDExchangRate. For example, type 0 with an entered rate of 7.1 stores 1. Any
        ' other type keeps the rate as entered.
        If oVoucher.VInitCurrType = 0 Then
            oVoucher.USDExchangRate = 1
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

End Class
